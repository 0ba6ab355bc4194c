Partial Class FormReceita
    Inherits System.Windows.Forms.Form

    'NOTA: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormReceita))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.OrgaoCRComboBox = New System.Windows.Forms.ComboBox()
        Me.IdReceitaComboBox = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.UfCRComboBox = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.VMeio2FimLabel = New System.Windows.Forms.Label()
        Me.UsoComboBox = New System.Windows.Forms.ComboBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.SexoComboBox = New System.Windows.Forms.ComboBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.IdadeTextBox = New System.Windows.Forms.TextBox()
        Me.CIDTextBox = New System.Windows.Forms.TextBox()
        Me.PacienteTextBox = New System.Windows.Forms.TextBox()
        Me.EspecialidadeTextBox = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.UfCrEnderecoComboBox = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.BairroCRTextBox = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.CidadeCRTextBox = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.EnderecoCrTextBox = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.CEPCRTextBox = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.CRTextBox = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TabelaLabel = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.DDDCRTextBox = New System.Windows.Forms.TextBox()
        Me.TelefoneCRTextBox = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.F5Button = New System.Windows.Forms.Button()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F6Button = New System.Windows.Forms.Button()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.CompradorTextBox = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.EnderecoTextBox = New System.Windows.Forms.TextBox()
        Me.DocumentoTextBox = New System.Windows.Forms.TextBox()
        Me.NotificacaoTextBox = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.PrescricaoMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.UFComboBox = New System.Windows.Forms.ComboBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.TipoDocComboBox = New System.Windows.Forms.ComboBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.OrgaoComboBox = New System.Windows.Forms.ComboBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.NroTextBox = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.BairroTextBox = New System.Windows.Forms.TextBox()
        Me.CidadeTextBox = New System.Windows.Forms.TextBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.CepTextBox = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.TelefoneTextBox = New System.Windows.Forms.TextBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.ObsTextBox = New System.Windows.Forms.TextBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.onlineLabel = New System.Windows.Forms.Label()
        Me.NomeCRTextBox = New System.Windows.Forms.TextBox()
        Me.F7Button = New System.Windows.Forms.Button()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.prtDoc = New System.Drawing.Printing.PrintDocument()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(777, 6)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(2, 550)
        Me.Label1.TabIndex = 128
        '
        'OrgaoCRComboBox
        '
        Me.OrgaoCRComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OrgaoCRComboBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OrgaoCRComboBox.Items.AddRange(New Object() {"", "CRM", "CRO", "CRMV"})
        Me.OrgaoCRComboBox.Location = New System.Drawing.Point(407, 44)
        Me.OrgaoCRComboBox.Name = "OrgaoCRComboBox"
        Me.OrgaoCRComboBox.Size = New System.Drawing.Size(80, 27)
        Me.OrgaoCRComboBox.TabIndex = 2
        '
        'IdReceitaComboBox
        '
        Me.IdReceitaComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.IdReceitaComboBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IdReceitaComboBox.Location = New System.Drawing.Point(673, 9)
        Me.IdReceitaComboBox.Name = "IdReceitaComboBox"
        Me.IdReceitaComboBox.Size = New System.Drawing.Size(97, 26)
        Me.IdReceitaComboBox.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.IdReceitaComboBox, "Selecione a Receita")
        Me.IdReceitaComboBox.Visible = False
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(9, 555)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(770, 2)
        Me.Label2.TabIndex = 235
        '
        'UfCRComboBox
        '
        Me.UfCRComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UfCRComboBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UfCRComboBox.Location = New System.Drawing.Point(585, 44)
        Me.UfCRComboBox.Name = "UfCRComboBox"
        Me.UfCRComboBox.Size = New System.Drawing.Size(185, 27)
        Me.UfCRComboBox.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.UfCRComboBox, "UF do CR Informado")
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label7.ForeColor = System.Drawing.Color.Red
        Me.Label7.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label7.Location = New System.Drawing.Point(8, 513)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(770, 2)
        Me.Label7.TabIndex = 264
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VMeio2FimLabel
        '
        Me.VMeio2FimLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VMeio2FimLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.VMeio2FimLabel.ForeColor = System.Drawing.Color.Red
        Me.VMeio2FimLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.VMeio2FimLabel.Location = New System.Drawing.Point(8, 508)
        Me.VMeio2FimLabel.Name = "VMeio2FimLabel"
        Me.VMeio2FimLabel.Size = New System.Drawing.Size(770, 2)
        Me.VMeio2FimLabel.TabIndex = 263
        Me.VMeio2FimLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'UsoComboBox
        '
        Me.UsoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UsoComboBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UsoComboBox.FormattingEnabled = True
        Me.UsoComboBox.Items.AddRange(New Object() {"Não", "Sim"})
        Me.UsoComboBox.Location = New System.Drawing.Point(700, 474)
        Me.UsoComboBox.Name = "UsoComboBox"
        Me.UsoComboBox.Size = New System.Drawing.Size(70, 27)
        Me.UsoComboBox.TabIndex = 31
        Me.ToolTip1.SetToolTip(Me.UsoComboBox, "O Medicamento Solicitado é de Uso Contínuo")
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.Location = New System.Drawing.Point(560, 478)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(134, 19)
        Me.Label31.TabIndex = 262
        Me.Label31.Text = "Uso Prolongado"
        '
        'SexoComboBox
        '
        Me.SexoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SexoComboBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SexoComboBox.FormattingEnabled = True
        Me.SexoComboBox.Items.AddRange(New Object() {"", "Feminino", "Masculino"})
        Me.SexoComboBox.Location = New System.Drawing.Point(418, 475)
        Me.SexoComboBox.Name = "SexoComboBox"
        Me.SexoComboBox.Size = New System.Drawing.Size(105, 27)
        Me.SexoComboBox.TabIndex = 30
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(364, 478)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(48, 19)
        Me.Label30.TabIndex = 261
        Me.Label30.Text = "Sexo"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Location = New System.Drawing.Point(193, 478)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(47, 19)
        Me.Label29.TabIndex = 260
        Me.Label29.Text = "anos"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.Location = New System.Drawing.Point(14, 478)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(51, 19)
        Me.Label28.TabIndex = 259
        Me.Label28.Text = "Idade"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(614, 446)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(37, 19)
        Me.Label27.TabIndex = 258
        Me.Label27.Text = "CID"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(14, 446)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(75, 19)
        Me.Label26.TabIndex = 257
        Me.Label26.Text = "Paciente"
        '
        'IdadeTextBox
        '
        Me.IdadeTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.IdadeTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IdadeTextBox.Location = New System.Drawing.Point(133, 474)
        Me.IdadeTextBox.MaxLength = 3
        Me.IdadeTextBox.Name = "IdadeTextBox"
        Me.IdadeTextBox.Size = New System.Drawing.Size(54, 26)
        Me.IdadeTextBox.TabIndex = 29
        '
        'CIDTextBox
        '
        Me.CIDTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CIDTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CIDTextBox.Location = New System.Drawing.Point(671, 442)
        Me.CIDTextBox.MaxLength = 10
        Me.CIDTextBox.Name = "CIDTextBox"
        Me.CIDTextBox.Size = New System.Drawing.Size(99, 26)
        Me.CIDTextBox.TabIndex = 28
        Me.ToolTip1.SetToolTip(Me.CIDTextBox, "Código CID(Classificação Internacional  de Doenças)")
        '
        'PacienteTextBox
        '
        Me.PacienteTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.PacienteTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PacienteTextBox.Location = New System.Drawing.Point(133, 443)
        Me.PacienteTextBox.MaxLength = 100
        Me.PacienteTextBox.Name = "PacienteTextBox"
        Me.PacienteTextBox.Size = New System.Drawing.Size(390, 26)
        Me.PacienteTextBox.TabIndex = 27
        Me.ToolTip1.SetToolTip(Me.PacienteTextBox, "Nome do Paciente")
        '
        'EspecialidadeTextBox
        '
        Me.EspecialidadeTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.EspecialidadeTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EspecialidadeTextBox.Location = New System.Drawing.Point(133, 166)
        Me.EspecialidadeTextBox.Name = "EspecialidadeTextBox"
        Me.EspecialidadeTextBox.Size = New System.Drawing.Size(364, 26)
        Me.EspecialidadeTextBox.TabIndex = 11
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(15, 169)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(116, 19)
        Me.Label20.TabIndex = 251
        Me.Label20.Text = "Especialidade"
        '
        'UfCrEnderecoComboBox
        '
        Me.UfCrEnderecoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UfCrEnderecoComboBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UfCrEnderecoComboBox.Location = New System.Drawing.Point(585, 166)
        Me.UfCrEnderecoComboBox.Name = "UfCrEnderecoComboBox"
        Me.UfCrEnderecoComboBox.Size = New System.Drawing.Size(185, 27)
        Me.UfCrEnderecoComboBox.TabIndex = 12
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(519, 169)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(63, 19)
        Me.Label19.TabIndex = 250
        Me.Label19.Text = "Estado"
        '
        'BairroCRTextBox
        '
        Me.BairroCRTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.BairroCRTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BairroCRTextBox.Location = New System.Drawing.Point(522, 138)
        Me.BairroCRTextBox.Name = "BairroCRTextBox"
        Me.BairroCRTextBox.Size = New System.Drawing.Size(248, 26)
        Me.BairroCRTextBox.TabIndex = 10
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(467, 139)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(56, 19)
        Me.Label16.TabIndex = 248
        Me.Label16.Text = "Bairro"
        '
        'CidadeCRTextBox
        '
        Me.CidadeCRTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CidadeCRTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CidadeCRTextBox.Location = New System.Drawing.Point(133, 136)
        Me.CidadeCRTextBox.Name = "CidadeCRTextBox"
        Me.CidadeCRTextBox.Size = New System.Drawing.Size(326, 26)
        Me.CidadeCRTextBox.TabIndex = 9
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(15, 139)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(63, 19)
        Me.Label15.TabIndex = 247
        Me.Label15.Text = "Cidade"
        '
        'EnderecoCrTextBox
        '
        Me.EnderecoCrTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.EnderecoCrTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EnderecoCrTextBox.Location = New System.Drawing.Point(133, 106)
        Me.EnderecoCrTextBox.Name = "EnderecoCrTextBox"
        Me.EnderecoCrTextBox.Size = New System.Drawing.Size(494, 26)
        Me.EnderecoCrTextBox.TabIndex = 7
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(15, 109)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(83, 19)
        Me.Label14.TabIndex = 246
        Me.Label14.Text = "Endereço"
        '
        'CEPCRTextBox
        '
        Me.CEPCRTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CEPCRTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CEPCRTextBox.Location = New System.Drawing.Point(682, 106)
        Me.CEPCRTextBox.MaxLength = 8
        Me.CEPCRTextBox.Name = "CEPCRTextBox"
        Me.CEPCRTextBox.Size = New System.Drawing.Size(86, 26)
        Me.CEPCRTextBox.TabIndex = 8
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(633, 109)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(43, 19)
        Me.Label13.TabIndex = 245
        Me.Label13.Text = "CEP"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(15, 79)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(54, 19)
        Me.Label12.TabIndex = 244
        Me.Label12.Text = "Nome"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(519, 49)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(63, 19)
        Me.Label11.TabIndex = 243
        Me.Label11.Text = "Estado"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(352, 49)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(56, 19)
        Me.Label10.TabIndex = 242
        Me.Label10.Text = "Orgão"
        '
        'CRTextBox
        '
        Me.CRTextBox.AccessibleDescription = ""
        Me.CRTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CRTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CRTextBox.Location = New System.Drawing.Point(133, 44)
        Me.CRTextBox.MaxLength = 19
        Me.CRTextBox.Name = "CRTextBox"
        Me.CRTextBox.Size = New System.Drawing.Size(185, 26)
        Me.CRTextBox.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.CRTextBox, "Código de Registro CRM, CRO ou CRV")
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(15, 49)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(110, 19)
        Me.Label9.TabIndex = 241
        Me.Label9.Text = "Registro / CR"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(133, 13)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(59, 19)
        Me.Label8.TabIndex = 240
        Me.Label8.Text = "Tabela"
        '
        'TabelaLabel
        '
        Me.TabelaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TabelaLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabelaLabel.Location = New System.Drawing.Point(197, 11)
        Me.TabelaLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.TabelaLabel.Name = "TabelaLabel"
        Me.TabelaLabel.Size = New System.Drawing.Size(400, 22)
        Me.TabelaLabel.TabIndex = 239
        Me.TabelaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(9, 437)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(767, 2)
        Me.Label6.TabIndex = 238
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(9, 37)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(767, 2)
        Me.Label3.TabIndex = 236
        '
        'Label18
        '
        Me.Label18.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label18.Location = New System.Drawing.Point(9, 6)
        Me.Label18.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(768, 2)
        Me.Label18.TabIndex = 234
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(8, 6)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(2, 550)
        Me.Label5.TabIndex = 233
        '
        'DDDCRTextBox
        '
        Me.DDDCRTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.DDDCRTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DDDCRTextBox.Location = New System.Drawing.Point(618, 75)
        Me.DDDCRTextBox.MaxLength = 3
        Me.DDDCRTextBox.Name = "DDDCRTextBox"
        Me.DDDCRTextBox.Size = New System.Drawing.Size(49, 26)
        Me.DDDCRTextBox.TabIndex = 5
        Me.DDDCRTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TelefoneCRTextBox
        '
        Me.TelefoneCRTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TelefoneCRTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TelefoneCRTextBox.Location = New System.Drawing.Point(671, 75)
        Me.TelefoneCRTextBox.MaxLength = 9
        Me.TelefoneCRTextBox.Name = "TelefoneCRTextBox"
        Me.TelefoneCRTextBox.Size = New System.Drawing.Size(97, 26)
        Me.TelefoneCRTextBox.TabIndex = 6
        Me.TelefoneCRTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(519, 79)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(74, 19)
        Me.Label17.TabIndex = 284
        Me.Label17.Text = "Telefone"
        '
        'F5Button
        '
        Me.F5Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F5Button.Image = CType(resources.GetObject("F5Button.Image"), System.Drawing.Image)
        Me.F5Button.Location = New System.Drawing.Point(206, 517)
        Me.F5Button.Name = "F5Button"
        Me.F5Button.Size = New System.Drawing.Size(70, 35)
        Me.F5Button.TabIndex = 32
        Me.F5Button.Text = "F5"
        Me.F5Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.F5Button, "Selecione os Produtos da Receita")
        Me.F5Button.UseVisualStyleBackColor = True
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(510, 517)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(70, 35)
        Me.F12Button.TabIndex = 36
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.F12Button, "Salvar")
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.Location = New System.Drawing.Point(434, 517)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(70, 35)
        Me.F9Button.TabIndex = 35
        Me.F9Button.Text = "F9"
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.F9Button, "Abandonar Alterações e Sair ")
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F6Button
        '
        Me.F6Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F6Button.Image = CType(resources.GetObject("F6Button.Image"), System.Drawing.Image)
        Me.F6Button.Location = New System.Drawing.Point(282, 518)
        Me.F6Button.Name = "F6Button"
        Me.F6Button.Size = New System.Drawing.Size(70, 35)
        Me.F6Button.TabIndex = 33
        Me.F6Button.Text = "F6"
        Me.F6Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F6Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.F6Button, "Excluir Receita")
        Me.F6Button.UseVisualStyleBackColor = True
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(491, 377)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(117, 19)
        Me.Label25.TabIndex = 256
        Me.Label25.Text = "Nº Notificação"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(15, 230)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(96, 19)
        Me.Label21.TabIndex = 252
        Me.Label21.Text = "Comprador"
        '
        'CompradorTextBox
        '
        Me.CompradorTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CompradorTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CompradorTextBox.Location = New System.Drawing.Point(133, 227)
        Me.CompradorTextBox.MaxLength = 100
        Me.CompradorTextBox.Name = "CompradorTextBox"
        Me.CompradorTextBox.Size = New System.Drawing.Size(409, 26)
        Me.CompradorTextBox.TabIndex = 13
        Me.ToolTip1.SetToolTip(Me.CompradorTextBox, "Nome do Comprador")
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(14, 374)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(91, 19)
        Me.Label22.TabIndex = 253
        Me.Label22.Text = "Prescrição"
        '
        'EnderecoTextBox
        '
        Me.EnderecoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.EnderecoTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EnderecoTextBox.Location = New System.Drawing.Point(133, 257)
        Me.EnderecoTextBox.MaxLength = 50
        Me.EnderecoTextBox.Name = "EnderecoTextBox"
        Me.EnderecoTextBox.Size = New System.Drawing.Size(258, 26)
        Me.EnderecoTextBox.TabIndex = 15
        '
        'DocumentoTextBox
        '
        Me.DocumentoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.DocumentoTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DocumentoTextBox.Location = New System.Drawing.Point(133, 317)
        Me.DocumentoTextBox.MaxLength = 15
        Me.DocumentoTextBox.Name = "DocumentoTextBox"
        Me.DocumentoTextBox.Size = New System.Drawing.Size(212, 26)
        Me.DocumentoTextBox.TabIndex = 21
        '
        'NotificacaoTextBox
        '
        Me.NotificacaoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.NotificacaoTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NotificacaoTextBox.Location = New System.Drawing.Point(614, 371)
        Me.NotificacaoTextBox.MaxLength = 20
        Me.NotificacaoTextBox.Name = "NotificacaoTextBox"
        Me.NotificacaoTextBox.Size = New System.Drawing.Size(156, 26)
        Me.NotificacaoTextBox.TabIndex = 25
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(15, 260)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(83, 19)
        Me.Label23.TabIndex = 254
        Me.Label23.Text = "Endereço"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(17, 320)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(98, 19)
        Me.Label24.TabIndex = 255
        Me.Label24.Text = "Documento"
        '
        'PrescricaoMaskedTextBox
        '
        Me.PrescricaoMaskedTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.PrescricaoMaskedTextBox.Location = New System.Drawing.Point(133, 371)
        Me.PrescricaoMaskedTextBox.Mask = "00/00/0000"
        Me.PrescricaoMaskedTextBox.Name = "PrescricaoMaskedTextBox"
        Me.PrescricaoMaskedTextBox.Size = New System.Drawing.Size(86, 26)
        Me.PrescricaoMaskedTextBox.TabIndex = 24
        Me.ToolTip1.SetToolTip(Me.PrescricaoMaskedTextBox, "Data da Prescrição da Receita do Paciente")
        Me.PrescricaoMaskedTextBox.ValidatingType = GetType(Date)
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(519, 294)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(63, 19)
        Me.Label32.TabIndex = 265
        Me.Label32.Text = "Estado"
        '
        'UFComboBox
        '
        Me.UFComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UFComboBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UFComboBox.Location = New System.Drawing.Point(585, 289)
        Me.UFComboBox.Name = "UFComboBox"
        Me.UFComboBox.Size = New System.Drawing.Size(185, 27)
        Me.UFComboBox.TabIndex = 20
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(355, 322)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(82, 19)
        Me.Label33.TabIndex = 266
        Me.Label33.Text = "Tipo Doc."
        '
        'TipoDocComboBox
        '
        Me.TipoDocComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TipoDocComboBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TipoDocComboBox.Location = New System.Drawing.Point(441, 320)
        Me.TipoDocComboBox.Name = "TipoDocComboBox"
        Me.TipoDocComboBox.Size = New System.Drawing.Size(186, 27)
        Me.TipoDocComboBox.TabIndex = 22
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.Location = New System.Drawing.Point(633, 324)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(56, 19)
        Me.Label34.TabIndex = 267
        Me.Label34.Text = "Orgão"
        '
        'OrgaoComboBox
        '
        Me.OrgaoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OrgaoComboBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OrgaoComboBox.Location = New System.Drawing.Point(690, 320)
        Me.OrgaoComboBox.Name = "OrgaoComboBox"
        Me.OrgaoComboBox.Size = New System.Drawing.Size(80, 27)
        Me.OrgaoComboBox.TabIndex = 23
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.Location = New System.Drawing.Point(418, 260)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(27, 19)
        Me.Label35.TabIndex = 274
        Me.Label35.Text = "Nº"
        '
        'NroTextBox
        '
        Me.NroTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.NroTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NroTextBox.Location = New System.Drawing.Point(441, 257)
        Me.NroTextBox.MaxLength = 15
        Me.NroTextBox.Name = "NroTextBox"
        Me.NroTextBox.Size = New System.Drawing.Size(56, 26)
        Me.NroTextBox.TabIndex = 16
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.Location = New System.Drawing.Point(509, 260)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(56, 19)
        Me.Label36.TabIndex = 276
        Me.Label36.Text = "Bairro"
        '
        'BairroTextBox
        '
        Me.BairroTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.BairroTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BairroTextBox.Location = New System.Drawing.Point(565, 257)
        Me.BairroTextBox.MaxLength = 15
        Me.BairroTextBox.Name = "BairroTextBox"
        Me.BairroTextBox.Size = New System.Drawing.Size(205, 26)
        Me.BairroTextBox.TabIndex = 17
        '
        'CidadeTextBox
        '
        Me.CidadeTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CidadeTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CidadeTextBox.Location = New System.Drawing.Point(133, 287)
        Me.CidadeTextBox.MaxLength = 50
        Me.CidadeTextBox.Name = "CidadeTextBox"
        Me.CidadeTextBox.Size = New System.Drawing.Size(212, 26)
        Me.CidadeTextBox.TabIndex = 18
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.Location = New System.Drawing.Point(15, 290)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(63, 19)
        Me.Label37.TabIndex = 279
        Me.Label37.Text = "Cidade"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.Location = New System.Drawing.Point(370, 294)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(43, 19)
        Me.Label38.TabIndex = 281
        Me.Label38.Text = "CEP"
        '
        'CepTextBox
        '
        Me.CepTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CepTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CepTextBox.Location = New System.Drawing.Point(411, 287)
        Me.CepTextBox.MaxLength = 8
        Me.CepTextBox.Name = "CepTextBox"
        Me.CepTextBox.Size = New System.Drawing.Size(86, 26)
        Me.CepTextBox.TabIndex = 19
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.Location = New System.Drawing.Point(548, 230)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(74, 19)
        Me.Label39.TabIndex = 287
        Me.Label39.Text = "Telefone"
        '
        'TelefoneTextBox
        '
        Me.TelefoneTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TelefoneTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TelefoneTextBox.Location = New System.Drawing.Point(624, 227)
        Me.TelefoneTextBox.MaxLength = 15
        Me.TelefoneTextBox.Name = "TelefoneTextBox"
        Me.TelefoneTextBox.Size = New System.Drawing.Size(146, 26)
        Me.TelefoneTextBox.TabIndex = 14
        '
        'Label40
        '
        Me.Label40.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label40.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.Location = New System.Drawing.Point(9, 362)
        Me.Label40.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(767, 2)
        Me.Label40.TabIndex = 288
        '
        'ObsTextBox
        '
        Me.ObsTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.ObsTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ObsTextBox.Location = New System.Drawing.Point(133, 403)
        Me.ObsTextBox.MaxLength = 100
        Me.ObsTextBox.Name = "ObsTextBox"
        Me.ObsTextBox.Size = New System.Drawing.Size(637, 26)
        Me.ObsTextBox.TabIndex = 26
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.Location = New System.Drawing.Point(14, 406)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(101, 19)
        Me.Label41.TabIndex = 290
        Me.Label41.Text = "Observação"
        '
        'onlineLabel
        '
        Me.onlineLabel.AutoSize = True
        Me.onlineLabel.BackColor = System.Drawing.Color.Transparent
        Me.onlineLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.onlineLabel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.onlineLabel.ForeColor = System.Drawing.Color.Red
        Me.onlineLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.onlineLabel.Location = New System.Drawing.Point(338, 199)
        Me.onlineLabel.Name = "onlineLabel"
        Me.onlineLabel.Size = New System.Drawing.Size(66, 18)
        Me.onlineLabel.TabIndex = 296
        Me.onlineLabel.Text = "Off-Line"
        Me.onlineLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.onlineLabel, "Status de Conexão com Banco 'Nuvem'; Se Off-Line Novas Informações do CRM Não Ser" &
        "ão Atualizadas;")
        '
        'NomeCRTextBox
        '
        Me.NomeCRTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.NomeCRTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NomeCRTextBox.Location = New System.Drawing.Point(133, 75)
        Me.NomeCRTextBox.MaxLength = 50
        Me.NomeCRTextBox.Name = "NomeCRTextBox"
        Me.NomeCRTextBox.Size = New System.Drawing.Size(380, 26)
        Me.NomeCRTextBox.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.NomeCRTextBox, "Nome do Médico, Odontologista ou Veterinário")
        '
        'F7Button
        '
        Me.F7Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F7Button.Image = CType(resources.GetObject("F7Button.Image"), System.Drawing.Image)
        Me.F7Button.Location = New System.Drawing.Point(358, 517)
        Me.F7Button.Name = "F7Button"
        Me.F7Button.Size = New System.Drawing.Size(70, 35)
        Me.F7Button.TabIndex = 34
        Me.F7Button.Text = "F7"
        Me.F7Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F7Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.F7Button, "Excluir Receita")
        Me.F7Button.UseVisualStyleBackColor = True
        '
        'Label42
        '
        Me.Label42.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label42.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label42.ForeColor = System.Drawing.Color.Red
        Me.Label42.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label42.Location = New System.Drawing.Point(10, 208)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(768, 3)
        Me.Label42.TabIndex = 295
        Me.Label42.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'prtDoc
        '
        '
        'FormReceita
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.ControlBox = False
        Me.Controls.Add(Me.F7Button)
        Me.Controls.Add(Me.onlineLabel)
        Me.Controls.Add(Me.Label42)
        Me.Controls.Add(Me.F6Button)
        Me.Controls.Add(Me.F5Button)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.Label41)
        Me.Controls.Add(Me.ObsTextBox)
        Me.Controls.Add(Me.Label40)
        Me.Controls.Add(Me.TelefoneTextBox)
        Me.Controls.Add(Me.Label39)
        Me.Controls.Add(Me.DDDCRTextBox)
        Me.Controls.Add(Me.TelefoneCRTextBox)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.CepTextBox)
        Me.Controls.Add(Me.Label38)
        Me.Controls.Add(Me.Label37)
        Me.Controls.Add(Me.CidadeTextBox)
        Me.Controls.Add(Me.BairroTextBox)
        Me.Controls.Add(Me.Label36)
        Me.Controls.Add(Me.NroTextBox)
        Me.Controls.Add(Me.Label35)
        Me.Controls.Add(Me.OrgaoCRComboBox)
        Me.Controls.Add(Me.IdReceitaComboBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.OrgaoComboBox)
        Me.Controls.Add(Me.Label34)
        Me.Controls.Add(Me.TipoDocComboBox)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.UFComboBox)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.UfCRComboBox)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.VMeio2FimLabel)
        Me.Controls.Add(Me.PrescricaoMaskedTextBox)
        Me.Controls.Add(Me.UsoComboBox)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.SexoComboBox)
        Me.Controls.Add(Me.Label30)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.IdadeTextBox)
        Me.Controls.Add(Me.CIDTextBox)
        Me.Controls.Add(Me.PacienteTextBox)
        Me.Controls.Add(Me.NotificacaoTextBox)
        Me.Controls.Add(Me.DocumentoTextBox)
        Me.Controls.Add(Me.EnderecoTextBox)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.CompradorTextBox)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.EspecialidadeTextBox)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.UfCrEnderecoComboBox)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.BairroCRTextBox)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.CidadeCRTextBox)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.EnderecoCrTextBox)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.CEPCRTextBox)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.NomeCRTextBox)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.CRTextBox)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.TabelaLabel)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Label1)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(800, 600)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "FormReceita"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Identificação"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
