<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDat003
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDat003))
        Me.txtDtaMaskrt = New System.Windows.Forms.MaskedTextBox()
        Me.faturamentoLabel = New System.Windows.Forms.Label()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.lh2 = New System.Windows.Forms.Label()
        Me.lH1 = New System.Windows.Forms.Label()
        Me.lv1 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtDtaMaskrt
        '
        Me.txtDtaMaskrt.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtDtaMaskrt.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.txtDtaMaskrt.Location = New System.Drawing.Point(100, 42)
        Me.txtDtaMaskrt.Mask = "00/0000"
        Me.txtDtaMaskrt.Name = "txtDtaMaskrt"
        Me.txtDtaMaskrt.Size = New System.Drawing.Size(77, 26)
        Me.txtDtaMaskrt.TabIndex = 2
        Me.txtDtaMaskrt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtDtaMaskrt.ValidatingType = GetType(Date)
        '
        'faturamentoLabel
        '
        Me.faturamentoLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.faturamentoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.faturamentoLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.faturamentoLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(142, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(77, Byte), Integer))
        Me.faturamentoLabel.Location = New System.Drawing.Point(12, 12)
        Me.faturamentoLabel.Name = "faturamentoLabel"
        Me.faturamentoLabel.Size = New System.Drawing.Size(245, 21)
        Me.faturamentoLabel.TabIndex = 9
        Me.faturamentoLabel.Text = "Período Mensal"
        Me.faturamentoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(100, 82)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 32)
        Me.F9Button.TabIndex = 10
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'lh2
        '
        Me.lh2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lh2.Location = New System.Drawing.Point(3, 119)
        Me.lh2.Name = "lh2"
        Me.lh2.Size = New System.Drawing.Size(263, 1)
        Me.lh2.TabIndex = 11
        '
        'lH1
        '
        Me.lH1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lH1.Location = New System.Drawing.Point(3, 5)
        Me.lH1.Name = "lH1"
        Me.lH1.Size = New System.Drawing.Size(265, 1)
        Me.lH1.TabIndex = 12
        '
        'lv1
        '
        Me.lv1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lv1.Location = New System.Drawing.Point(4, 7)
        Me.lv1.Name = "lv1"
        Me.lv1.Size = New System.Drawing.Size(4, 114)
        Me.lv1.TabIndex = 13
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(267, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(1, 112)
        Me.Label1.TabIndex = 14
        '
        'FormDat003
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(273, 128)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lv1)
        Me.Controls.Add(Me.lH1)
        Me.Controls.Add(Me.lh2)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.faturamentoLabel)
        Me.Controls.Add(Me.txtDtaMaskrt)
        Me.KeyPreview = True
        Me.Name = "FormDat003"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents txtDtaMaskrt As System.Windows.Forms.MaskedTextBox
    Public WithEvents faturamentoLabel As System.Windows.Forms.Label
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents lh2 As System.Windows.Forms.Label
    Friend WithEvents lH1 As System.Windows.Forms.Label
    Friend WithEvents lv1 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
