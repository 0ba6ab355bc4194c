<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTermo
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormTermo))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F7Button = New System.Windows.Forms.Button()
        Me.ContadorTextBox = New System.Windows.Forms.TextBox()
        Me.CpfTextBox = New System.Windows.Forms.TextBox()
        Me.ResponsavelTextBox = New System.Windows.Forms.TextBox()
        Me.OrgaoRegisComercialTextBox = New System.Windows.Forms.TextBox()
        Me.nRegistroTextBox = New System.Windows.Forms.TextBox()
        Me.nOrdemTextBox = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.QtdeFolhasTextBox = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.CrcTextBox = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.TermoPanel = New System.Windows.Forms.Panel()
        Me.FechamentoRadioButton = New System.Windows.Forms.RadioButton()
        Me.AberturaRadioButton = New System.Windows.Forms.RadioButton()
        Me.InicialMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.FinalMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.InicioMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.TermoPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(10, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(475, 2)
        Me.Label1.TabIndex = 58
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(349, 279)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(85, 35)
        Me.F9Button.TabIndex = 14
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F7Button
        '
        Me.F7Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F7Button.Image = CType(resources.GetObject("F7Button.Image"), System.Drawing.Image)
        Me.F7Button.Location = New System.Drawing.Point(62, 278)
        Me.F7Button.Name = "F7Button"
        Me.F7Button.Size = New System.Drawing.Size(85, 35)
        Me.F7Button.TabIndex = 13
        Me.F7Button.Text = "F7"
        Me.F7Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F7Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F7Button.UseVisualStyleBackColor = True
        '
        'ContadorTextBox
        '
        Me.ContadorTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.ContadorTextBox.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ContadorTextBox.Location = New System.Drawing.Point(112, 215)
        Me.ContadorTextBox.MaxLength = 30
        Me.ContadorTextBox.Name = "ContadorTextBox"
        Me.ContadorTextBox.Size = New System.Drawing.Size(358, 23)
        Me.ContadorTextBox.TabIndex = 11
        '
        'CpfTextBox
        '
        Me.CpfTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CpfTextBox.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.CpfTextBox.Location = New System.Drawing.Point(112, 186)
        Me.CpfTextBox.MaxLength = 15
        Me.CpfTextBox.Name = "CpfTextBox"
        Me.CpfTextBox.Size = New System.Drawing.Size(192, 23)
        Me.CpfTextBox.TabIndex = 10
        '
        'ResponsavelTextBox
        '
        Me.ResponsavelTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.ResponsavelTextBox.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ResponsavelTextBox.Location = New System.Drawing.Point(112, 157)
        Me.ResponsavelTextBox.MaxLength = 30
        Me.ResponsavelTextBox.Name = "ResponsavelTextBox"
        Me.ResponsavelTextBox.Size = New System.Drawing.Size(359, 23)
        Me.ResponsavelTextBox.TabIndex = 9
        '
        'OrgaoRegisComercialTextBox
        '
        Me.OrgaoRegisComercialTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.OrgaoRegisComercialTextBox.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.OrgaoRegisComercialTextBox.Location = New System.Drawing.Point(195, 99)
        Me.OrgaoRegisComercialTextBox.MaxLength = 30
        Me.OrgaoRegisComercialTextBox.Name = "OrgaoRegisComercialTextBox"
        Me.OrgaoRegisComercialTextBox.Size = New System.Drawing.Size(276, 23)
        Me.OrgaoRegisComercialTextBox.TabIndex = 6
        '
        'nRegistroTextBox
        '
        Me.nRegistroTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.nRegistroTextBox.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.nRegistroTextBox.Location = New System.Drawing.Point(112, 70)
        Me.nRegistroTextBox.MaxLength = 30
        Me.nRegistroTextBox.Name = "nRegistroTextBox"
        Me.nRegistroTextBox.Size = New System.Drawing.Size(359, 23)
        Me.nRegistroTextBox.TabIndex = 5
        '
        'nOrdemTextBox
        '
        Me.nOrdemTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.nOrdemTextBox.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.nOrdemTextBox.Location = New System.Drawing.Point(112, 15)
        Me.nOrdemTextBox.MaxLength = 6
        Me.nOrdemTextBox.Name = "nOrdemTextBox"
        Me.nOrdemTextBox.Size = New System.Drawing.Size(105, 23)
        Me.nOrdemTextBox.TabIndex = 1
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(18, 218)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(66, 16)
        Me.Label14.TabIndex = 76
        Me.Label14.Text = "Contador"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(19, 189)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(43, 16)
        Me.Label13.TabIndex = 75
        Me.Label13.Text = "C.P.F."
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(17, 160)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(88, 16)
        Me.Label12.TabIndex = 74
        Me.Label12.Text = "Responsável"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(17, 131)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(127, 16)
        Me.Label11.TabIndex = 73
        Me.Label11.Text = "Início da Atividade"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(17, 73)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(78, 16)
        Me.Label10.TabIndex = 72
        Me.Label10.Text = "Nº Registro"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(17, 44)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(80, 16)
        Me.Label9.TabIndex = 71
        Me.Label9.Text = "Data Inicial"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(17, 22)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(89, 16)
        Me.Label8.TabIndex = 70
        Me.Label8.Text = "Nº de Ordem"
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(12, 9)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(470, 266)
        Me.Label7.TabIndex = 69
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(152, 17)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(0, 13)
        Me.Label6.TabIndex = 65
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(9, 318)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(475, 2)
        Me.Label2.TabIndex = 61
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(484, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(3, 315)
        Me.Label3.TabIndex = 80
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(8, 4)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(3, 315)
        Me.Label4.TabIndex = 79
        '
        'QtdeFolhasTextBox
        '
        Me.QtdeFolhasTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.QtdeFolhasTextBox.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.QtdeFolhasTextBox.Location = New System.Drawing.Point(349, 15)
        Me.QtdeFolhasTextBox.MaxLength = 6
        Me.QtdeFolhasTextBox.Name = "QtdeFolhasTextBox"
        Me.QtdeFolhasTextBox.Size = New System.Drawing.Size(105, 23)
        Me.QtdeFolhasTextBox.TabIndex = 2
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(235, 22)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(108, 16)
        Me.Label5.TabIndex = 83
        Me.Label5.Text = "Qtde. de Folhas"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(269, 44)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(73, 16)
        Me.Label16.TabIndex = 84
        Me.Label16.Text = "Data Final"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(17, 102)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(172, 16)
        Me.Label17.TabIndex = 87
        Me.Label17.Text = "Orgão Registro Comercial"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(294, 131)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(48, 16)
        Me.Label18.TabIndex = 88
        Me.Label18.Text = "Termo"
        '
        'CrcTextBox
        '
        Me.CrcTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CrcTextBox.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.CrcTextBox.Location = New System.Drawing.Point(113, 244)
        Me.CrcTextBox.MaxLength = 30
        Me.CrcTextBox.Name = "CrcTextBox"
        Me.CrcTextBox.Size = New System.Drawing.Size(191, 23)
        Me.CrcTextBox.TabIndex = 12
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(18, 247)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(47, 16)
        Me.Label19.TabIndex = 90
        Me.Label19.Text = "C.R.C."
        '
        'TermoPanel
        '
        Me.TermoPanel.Controls.Add(Me.FechamentoRadioButton)
        Me.TermoPanel.Controls.Add(Me.AberturaRadioButton)
        Me.TermoPanel.Location = New System.Drawing.Point(348, 121)
        Me.TermoPanel.Name = "TermoPanel"
        Me.TermoPanel.Size = New System.Drawing.Size(122, 39)
        Me.TermoPanel.TabIndex = 8
        '
        'FechamentoRadioButton
        '
        Me.FechamentoRadioButton.AutoSize = True
        Me.FechamentoRadioButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FechamentoRadioButton.Location = New System.Drawing.Point(3, 18)
        Me.FechamentoRadioButton.Name = "FechamentoRadioButton"
        Me.FechamentoRadioButton.Size = New System.Drawing.Size(93, 18)
        Me.FechamentoRadioButton.TabIndex = 1
        Me.FechamentoRadioButton.TabStop = True
        Me.FechamentoRadioButton.Text = "Fechamento"
        Me.FechamentoRadioButton.UseVisualStyleBackColor = True
        '
        'AberturaRadioButton
        '
        Me.AberturaRadioButton.AutoSize = True
        Me.AberturaRadioButton.Checked = True
        Me.AberturaRadioButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AberturaRadioButton.Location = New System.Drawing.Point(3, 1)
        Me.AberturaRadioButton.Name = "AberturaRadioButton"
        Me.AberturaRadioButton.Size = New System.Drawing.Size(74, 18)
        Me.AberturaRadioButton.TabIndex = 0
        Me.AberturaRadioButton.TabStop = True
        Me.AberturaRadioButton.Text = "Abertura"
        Me.AberturaRadioButton.UseVisualStyleBackColor = True
        '
        'InicialMaskedTextBox
        '
        Me.InicialMaskedTextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InicialMaskedTextBox.Location = New System.Drawing.Point(112, 41)
        Me.InicialMaskedTextBox.Mask = "00/00/0000"
        Me.InicialMaskedTextBox.Name = "InicialMaskedTextBox"
        Me.InicialMaskedTextBox.Size = New System.Drawing.Size(105, 25)
        Me.InicialMaskedTextBox.TabIndex = 3
        Me.InicialMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.InicialMaskedTextBox.ValidatingType = GetType(Date)
        '
        'FinalMaskedTextBox
        '
        Me.FinalMaskedTextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FinalMaskedTextBox.Location = New System.Drawing.Point(349, 40)
        Me.FinalMaskedTextBox.Mask = "00/00/0000"
        Me.FinalMaskedTextBox.Name = "FinalMaskedTextBox"
        Me.FinalMaskedTextBox.Size = New System.Drawing.Size(105, 25)
        Me.FinalMaskedTextBox.TabIndex = 4
        Me.FinalMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.FinalMaskedTextBox.ValidatingType = GetType(Date)
        '
        'InicioMaskedTextBox
        '
        Me.InicioMaskedTextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InicioMaskedTextBox.Location = New System.Drawing.Point(169, 126)
        Me.InicioMaskedTextBox.Mask = "00/00/0000"
        Me.InicioMaskedTextBox.Name = "InicioMaskedTextBox"
        Me.InicioMaskedTextBox.Size = New System.Drawing.Size(105, 25)
        Me.InicioMaskedTextBox.TabIndex = 7
        Me.InicioMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.InicioMaskedTextBox.ValidatingType = GetType(Date)
        '
        'FormTermo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(494, 325)
        Me.ControlBox = False
        Me.Controls.Add(Me.InicioMaskedTextBox)
        Me.Controls.Add(Me.FinalMaskedTextBox)
        Me.Controls.Add(Me.InicialMaskedTextBox)
        Me.Controls.Add(Me.ResponsavelTextBox)
        Me.Controls.Add(Me.TermoPanel)
        Me.Controls.Add(Me.CrcTextBox)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.QtdeFolhasTextBox)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.F7Button)
        Me.Controls.Add(Me.ContadorTextBox)
        Me.Controls.Add(Me.CpfTextBox)
        Me.Controls.Add(Me.OrgaoRegisComercialTextBox)
        Me.Controls.Add(Me.nRegistroTextBox)
        Me.Controls.Add(Me.nOrdemTextBox)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.KeyPreview = True
        Me.Name = "FormTermo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Impressão de Termos"
        Me.TermoPanel.ResumeLayout(False)
        Me.TermoPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents F7Button As System.Windows.Forms.Button
    Friend WithEvents ContadorTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CpfTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ResponsavelTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OrgaoRegisComercialTextBox As System.Windows.Forms.TextBox
    Friend WithEvents nRegistroTextBox As System.Windows.Forms.TextBox
    Friend WithEvents nOrdemTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents QtdeFolhasTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents CrcTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents TermoPanel As System.Windows.Forms.Panel
    Friend WithEvents FechamentoRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents AberturaRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents InicialMaskedTextBox As System.Windows.Forms.MaskedTextBox
    Friend WithEvents FinalMaskedTextBox As System.Windows.Forms.MaskedTextBox
    Friend WithEvents InicioMaskedTextBox As System.Windows.Forms.MaskedTextBox
End Class
