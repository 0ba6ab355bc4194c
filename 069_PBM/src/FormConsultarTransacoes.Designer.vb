<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormConsultarTransacoes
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormConsultarTransacoes))
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.LabelAutorizacao = New System.Windows.Forms.Label()
        Me.MaskedTextBoxdataInicio = New System.Windows.Forms.MaskedTextBox()
        Me.MaskedTextBoxdataFinal = New System.Windows.Forms.MaskedTextBox()
        Me.LabeldataInicio = New System.Windows.Forms.Label()
        Me.LabeldataFinal = New System.Windows.Forms.Label()
        Me.LabelEmpresa = New System.Windows.Forms.Label()
        Me.MaskedTextBoxEmpresa = New System.Windows.Forms.MaskedTextBox()
        Me.MaskedTextBoxMatricula = New System.Windows.Forms.MaskedTextBox()
        Me.LabelMatricula = New System.Windows.Forms.Label()
        Me.MaskedTextBoxNota = New System.Windows.Forms.MaskedTextBox()
        Me.LabelNota = New System.Windows.Forms.Label()
        Me.TextBoxAutorizacao = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'F12Button
        '
        Me.F12Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F12Button.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(231, 241)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(100, 35)
        Me.F12Button.TabIndex = 13
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F9Button.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.Location = New System.Drawing.Point(116, 241)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(100, 35)
        Me.F9Button.TabIndex = 12
        Me.F9Button.Text = "F9"
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(4, 4)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(438, 2)
        Me.Label2.TabIndex = 14
        '
        'Label7
        '
        Me.Label7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(5, 235)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(436, 2)
        Me.Label7.TabIndex = 16
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(4, 4)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(2, 278)
        Me.Label3.TabIndex = 9
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(4, 280)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(438, 2)
        Me.Label1.TabIndex = 17
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(439, 4)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(2, 278)
        Me.Label5.TabIndex = 15
        '
        'LabelAutorizacao
        '
        Me.LabelAutorizacao.AutoSize = True
        Me.LabelAutorizacao.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelAutorizacao.Location = New System.Drawing.Point(16, 22)
        Me.LabelAutorizacao.Name = "LabelAutorizacao"
        Me.LabelAutorizacao.Size = New System.Drawing.Size(105, 19)
        Me.LabelAutorizacao.TabIndex = 0
        Me.LabelAutorizacao.Text = "Autorização "
        '
        'MaskedTextBoxdataInicio
        '
        Me.MaskedTextBoxdataInicio.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.MaskedTextBoxdataInicio.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.MaskedTextBoxdataInicio.Location = New System.Drawing.Point(108, 64)
        Me.MaskedTextBoxdataInicio.Mask = "00/00/0000"
        Me.MaskedTextBoxdataInicio.Name = "MaskedTextBoxdataInicio"
        Me.MaskedTextBoxdataInicio.Size = New System.Drawing.Size(86, 26)
        Me.MaskedTextBoxdataInicio.TabIndex = 3
        Me.MaskedTextBoxdataInicio.ValidatingType = GetType(Date)
        '
        'MaskedTextBoxdataFinal
        '
        Me.MaskedTextBoxdataFinal.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.MaskedTextBoxdataFinal.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.MaskedTextBoxdataFinal.Location = New System.Drawing.Point(336, 64)
        Me.MaskedTextBoxdataFinal.Mask = "00/00/0000"
        Me.MaskedTextBoxdataFinal.Name = "MaskedTextBoxdataFinal"
        Me.MaskedTextBoxdataFinal.Size = New System.Drawing.Size(86, 26)
        Me.MaskedTextBoxdataFinal.TabIndex = 5
        Me.MaskedTextBoxdataFinal.ValidatingType = GetType(Date)
        '
        'LabeldataInicio
        '
        Me.LabeldataInicio.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LabeldataInicio.AutoSize = True
        Me.LabeldataInicio.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabeldataInicio.Location = New System.Drawing.Point(16, 67)
        Me.LabeldataInicio.Name = "LabeldataInicio"
        Me.LabeldataInicio.Size = New System.Drawing.Size(89, 19)
        Me.LabeldataInicio.TabIndex = 2
        Me.LabeldataInicio.Text = "Data Início"
        '
        'LabeldataFinal
        '
        Me.LabeldataFinal.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LabeldataFinal.AutoSize = True
        Me.LabeldataFinal.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabeldataFinal.Location = New System.Drawing.Point(241, 67)
        Me.LabeldataFinal.Name = "LabeldataFinal"
        Me.LabeldataFinal.Size = New System.Drawing.Size(85, 19)
        Me.LabeldataFinal.TabIndex = 4
        Me.LabeldataFinal.Text = "Data Final"
        '
        'LabelEmpresa
        '
        Me.LabelEmpresa.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LabelEmpresa.AutoSize = True
        Me.LabelEmpresa.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelEmpresa.Location = New System.Drawing.Point(16, 109)
        Me.LabelEmpresa.Name = "LabelEmpresa"
        Me.LabelEmpresa.Size = New System.Drawing.Size(77, 19)
        Me.LabelEmpresa.TabIndex = 6
        Me.LabelEmpresa.Text = "Empresa"
        '
        'MaskedTextBoxEmpresa
        '
        Me.MaskedTextBoxEmpresa.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.MaskedTextBoxEmpresa.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaskedTextBoxEmpresa.Location = New System.Drawing.Point(294, 103)
        Me.MaskedTextBoxEmpresa.Mask = "000000000000000000"
        Me.MaskedTextBoxEmpresa.Name = "MaskedTextBoxEmpresa"
        Me.MaskedTextBoxEmpresa.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.MaskedTextBoxEmpresa.Size = New System.Drawing.Size(128, 29)
        Me.MaskedTextBoxEmpresa.TabIndex = 7
        '
        'MaskedTextBoxMatricula
        '
        Me.MaskedTextBoxMatricula.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.MaskedTextBoxMatricula.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaskedTextBoxMatricula.Location = New System.Drawing.Point(294, 144)
        Me.MaskedTextBoxMatricula.Mask = "000000000000000000"
        Me.MaskedTextBoxMatricula.Name = "MaskedTextBoxMatricula"
        Me.MaskedTextBoxMatricula.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.MaskedTextBoxMatricula.Size = New System.Drawing.Size(128, 29)
        Me.MaskedTextBoxMatricula.TabIndex = 9
        '
        'LabelMatricula
        '
        Me.LabelMatricula.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LabelMatricula.AutoSize = True
        Me.LabelMatricula.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelMatricula.Location = New System.Drawing.Point(16, 150)
        Me.LabelMatricula.Name = "LabelMatricula"
        Me.LabelMatricula.Size = New System.Drawing.Size(78, 19)
        Me.LabelMatricula.TabIndex = 8
        Me.LabelMatricula.Text = "Matrícula"
        '
        'MaskedTextBoxNota
        '
        Me.MaskedTextBoxNota.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.MaskedTextBoxNota.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaskedTextBoxNota.Location = New System.Drawing.Point(294, 185)
        Me.MaskedTextBoxNota.Mask = "000000000000000000"
        Me.MaskedTextBoxNota.Name = "MaskedTextBoxNota"
        Me.MaskedTextBoxNota.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.MaskedTextBoxNota.Size = New System.Drawing.Size(128, 29)
        Me.MaskedTextBoxNota.TabIndex = 11
        '
        'LabelNota
        '
        Me.LabelNota.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LabelNota.AutoSize = True
        Me.LabelNota.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelNota.Location = New System.Drawing.Point(16, 191)
        Me.LabelNota.Name = "LabelNota"
        Me.LabelNota.Size = New System.Drawing.Size(45, 19)
        Me.LabelNota.TabIndex = 10
        Me.LabelNota.Text = "Nota"
        '
        'TextBoxAutorizacao
        '
        Me.TextBoxAutorizacao.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxAutorizacao.Location = New System.Drawing.Point(226, 16)
        Me.TextBoxAutorizacao.Name = "TextBoxAutorizacao"
        Me.TextBoxAutorizacao.Size = New System.Drawing.Size(186, 29)
        Me.TextBoxAutorizacao.TabIndex = 1
        '
        'FormConsultarTransacoes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(434, 286)
        Me.ControlBox = False
        Me.Controls.Add(Me.TextBoxAutorizacao)
        Me.Controls.Add(Me.MaskedTextBoxNota)
        Me.Controls.Add(Me.LabelNota)
        Me.Controls.Add(Me.MaskedTextBoxMatricula)
        Me.Controls.Add(Me.LabelMatricula)
        Me.Controls.Add(Me.MaskedTextBoxEmpresa)
        Me.Controls.Add(Me.LabelEmpresa)
        Me.Controls.Add(Me.LabeldataFinal)
        Me.Controls.Add(Me.LabeldataInicio)
        Me.Controls.Add(Me.MaskedTextBoxdataFinal)
        Me.Controls.Add(Me.MaskedTextBoxdataInicio)
        Me.Controls.Add(Me.LabelAutorizacao)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(450, 202)
        Me.Name = "FormConsultarTransacoes"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout

End Sub
    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents LabelAutorizacao As System.Windows.Forms.Label
    Friend WithEvents MaskedTextBoxdataInicio As System.Windows.Forms.MaskedTextBox
    Friend WithEvents MaskedTextBoxdataFinal As System.Windows.Forms.MaskedTextBox
    Friend WithEvents LabeldataInicio As System.Windows.Forms.Label
    Friend WithEvents LabeldataFinal As System.Windows.Forms.Label
    Friend WithEvents LabelEmpresa As System.Windows.Forms.Label
    Friend WithEvents MaskedTextBoxEmpresa As MaskedTextBox
    Friend WithEvents MaskedTextBoxMatricula As MaskedTextBox
    Friend WithEvents LabelMatricula As Label
    Friend WithEvents MaskedTextBoxNota As MaskedTextBox
    Friend WithEvents LabelNota As Label
    Friend WithEvents TextBoxAutorizacao As TextBox
End Class
