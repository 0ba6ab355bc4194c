Partial Class FormDep001
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDep001))
        Me.codigoLabel = New System.Windows.Forms.Label()
        Me.limiteLabel = New System.Windows.Forms.Label()
        Me.nomeLabel = New System.Windows.Forms.Label()
        Me.situacaoLabel = New System.Windows.Forms.Label()
        Me.debitoLabel = New System.Windows.Forms.Label()
        Me.malaDiretaLabel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.situacaoTextBox = New System.Windows.Forms.TextBox()
        Me.debitoValorLabel = New System.Windows.Forms.Label()
        Me.nomeTextBox = New System.Windows.Forms.TextBox()
        Me.saldoLabel = New System.Windows.Forms.Label()
        Me.saldoValorLabel = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.dataLabel = New System.Windows.Forms.Label()
        Me.dataMaskEdit = New System.Windows.Forms.MaskedTextBox()
        Me.endLabel = New System.Windows.Forms.Label()
        Me.endTextBox = New System.Windows.Forms.TextBox()
        Me.cidadeLabel = New System.Windows.Forms.Label()
        Me.cidadeTextBox = New System.Windows.Forms.TextBox()
        Me.nroImovelLabel = New System.Windows.Forms.Label()
        Me.nroImovelTextBox = New System.Windows.Forms.TextBox()
        Me.cepLabel = New System.Windows.Forms.Label()
        Me.cepTextBox = New System.Windows.Forms.TextBox()
        Me.foneLabel = New System.Windows.Forms.Label()
        Me.foneTextBox = New System.Windows.Forms.TextBox()
        Me.grupoLabel = New System.Windows.Forms.Label()
        Me.ufLabel = New System.Windows.Forms.Label()
        Me.ufComboBox = New System.Windows.Forms.ComboBox()
        Me.grupoComboBox = New System.Windows.Forms.ComboBox()
        Me.setorComboBox = New System.Windows.Forms.ComboBox()
        Me.setorLabel = New System.Windows.Forms.Label()
        Me.cpfcnpjLabel = New System.Windows.Forms.Label()
        Me.cpfCnpjTextbox = New System.Windows.Forms.TextBox()
        Me.f8Button = New System.Windows.Forms.Button()
        Me.f9Button = New System.Windows.Forms.Button()
        Me.situLabel = New System.Windows.Forms.Label()
        Me.f7Button = New System.Windows.Forms.Button()
        Me.redoButton = New System.Windows.Forms.Button()
        Me.f12Button = New System.Windows.Forms.Button()
        Me.cancButton = New System.Windows.Forms.Button()
        Me.delButton = New System.Windows.Forms.Button()
        Me.f4Button = New System.Windows.Forms.Button()
        Me.f3Button = New System.Windows.Forms.Button()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.limiteMaskEdit = New System.Windows.Forms.MaskedTextBox()
        Me.bairroLabel = New System.Windows.Forms.Label()
        Me.bairroTextBox = New System.Windows.Forms.TextBox()
        Me.complLabel = New System.Windows.Forms.Label()
        Me.complTextBox = New System.Windows.Forms.TextBox()
        Me.codigoMaskEdit = New System.Windows.Forms.MaskedTextBox()
        Me.BloqueadoCheckBox = New System.Windows.Forms.CheckBox()
        Me.MilhagenCheckBox = New System.Windows.Forms.CheckBox()
        Me.LimpezaButton = New System.Windows.Forms.Button()
        Me.AdmissaoMaskEdit = New System.Windows.Forms.MaskedTextBox()
        Me.AdmissaoLabel = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SexoLabel = New System.Windows.Forms.Label()
        Me.FemininoRadioButton = New System.Windows.Forms.RadioButton()
        Me.MasculinoRadioButton = New System.Windows.Forms.RadioButton()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'codigoLabel
        '
        Me.codigoLabel.AutoSize = True
        Me.codigoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.codigoLabel.Location = New System.Drawing.Point(10, 14)
        Me.codigoLabel.Name = "codigoLabel"
        Me.codigoLabel.Size = New System.Drawing.Size(53, 16)
        Me.codigoLabel.TabIndex = 2
        Me.codigoLabel.Text = "Código"
        '
        'limiteLabel
        '
        Me.limiteLabel.AutoSize = True
        Me.limiteLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.limiteLabel.Location = New System.Drawing.Point(10, 40)
        Me.limiteLabel.Name = "limiteLabel"
        Me.limiteLabel.Size = New System.Drawing.Size(48, 16)
        Me.limiteLabel.TabIndex = 2
        Me.limiteLabel.Text = "Limite"
        '
        'nomeLabel
        '
        Me.nomeLabel.AutoSize = True
        Me.nomeLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nomeLabel.Location = New System.Drawing.Point(212, 14)
        Me.nomeLabel.Name = "nomeLabel"
        Me.nomeLabel.Size = New System.Drawing.Size(45, 16)
        Me.nomeLabel.TabIndex = 4
        Me.nomeLabel.Text = "Nome"
        '
        'situacaoLabel
        '
        Me.situacaoLabel.AutoSize = True
        Me.situacaoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.situacaoLabel.Location = New System.Drawing.Point(189, 40)
        Me.situacaoLabel.Name = "situacaoLabel"
        Me.situacaoLabel.Size = New System.Drawing.Size(118, 16)
        Me.situacaoLabel.TabIndex = 5
        Me.situacaoLabel.Text = "Cartão / Situação"
        '
        'debitoLabel
        '
        Me.debitoLabel.AutoSize = True
        Me.debitoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.debitoLabel.Location = New System.Drawing.Point(10, 65)
        Me.debitoLabel.Name = "debitoLabel"
        Me.debitoLabel.Size = New System.Drawing.Size(49, 16)
        Me.debitoLabel.TabIndex = 8
        Me.debitoLabel.Text = "Débito"
        '
        'malaDiretaLabel
        '
        Me.malaDiretaLabel.AutoSize = True
        Me.malaDiretaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.malaDiretaLabel.Font = New System.Drawing.Font("Arial", 12.25!, System.Drawing.FontStyle.Bold)
        Me.malaDiretaLabel.ForeColor = System.Drawing.Color.Red
        Me.malaDiretaLabel.Location = New System.Drawing.Point(272, 93)
        Me.malaDiretaLabel.Name = "malaDiretaLabel"
        Me.malaDiretaLabel.Size = New System.Drawing.Size(86, 21)
        Me.malaDiretaLabel.TabIndex = 10
        Me.malaDiretaLabel.Text = "Endereço"
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(8, 111)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(264, 2)
        Me.Label1.TabIndex = 11
        '
        'situacaoTextBox
        '
        Me.situacaoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.situacaoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.situacaoTextBox.Location = New System.Drawing.Point(314, 37)
        Me.situacaoTextBox.MaxLength = 50
        Me.situacaoTextBox.Name = "situacaoTextBox"
        Me.situacaoTextBox.Size = New System.Drawing.Size(318, 22)
        Me.situacaoTextBox.TabIndex = 3
        '
        'debitoValorLabel
        '
        Me.debitoValorLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.debitoValorLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.debitoValorLabel.ForeColor = System.Drawing.Color.Red
        Me.debitoValorLabel.Location = New System.Drawing.Point(80, 63)
        Me.debitoValorLabel.Name = "debitoValorLabel"
        Me.debitoValorLabel.Size = New System.Drawing.Size(102, 21)
        Me.debitoValorLabel.TabIndex = 14
        Me.debitoValorLabel.Text = "0,00"
        Me.debitoValorLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'nomeTextBox
        '
        Me.nomeTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.nomeTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nomeTextBox.Location = New System.Drawing.Point(265, 11)
        Me.nomeTextBox.MaxLength = 50
        Me.nomeTextBox.Name = "nomeTextBox"
        Me.nomeTextBox.Size = New System.Drawing.Size(367, 22)
        Me.nomeTextBox.TabIndex = 1
        '
        'saldoLabel
        '
        Me.saldoLabel.AutoSize = True
        Me.saldoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.saldoLabel.Location = New System.Drawing.Point(193, 65)
        Me.saldoLabel.Name = "saldoLabel"
        Me.saldoLabel.Size = New System.Drawing.Size(45, 16)
        Me.saldoLabel.TabIndex = 16
        Me.saldoLabel.Text = "Saldo"
        '
        'saldoValorLabel
        '
        Me.saldoValorLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.saldoValorLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.saldoValorLabel.ForeColor = System.Drawing.Color.Red
        Me.saldoValorLabel.Location = New System.Drawing.Point(262, 65)
        Me.saldoValorLabel.Name = "saldoValorLabel"
        Me.saldoValorLabel.Size = New System.Drawing.Size(102, 21)
        Me.saldoValorLabel.TabIndex = 17
        Me.saldoValorLabel.Text = "0,00"
        Me.saldoValorLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(360, 107)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(277, 2)
        Me.Label5.TabIndex = 18
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(8, 6)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(2, 337)
        Me.Label6.TabIndex = 19
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(8, 7)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(629, 2)
        Me.Label7.TabIndex = 4
        '
        'Label8
        '
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.Location = New System.Drawing.Point(635, 7)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(2, 336)
        Me.Label8.TabIndex = 21
        '
        'Label9
        '
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label9.Location = New System.Drawing.Point(8, 341)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(629, 2)
        Me.Label9.TabIndex = 22
        '
        'dataLabel
        '
        Me.dataLabel.AutoSize = True
        Me.dataLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dataLabel.Location = New System.Drawing.Point(494, 123)
        Me.dataLabel.Name = "dataLabel"
        Me.dataLabel.Size = New System.Drawing.Size(37, 16)
        Me.dataLabel.TabIndex = 24
        Me.dataLabel.Text = "Data"
        '
        'dataMaskEdit
        '
        Me.dataMaskEdit.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dataMaskEdit.Location = New System.Drawing.Point(545, 120)
        Me.dataMaskEdit.Mask = "00/00/0000"
        Me.dataMaskEdit.Name = "dataMaskEdit"
        Me.dataMaskEdit.Size = New System.Drawing.Size(87, 22)
        Me.dataMaskEdit.TabIndex = 8
        Me.dataMaskEdit.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.dataMaskEdit.ValidatingType = GetType(Date)
        '
        'endLabel
        '
        Me.endLabel.AutoSize = True
        Me.endLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.endLabel.Location = New System.Drawing.Point(11, 152)
        Me.endLabel.Name = "endLabel"
        Me.endLabel.Size = New System.Drawing.Size(36, 16)
        Me.endLabel.TabIndex = 26
        Me.endLabel.Text = "End."
        '
        'endTextBox
        '
        Me.endTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.endTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.endTextBox.Location = New System.Drawing.Point(77, 149)
        Me.endTextBox.MaxLength = 50
        Me.endTextBox.Name = "endTextBox"
        Me.endTextBox.Size = New System.Drawing.Size(435, 22)
        Me.endTextBox.TabIndex = 9
        '
        'cidadeLabel
        '
        Me.cidadeLabel.AutoSize = True
        Me.cidadeLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cidadeLabel.Location = New System.Drawing.Point(11, 124)
        Me.cidadeLabel.Name = "cidadeLabel"
        Me.cidadeLabel.Size = New System.Drawing.Size(53, 16)
        Me.cidadeLabel.TabIndex = 28
        Me.cidadeLabel.Text = "Cidade"
        '
        'cidadeTextBox
        '
        Me.cidadeTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.cidadeTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cidadeTextBox.Location = New System.Drawing.Point(77, 121)
        Me.cidadeTextBox.MaxLength = 30
        Me.cidadeTextBox.Name = "cidadeTextBox"
        Me.cidadeTextBox.Size = New System.Drawing.Size(182, 22)
        Me.cidadeTextBox.TabIndex = 6
        '
        'nroImovelLabel
        '
        Me.nroImovelLabel.AutoSize = True
        Me.nroImovelLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nroImovelLabel.Location = New System.Drawing.Point(523, 152)
        Me.nroImovelLabel.Name = "nroImovelLabel"
        Me.nroImovelLabel.Size = New System.Drawing.Size(22, 16)
        Me.nroImovelLabel.TabIndex = 30
        Me.nroImovelLabel.Text = "Nº"
        '
        'nroImovelTextBox
        '
        Me.nroImovelTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.nroImovelTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nroImovelTextBox.Location = New System.Drawing.Point(566, 149)
        Me.nroImovelTextBox.MaxLength = 5
        Me.nroImovelTextBox.Name = "nroImovelTextBox"
        Me.nroImovelTextBox.Size = New System.Drawing.Size(66, 22)
        Me.nroImovelTextBox.TabIndex = 10
        '
        'cepLabel
        '
        Me.cepLabel.AutoSize = True
        Me.cepLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cepLabel.Location = New System.Drawing.Point(11, 209)
        Me.cepLabel.Name = "cepLabel"
        Me.cepLabel.Size = New System.Drawing.Size(33, 16)
        Me.cepLabel.TabIndex = 32
        Me.cepLabel.Text = "Cep"
        '
        'cepTextBox
        '
        Me.cepTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.cepTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cepTextBox.Location = New System.Drawing.Point(77, 205)
        Me.cepTextBox.MaxLength = 8
        Me.cepTextBox.Name = "cepTextBox"
        Me.cepTextBox.Size = New System.Drawing.Size(87, 22)
        Me.cepTextBox.TabIndex = 13
        Me.cepTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'foneLabel
        '
        Me.foneLabel.AutoSize = True
        Me.foneLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.foneLabel.Location = New System.Drawing.Point(167, 208)
        Me.foneLabel.Name = "foneLabel"
        Me.foneLabel.Size = New System.Drawing.Size(63, 16)
        Me.foneLabel.TabIndex = 34
        Me.foneLabel.Text = "Telefone"
        '
        'foneTextBox
        '
        Me.foneTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.foneTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.foneTextBox.Location = New System.Drawing.Point(244, 205)
        Me.foneTextBox.MaxLength = 15
        Me.foneTextBox.Name = "foneTextBox"
        Me.foneTextBox.Size = New System.Drawing.Size(120, 22)
        Me.foneTextBox.TabIndex = 14
        '
        'grupoLabel
        '
        Me.grupoLabel.AutoSize = True
        Me.grupoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grupoLabel.Location = New System.Drawing.Point(12, 239)
        Me.grupoLabel.Name = "grupoLabel"
        Me.grupoLabel.Size = New System.Drawing.Size(47, 16)
        Me.grupoLabel.TabIndex = 36
        Me.grupoLabel.Text = "Grupo"
        '
        'ufLabel
        '
        Me.ufLabel.AutoSize = True
        Me.ufLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ufLabel.Location = New System.Drawing.Point(270, 124)
        Me.ufLabel.Name = "ufLabel"
        Me.ufLabel.Size = New System.Drawing.Size(25, 16)
        Me.ufLabel.TabIndex = 37
        Me.ufLabel.Text = "UF"
        '
        'ufComboBox
        '
        Me.ufComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.ufComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ufComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ufComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ufComboBox.FormattingEnabled = True
        Me.ufComboBox.Location = New System.Drawing.Point(306, 119)
        Me.ufComboBox.Name = "ufComboBox"
        Me.ufComboBox.Size = New System.Drawing.Size(181, 24)
        Me.ufComboBox.TabIndex = 7
        '
        'grupoComboBox
        '
        Me.grupoComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.grupoComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.grupoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.grupoComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grupoComboBox.FormattingEnabled = True
        Me.grupoComboBox.Location = New System.Drawing.Point(77, 234)
        Me.grupoComboBox.Name = "grupoComboBox"
        Me.grupoComboBox.Size = New System.Drawing.Size(168, 24)
        Me.grupoComboBox.TabIndex = 16
        '
        'setorComboBox
        '
        Me.setorComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.setorComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.setorComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.setorComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.setorComboBox.FormattingEnabled = True
        Me.setorComboBox.Location = New System.Drawing.Point(77, 264)
        Me.setorComboBox.Name = "setorComboBox"
        Me.setorComboBox.Size = New System.Drawing.Size(168, 24)
        Me.setorComboBox.TabIndex = 19
        '
        'setorLabel
        '
        Me.setorLabel.AutoSize = True
        Me.setorLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.setorLabel.Location = New System.Drawing.Point(11, 269)
        Me.setorLabel.Name = "setorLabel"
        Me.setorLabel.Size = New System.Drawing.Size(42, 16)
        Me.setorLabel.TabIndex = 40
        Me.setorLabel.Text = "Setor"
        '
        'cpfcnpjLabel
        '
        Me.cpfcnpjLabel.AutoSize = True
        Me.cpfcnpjLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cpfcnpjLabel.Location = New System.Drawing.Point(251, 249)
        Me.cpfcnpjLabel.Name = "cpfcnpjLabel"
        Me.cpfcnpjLabel.Size = New System.Drawing.Size(72, 16)
        Me.cpfcnpjLabel.TabIndex = 42
        Me.cpfcnpjLabel.Text = "CPF/CNPJ"
        '
        'cpfCnpjTextbox
        '
        Me.cpfCnpjTextbox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.cpfCnpjTextbox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cpfCnpjTextbox.Location = New System.Drawing.Point(331, 243)
        Me.cpfCnpjTextbox.MaxLength = 15
        Me.cpfCnpjTextbox.Name = "cpfCnpjTextbox"
        Me.cpfCnpjTextbox.Size = New System.Drawing.Size(173, 22)
        Me.cpfCnpjTextbox.TabIndex = 17
        '
        'f8Button
        '
        Me.f8Button.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.f8Button.Image = CType(resources.GetObject("f8Button.Image"), System.Drawing.Image)
        Me.f8Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.f8Button.Location = New System.Drawing.Point(511, 235)
        Me.f8Button.Name = "f8Button"
        Me.f8Button.Size = New System.Drawing.Size(117, 35)
        Me.f8Button.TabIndex = 18
        Me.f8Button.Text = "F8"
        Me.f8Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f8Button.UseVisualStyleBackColor = True
        '
        'f9Button
        '
        Me.f9Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.f9Button.Image = CType(resources.GetObject("f9Button.Image"), System.Drawing.Image)
        Me.f9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.f9Button.Location = New System.Drawing.Point(565, 302)
        Me.f9Button.Name = "f9Button"
        Me.f9Button.Size = New System.Drawing.Size(60, 32)
        Me.f9Button.TabIndex = 28
        Me.f9Button.Text = "F9"
        Me.f9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f9Button.UseVisualStyleBackColor = True
        '
        'situLabel
        '
        Me.situLabel.AutoSize = True
        Me.situLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.situLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.situLabel.ForeColor = System.Drawing.Color.Red
        Me.situLabel.Location = New System.Drawing.Point(276, 280)
        Me.situLabel.Name = "situLabel"
        Me.situLabel.Size = New System.Drawing.Size(66, 18)
        Me.situLabel.TabIndex = 46
        Me.situLabel.Text = "Situação"
        Me.situLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'f7Button
        '
        Me.f7Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.f7Button.Image = CType(resources.GetObject("f7Button.Image"), System.Drawing.Image)
        Me.f7Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.f7Button.Location = New System.Drawing.Point(497, 302)
        Me.f7Button.Name = "f7Button"
        Me.f7Button.Size = New System.Drawing.Size(60, 32)
        Me.f7Button.TabIndex = 27
        Me.f7Button.Text = "F7"
        Me.f7Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f7Button.UseVisualStyleBackColor = True
        '
        'redoButton
        '
        Me.redoButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.redoButton.Image = CType(resources.GetObject("redoButton.Image"), System.Drawing.Image)
        Me.redoButton.Location = New System.Drawing.Point(429, 302)
        Me.redoButton.Name = "redoButton"
        Me.redoButton.Size = New System.Drawing.Size(60, 32)
        Me.redoButton.TabIndex = 26
        Me.redoButton.UseVisualStyleBackColor = True
        '
        'f12Button
        '
        Me.f12Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.f12Button.Image = CType(resources.GetObject("f12Button.Image"), System.Drawing.Image)
        Me.f12Button.Location = New System.Drawing.Point(361, 302)
        Me.f12Button.Name = "f12Button"
        Me.f12Button.Size = New System.Drawing.Size(60, 32)
        Me.f12Button.TabIndex = 25
        Me.f12Button.Text = "F12"
        Me.f12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f12Button.UseVisualStyleBackColor = True
        '
        'cancButton
        '
        Me.cancButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cancButton.Image = CType(resources.GetObject("cancButton.Image"), System.Drawing.Image)
        Me.cancButton.Location = New System.Drawing.Point(293, 302)
        Me.cancButton.Name = "cancButton"
        Me.cancButton.Size = New System.Drawing.Size(60, 32)
        Me.cancButton.TabIndex = 24
        Me.cancButton.UseVisualStyleBackColor = True
        '
        'delButton
        '
        Me.delButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.delButton.Image = CType(resources.GetObject("delButton.Image"), System.Drawing.Image)
        Me.delButton.Location = New System.Drawing.Point(225, 302)
        Me.delButton.Name = "delButton"
        Me.delButton.Size = New System.Drawing.Size(60, 32)
        Me.delButton.TabIndex = 23
        Me.delButton.UseVisualStyleBackColor = True
        '
        'f4Button
        '
        Me.f4Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.f4Button.Image = CType(resources.GetObject("f4Button.Image"), System.Drawing.Image)
        Me.f4Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.f4Button.Location = New System.Drawing.Point(157, 302)
        Me.f4Button.Name = "f4Button"
        Me.f4Button.Size = New System.Drawing.Size(60, 32)
        Me.f4Button.TabIndex = 22
        Me.f4Button.Text = "F4"
        Me.f4Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f4Button.UseVisualStyleBackColor = True
        '
        'f3Button
        '
        Me.f3Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.f3Button.Image = CType(resources.GetObject("f3Button.Image"), System.Drawing.Image)
        Me.f3Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.f3Button.Location = New System.Drawing.Point(89, 302)
        Me.f3Button.Name = "f3Button"
        Me.f3Button.Size = New System.Drawing.Size(60, 32)
        Me.f3Button.TabIndex = 21
        Me.f3Button.Text = "F3"
        Me.f3Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f3Button.UseVisualStyleBackColor = True
        '
        'Label21
        '
        Me.Label21.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label21.Location = New System.Drawing.Point(7, 292)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(630, 2)
        Me.Label21.TabIndex = 58
        '
        'limiteMaskEdit
        '
        Me.limiteMaskEdit.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.limiteMaskEdit.Location = New System.Drawing.Point(80, 37)
        Me.limiteMaskEdit.Name = "limiteMaskEdit"
        Me.limiteMaskEdit.Size = New System.Drawing.Size(103, 22)
        Me.limiteMaskEdit.TabIndex = 2
        Me.limiteMaskEdit.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.limiteMaskEdit.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        '
        'bairroLabel
        '
        Me.bairroLabel.AutoSize = True
        Me.bairroLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bairroLabel.Location = New System.Drawing.Point(11, 179)
        Me.bairroLabel.Name = "bairroLabel"
        Me.bairroLabel.Size = New System.Drawing.Size(47, 16)
        Me.bairroLabel.TabIndex = 59
        Me.bairroLabel.Text = "Bairro"
        '
        'bairroTextBox
        '
        Me.bairroTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.bairroTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bairroTextBox.Location = New System.Drawing.Point(77, 177)
        Me.bairroTextBox.MaxLength = 25
        Me.bairroTextBox.Name = "bairroTextBox"
        Me.bairroTextBox.Size = New System.Drawing.Size(287, 22)
        Me.bairroTextBox.TabIndex = 11
        '
        'complLabel
        '
        Me.complLabel.AutoSize = True
        Me.complLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.complLabel.Location = New System.Drawing.Point(365, 179)
        Me.complLabel.Name = "complLabel"
        Me.complLabel.Size = New System.Drawing.Size(53, 16)
        Me.complLabel.TabIndex = 61
        Me.complLabel.Text = "Compl."
        '
        'complTextBox
        '
        Me.complTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.complTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.complTextBox.Location = New System.Drawing.Point(428, 176)
        Me.complTextBox.MaxLength = 15
        Me.complTextBox.Name = "complTextBox"
        Me.complTextBox.Size = New System.Drawing.Size(204, 22)
        Me.complTextBox.TabIndex = 12
        '
        'codigoMaskEdit
        '
        Me.codigoMaskEdit.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.codigoMaskEdit.Location = New System.Drawing.Point(80, 11)
        Me.codigoMaskEdit.Name = "codigoMaskEdit"
        Me.codigoMaskEdit.Size = New System.Drawing.Size(123, 22)
        Me.codigoMaskEdit.TabIndex = 0
        Me.codigoMaskEdit.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.codigoMaskEdit.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        '
        'BloqueadoCheckBox
        '
        Me.BloqueadoCheckBox.AutoSize = True
        Me.BloqueadoCheckBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BloqueadoCheckBox.Location = New System.Drawing.Point(80, 88)
        Me.BloqueadoCheckBox.Name = "BloqueadoCheckBox"
        Me.BloqueadoCheckBox.Size = New System.Drawing.Size(96, 20)
        Me.BloqueadoCheckBox.TabIndex = 4
        Me.BloqueadoCheckBox.Text = "Bloqueado"
        Me.BloqueadoCheckBox.UseVisualStyleBackColor = True
        '
        'MilhagenCheckBox
        '
        Me.MilhagenCheckBox.AutoSize = True
        Me.MilhagenCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MilhagenCheckBox.Location = New System.Drawing.Point(370, 205)
        Me.MilhagenCheckBox.Name = "MilhagenCheckBox"
        Me.MilhagenCheckBox.Size = New System.Drawing.Size(94, 20)
        Me.MilhagenCheckBox.TabIndex = 62
        Me.MilhagenCheckBox.Text = "Milhagem"
        Me.MilhagenCheckBox.UseVisualStyleBackColor = True
        '
        'LimpezaButton
        '
        Me.LimpezaButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LimpezaButton.Image = CType(resources.GetObject("LimpezaButton.Image"), System.Drawing.Image)
        Me.LimpezaButton.Location = New System.Drawing.Point(19, 302)
        Me.LimpezaButton.Name = "LimpezaButton"
        Me.LimpezaButton.Size = New System.Drawing.Size(62, 32)
        Me.LimpezaButton.TabIndex = 20
        Me.LimpezaButton.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.LimpezaButton.UseVisualStyleBackColor = True
        '
        'AdmissaoMaskEdit
        '
        Me.AdmissaoMaskEdit.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AdmissaoMaskEdit.Location = New System.Drawing.Point(544, 203)
        Me.AdmissaoMaskEdit.Mask = "00/00/0000"
        Me.AdmissaoMaskEdit.Name = "AdmissaoMaskEdit"
        Me.AdmissaoMaskEdit.Size = New System.Drawing.Size(87, 22)
        Me.AdmissaoMaskEdit.TabIndex = 15
        Me.AdmissaoMaskEdit.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.AdmissaoMaskEdit.ValidatingType = GetType(Date)
        '
        'AdmissaoLabel
        '
        Me.AdmissaoLabel.AutoSize = True
        Me.AdmissaoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AdmissaoLabel.Location = New System.Drawing.Point(469, 206)
        Me.AdmissaoLabel.Name = "AdmissaoLabel"
        Me.AdmissaoLabel.Size = New System.Drawing.Size(69, 16)
        Me.AdmissaoLabel.TabIndex = 65
        Me.AdmissaoLabel.Text = "Admissão"
        '
        'Panel1
        '
        Me.Panel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Panel1.Controls.Add(Me.SexoLabel)
        Me.Panel1.Controls.Add(Me.FemininoRadioButton)
        Me.Panel1.Controls.Add(Me.MasculinoRadioButton)
        Me.Panel1.Location = New System.Drawing.Point(378, 69)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(254, 27)
        Me.Panel1.TabIndex = 5
        '
        'SexoLabel
        '
        Me.SexoLabel.AutoSize = True
        Me.SexoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SexoLabel.Location = New System.Drawing.Point(6, 5)
        Me.SexoLabel.Name = "SexoLabel"
        Me.SexoLabel.Size = New System.Drawing.Size(41, 16)
        Me.SexoLabel.TabIndex = 2
        Me.SexoLabel.Text = "Sexo"
        '
        'FemininoRadioButton
        '
        Me.FemininoRadioButton.AutoSize = True
        Me.FemininoRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FemininoRadioButton.Location = New System.Drawing.Point(161, 3)
        Me.FemininoRadioButton.Name = "FemininoRadioButton"
        Me.FemininoRadioButton.Size = New System.Drawing.Size(86, 20)
        Me.FemininoRadioButton.TabIndex = 1
        Me.FemininoRadioButton.TabStop = True
        Me.FemininoRadioButton.Text = "Feminino"
        Me.FemininoRadioButton.UseVisualStyleBackColor = True
        '
        'MasculinoRadioButton
        '
        Me.MasculinoRadioButton.AutoSize = True
        Me.MasculinoRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MasculinoRadioButton.Location = New System.Drawing.Point(61, 3)
        Me.MasculinoRadioButton.Name = "MasculinoRadioButton"
        Me.MasculinoRadioButton.Size = New System.Drawing.Size(90, 20)
        Me.MasculinoRadioButton.TabIndex = 0
        Me.MasculinoRadioButton.TabStop = True
        Me.MasculinoRadioButton.Text = "Masculino"
        Me.MasculinoRadioButton.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        '
        'FormDep001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(634, 345)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.AdmissaoMaskEdit)
        Me.Controls.Add(Me.AdmissaoLabel)
        Me.Controls.Add(Me.LimpezaButton)
        Me.Controls.Add(Me.MilhagenCheckBox)
        Me.Controls.Add(Me.BloqueadoCheckBox)
        Me.Controls.Add(Me.codigoMaskEdit)
        Me.Controls.Add(Me.complTextBox)
        Me.Controls.Add(Me.complLabel)
        Me.Controls.Add(Me.endTextBox)
        Me.Controls.Add(Me.bairroTextBox)
        Me.Controls.Add(Me.nroImovelTextBox)
        Me.Controls.Add(Me.bairroLabel)
        Me.Controls.Add(Me.limiteMaskEdit)
        Me.Controls.Add(Me.situLabel)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.f3Button)
        Me.Controls.Add(Me.f4Button)
        Me.Controls.Add(Me.delButton)
        Me.Controls.Add(Me.cancButton)
        Me.Controls.Add(Me.f12Button)
        Me.Controls.Add(Me.redoButton)
        Me.Controls.Add(Me.f7Button)
        Me.Controls.Add(Me.f9Button)
        Me.Controls.Add(Me.f8Button)
        Me.Controls.Add(Me.cpfCnpjTextbox)
        Me.Controls.Add(Me.cpfcnpjLabel)
        Me.Controls.Add(Me.setorComboBox)
        Me.Controls.Add(Me.setorLabel)
        Me.Controls.Add(Me.grupoComboBox)
        Me.Controls.Add(Me.ufComboBox)
        Me.Controls.Add(Me.ufLabel)
        Me.Controls.Add(Me.grupoLabel)
        Me.Controls.Add(Me.foneTextBox)
        Me.Controls.Add(Me.foneLabel)
        Me.Controls.Add(Me.cepTextBox)
        Me.Controls.Add(Me.cepLabel)
        Me.Controls.Add(Me.nroImovelLabel)
        Me.Controls.Add(Me.cidadeTextBox)
        Me.Controls.Add(Me.cidadeLabel)
        Me.Controls.Add(Me.endLabel)
        Me.Controls.Add(Me.dataMaskEdit)
        Me.Controls.Add(Me.dataLabel)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.saldoValorLabel)
        Me.Controls.Add(Me.saldoLabel)
        Me.Controls.Add(Me.nomeTextBox)
        Me.Controls.Add(Me.debitoValorLabel)
        Me.Controls.Add(Me.situacaoTextBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.malaDiretaLabel)
        Me.Controls.Add(Me.debitoLabel)
        Me.Controls.Add(Me.situacaoLabel)
        Me.Controls.Add(Me.nomeLabel)
        Me.Controls.Add(Me.limiteLabel)
        Me.Controls.Add(Me.codigoLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(650, 383)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(650, 383)
        Me.Name = "FormDep001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Cadastro de Dependentes"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
