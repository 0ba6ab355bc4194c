<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormContabeis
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormContabeis))
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ContaTextBox = New System.Windows.Forms.TextBox()
        Me.TpContaTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.NroAnaliTextBox = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CodAnaliTextBox = New System.Windows.Forms.TextBox()
        Me.CodAnaliticaLabel = New System.Windows.Forms.Label()
        Me.AnaliticaTextBox = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CorrelaTextBox = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cfopTextBox = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(222, 256)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 35)
        Me.F9Button.TabIndex = 7
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(303, 256)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(75, 35)
        Me.F12Button.TabIndex = 8
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 53)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(138, 19)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Código Natureza"
        '
        'ContaTextBox
        '
        Me.ContaTextBox.Location = New System.Drawing.Point(177, 50)
        Me.ContaTextBox.MaxLength = 2
        Me.ContaTextBox.Name = "ContaTextBox"
        Me.ContaTextBox.Size = New System.Drawing.Size(37, 26)
        Me.ContaTextBox.TabIndex = 1
        Me.ContaTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TpContaTextBox
        '
        Me.TpContaTextBox.Location = New System.Drawing.Point(177, 81)
        Me.TpContaTextBox.MaxLength = 1
        Me.TpContaTextBox.Name = "TpContaTextBox"
        Me.TpContaTextBox.Size = New System.Drawing.Size(37, 26)
        Me.TpContaTextBox.TabIndex = 2
        Me.TpContaTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 84)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(93, 19)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "Tipo Conta"
        '
        'NroAnaliTextBox
        '
        Me.NroAnaliTextBox.Location = New System.Drawing.Point(177, 113)
        Me.NroAnaliTextBox.MaxLength = 5
        Me.NroAnaliTextBox.Name = "NroAnaliTextBox"
        Me.NroAnaliTextBox.Size = New System.Drawing.Size(61, 26)
        Me.NroAnaliTextBox.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(17, 113)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(47, 19)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "Nivel"
        '
        'CodAnaliTextBox
        '
        Me.CodAnaliTextBox.Location = New System.Drawing.Point(177, 145)
        Me.CodAnaliTextBox.MaxLength = 255
        Me.CodAnaliTextBox.Name = "CodAnaliTextBox"
        Me.CodAnaliTextBox.Size = New System.Drawing.Size(406, 26)
        Me.CodAnaliTextBox.TabIndex = 4
        '
        'CodAnaliticaLabel
        '
        Me.CodAnaliticaLabel.AutoSize = True
        Me.CodAnaliticaLabel.Location = New System.Drawing.Point(17, 148)
        Me.CodAnaliticaLabel.Name = "CodAnaliticaLabel"
        Me.CodAnaliticaLabel.Size = New System.Drawing.Size(133, 19)
        Me.CodAnaliticaLabel.TabIndex = 21
        Me.CodAnaliticaLabel.Text = "Código Analítica"
        '
        'AnaliticaTextBox
        '
        Me.AnaliticaTextBox.Location = New System.Drawing.Point(176, 177)
        Me.AnaliticaTextBox.MaxLength = 100
        Me.AnaliticaTextBox.Name = "AnaliticaTextBox"
        Me.AnaliticaTextBox.Size = New System.Drawing.Size(406, 26)
        Me.AnaliticaTextBox.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(17, 180)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(154, 19)
        Me.Label5.TabIndex = 23
        Me.Label5.Text = "Descrição Analítica"
        '
        'CorrelaTextBox
        '
        Me.CorrelaTextBox.Location = New System.Drawing.Point(177, 209)
        Me.CorrelaTextBox.MaxLength = 100
        Me.CorrelaTextBox.Name = "CorrelaTextBox"
        Me.CorrelaTextBox.Size = New System.Drawing.Size(406, 26)
        Me.CorrelaTextBox.TabIndex = 6
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(24, 212)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(126, 19)
        Me.Label6.TabIndex = 25
        Me.Label6.Text = "Correlacionada"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(17, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(54, 19)
        Me.Label4.TabIndex = 27
        Me.Label4.Text = "CFOP"
        '
        'cfopTextBox
        '
        Me.cfopTextBox.Enabled = False
        Me.cfopTextBox.Location = New System.Drawing.Point(177, 19)
        Me.cfopTextBox.MaxLength = 4
        Me.cfopTextBox.Name = "cfopTextBox"
        Me.cfopTextBox.Size = New System.Drawing.Size(61, 26)
        Me.cfopTextBox.TabIndex = 0
        Me.cfopTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(8, 297)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(581, 2)
        Me.Label7.TabIndex = 29
        Me.Label7.Text = "     "
        '
        'Label8
        '
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.Location = New System.Drawing.Point(7, 249)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(582, 2)
        Me.Label8.TabIndex = 30
        Me.Label8.Text = "     "
        '
        'Label9
        '
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label9.Location = New System.Drawing.Point(7, 5)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(581, 2)
        Me.Label9.TabIndex = 31
        Me.Label9.Text = "     "
        '
        'Label10
        '
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label10.Location = New System.Drawing.Point(7, 5)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(2, 293)
        Me.Label10.TabIndex = 32
        Me.Label10.Text = "     "
        '
        'Label11
        '
        Me.Label11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label11.Location = New System.Drawing.Point(588, 5)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(2, 294)
        Me.Label11.TabIndex = 33
        Me.Label11.Text = "     "
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(220, 85)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(46, 19)
        Me.Label12.TabIndex = 34
        Me.Label12.Text = "(S/N)"
        '
        'FormContabeis
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(595, 304)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.cfopTextBox)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.CorrelaTextBox)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.AnaliticaTextBox)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.CodAnaliTextBox)
        Me.Controls.Add(Me.CodAnaliticaLabel)
        Me.Controls.Add(Me.NroAnaliTextBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TpContaTextBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ContaTextBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.F12Button)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "FormContabeis"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Dados Contabeis"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ContaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TpContaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents NroAnaliTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CodAnaliTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CodAnaliticaLabel As System.Windows.Forms.Label
    Friend WithEvents AnaliticaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents CorrelaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cfopTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
End Class
