<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormCgCpf
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCgCpf))
        Me.VInferiorFimLabel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CnpjCpfTextBox = New System.Windows.Forms.TextBox()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'VInferiorFimLabel
        '
        Me.VInferiorFimLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VInferiorFimLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.VInferiorFimLabel.ForeColor = System.Drawing.Color.Red
        Me.VInferiorFimLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.VInferiorFimLabel.Location = New System.Drawing.Point(3, 111)
        Me.VInferiorFimLabel.Name = "VInferiorFimLabel"
        Me.VInferiorFimLabel.Size = New System.Drawing.Size(359, 3)
        Me.VInferiorFimLabel.TabIndex = 2
        Me.VInferiorFimLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(3, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(358, 3)
        Me.Label1.TabIndex = 3
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label2.ForeColor = System.Drawing.Color.Red
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(3, 3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(3, 110)
        Me.Label2.TabIndex = 4
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label3.ForeColor = System.Drawing.Color.Red
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(361, 3)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(3, 110)
        Me.Label3.TabIndex = 5
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(111, 11)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(142, 19)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Informe Cpf\Cnpj "
        '
        'CnpjCpfTextBox
        '
        Me.CnpjCpfTextBox.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CnpjCpfTextBox.Location = New System.Drawing.Point(86, 39)
        Me.CnpjCpfTextBox.Name = "CnpjCpfTextBox"
        Me.CnpjCpfTextBox.Size = New System.Drawing.Size(193, 29)
        Me.CnpjCpfTextBox.TabIndex = 8
        '
        'F9Button
        '
        Me.F9Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.F9Button.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.Location = New System.Drawing.Point(86, 75)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(90, 30)
        Me.F9Button.TabIndex = 159
        Me.F9Button.Text = "F9"
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F12Button
        '
        Me.F12Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.F12Button.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(189, 75)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(90, 30)
        Me.F12Button.TabIndex = 158
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'FormCgCpf
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(365, 116)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.VInferiorFimLabel)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.CnpjCpfTextBox)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.KeyPreview = True
        Me.Name = "FormCgCpf"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents VInferiorFimLabel As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents CnpjCpfTextBox As System.Windows.Forms.TextBox
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents F12Button As System.Windows.Forms.Button
End Class
