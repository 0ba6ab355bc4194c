<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDat002
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDat002))
        Me.AteLabel = New System.Windows.Forms.Label()
        Me.InicioMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.FinalMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.faturamentoLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'AteLabel
        '
        Me.AteLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.AteLabel.AutoSize = True
        Me.AteLabel.Location = New System.Drawing.Point(116, 60)
        Me.AteLabel.Name = "AteLabel"
        Me.AteLabel.Size = New System.Drawing.Size(34, 19)
        Me.AteLabel.TabIndex = 0
        Me.AteLabel.Text = "Até"
        '
        'InicioMaskedTextBox
        '
        Me.InicioMaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.InicioMaskedTextBox.Location = New System.Drawing.Point(18, 57)
        Me.InicioMaskedTextBox.Mask = "00/00/0000"
        Me.InicioMaskedTextBox.Name = "InicioMaskedTextBox"
        Me.InicioMaskedTextBox.Size = New System.Drawing.Size(90, 26)
        Me.InicioMaskedTextBox.TabIndex = 1
        Me.InicioMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.InicioMaskedTextBox.ValidatingType = GetType(Date)
        '
        'FinalMaskedTextBox
        '
        Me.FinalMaskedTextBox.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.FinalMaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.FinalMaskedTextBox.Location = New System.Drawing.Point(160, 57)
        Me.FinalMaskedTextBox.Mask = "00/00/0000"
        Me.FinalMaskedTextBox.Name = "FinalMaskedTextBox"
        Me.FinalMaskedTextBox.Size = New System.Drawing.Size(91, 26)
        Me.FinalMaskedTextBox.TabIndex = 2
        Me.FinalMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.FinalMaskedTextBox.ValidatingType = GetType(Date)
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(93, 96)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 23)
        Me.F9Button.TabIndex = 3
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(6, 128)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(261, 2)
        Me.Label1.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(6, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(261, 2)
        Me.Label2.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(6, 7)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(2, 123)
        Me.Label3.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(265, 7)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 123)
        Me.Label4.TabIndex = 7
        '
        'faturamentoLabel
        '
        Me.faturamentoLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.faturamentoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.faturamentoLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(142, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(77, Byte), Integer))
        Me.faturamentoLabel.Location = New System.Drawing.Point(13, 22)
        Me.faturamentoLabel.Name = "faturamentoLabel"
        Me.faturamentoLabel.Size = New System.Drawing.Size(245, 21)
        Me.faturamentoLabel.TabIndex = 8
        Me.faturamentoLabel.Text = "Data de Movimentação"
        Me.faturamentoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FormDat002
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(273, 136)
        Me.ControlBox = False
        Me.Controls.Add(Me.faturamentoLabel)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.FinalMaskedTextBox)
        Me.Controls.Add(Me.InicioMaskedTextBox)
        Me.Controls.Add(Me.AteLabel)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "FormDat002"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents AteLabel As Label
    Friend WithEvents F9Button As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Public WithEvents InicioMaskedTextBox As MaskedTextBox
    Public WithEvents FinalMaskedTextBox As MaskedTextBox
    Public WithEvents faturamentoLabel As Label
End Class
