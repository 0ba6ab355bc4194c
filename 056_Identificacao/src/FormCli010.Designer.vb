Partial Class FormCli010
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCli010))
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.CartaoTextBox = New System.Windows.Forms.TextBox()
        Me.LabelCartao = New System.Windows.Forms.Label()
        Me.SexoComboBox = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.MilhagemCheckBox = New System.Windows.Forms.CheckBox()
        Me.nr_DDDTextBox = New System.Windows.Forms.TextBox()
        Me.onlineLabel = New System.Windows.Forms.Label()
        Me.F6Button = New System.Windows.Forms.Button()
        Me.dt_nscMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.tpContComboBox = New System.Windows.Forms.ComboBox()
        Me.LabelTipoContato = New System.Windows.Forms.Label()
        Me.nro_imovelTextBox = New System.Windows.Forms.TextBox()
        Me.LabelNumero = New System.Windows.Forms.Label()
        Me.tpDocComboBox = New System.Windows.Forms.ComboBox()
        Me.VInferiorFimLabel = New System.Windows.Forms.Label()
        Me.VMeio2FimLabel = New System.Windows.Forms.Label()
        Me.HDMeio2Label = New System.Windows.Forms.Label()
        Me.VMeioFimLabel = New System.Windows.Forms.Label()
        Me.VMeioLabel = New System.Windows.Forms.Label()
        Me.VSuperiorLabel = New System.Windows.Forms.Label()
        Me.HEMeio2Label = New System.Windows.Forms.Label()
        Me.dt_incLabel = New System.Windows.Forms.Label()
        Me.tipo_cliLabel = New System.Windows.Forms.Label()
        Me.f12Button = New System.Windows.Forms.Button()
        Me.f9Button = New System.Windows.Forms.Button()
        Me.f8Button = New System.Windows.Forms.Button()
        Me.f7Button = New System.Windows.Forms.Button()
        Me.f5Button = New System.Windows.Forms.Button()
        Me.f3Button = New System.Windows.Forms.Button()
        Me.setorComboBox = New System.Windows.Forms.ComboBox()
        Me.setorLabel = New System.Windows.Forms.Label()
        Me.tipoLabel = New System.Windows.Forms.Label()
        Me.nr_docTextBox = New System.Windows.Forms.TextBox()
        Me.docLabel = New System.Windows.Forms.Label()
        Me.nr_doc2TextBox = New System.Windows.Forms.TextBox()
        Me.inscr_estLabel = New System.Windows.Forms.Label()
        Me.contatoTextBox = New System.Windows.Forms.TextBox()
        Me.contatoLabel = New System.Windows.Forms.Label()
        Me.grupoComboBox = New System.Windows.Forms.ComboBox()
        Me.grupoLabel = New System.Windows.Forms.Label()
        Me.nr_faxTextBox = New System.Windows.Forms.TextBox()
        Me.faxLabel = New System.Windows.Forms.Label()
        Me.nr_celTextBox = New System.Windows.Forms.TextBox()
        Me.celularLabel = New System.Windows.Forms.Label()
        Me.dataLabel = New System.Windows.Forms.Label()
        Me.ufComboBox = New System.Windows.Forms.ComboBox()
        Me.estadoLabel = New System.Windows.Forms.Label()
        Me.ds_municTextBox = New System.Windows.Forms.TextBox()
        Me.cidadeLabel = New System.Windows.Forms.Label()
        Me.ds_bairTextBox = New System.Windows.Forms.TextBox()
        Me.bairroLabel = New System.Windows.Forms.Label()
        Me.ds_complTextBox = New System.Windows.Forms.TextBox()
        Me.complementoLabel = New System.Windows.Forms.Label()
        Me.ds_endTextBox = New System.Windows.Forms.TextBox()
        Me.enderecoLabel = New System.Windows.Forms.Label()
        Me.nr_foneTextBox = New System.Windows.Forms.TextBox()
        Me.telefoneLabel = New System.Windows.Forms.Label()
        Me.nr_cfcpfTextBox = New System.Windows.Forms.TextBox()
        Me.cpfCnpjLabel = New System.Windows.Forms.Label()
        Me.funSldLabel = New System.Windows.Forms.Label()
        Me.dpnSldLabel = New System.Windows.Forms.Label()
        Me.funDebLabel = New System.Windows.Forms.Label()
        Me.dpnDebitoLabel = New System.Windows.Forms.Label()
        Me.dependTextBox = New System.Windows.Forms.TextBox()
        Me.dispDpnLabel = New System.Windows.Forms.Label()
        Me.percent3Label = New System.Windows.Forms.Label()
        Me.pc_acrescLabel = New System.Windows.Forms.Label()
        Me.jurosdiaLabel = New System.Windows.Forms.Label()
        Me.dspDiaLabel = New System.Windows.Forms.Label()
        Me.nr_carencLabel = New System.Windows.Forms.Label()
        Me.dspcarLabel = New System.Windows.Forms.Label()
        Me.dt_vencLabel = New System.Windows.Forms.Label()
        Me.dspFecLabel = New System.Windows.Forms.Label()
        Me.percent2Label = New System.Windows.Forms.Label()
        Me.pc_pgtdpLabel = New System.Windows.Forms.Label()
        Me.faturarLabel = New System.Windows.Forms.Label()
        Me.empLimLabel = New System.Windows.Forms.Label()
        Me.limiteLabel = New System.Windows.Forms.Label()
        Me.id_dscLabel = New System.Windows.Forms.Label()
        Me.percentLabel = New System.Windows.Forms.Label()
        Me.pc_dscLabel = New System.Windows.Forms.Label()
        Me.descontoLabel = New System.Windows.Forms.Label()
        Me.ds_prmLabel = New System.Windows.Forms.Label()
        Me.nr_tabLabel = New System.Windows.Forms.Label()
        Me.promocaoLabel = New System.Windows.Forms.Label()
        Me.empSldLabel = New System.Windows.Forms.Label()
        Me.empDebLabel = New System.Windows.Forms.Label()
        Me.saldoLabel = New System.Windows.Forms.Label()
        Me.debitoLabel = New System.Windows.Forms.Label()
        Me.clienteTextBox = New System.Windows.Forms.TextBox()
        Me.clienteLabel = New System.Windows.Forms.Label()
        Me.nr_cepTextBox = New System.Windows.Forms.TextBox()
        Me.cepLabel = New System.Windows.Forms.Label()
        Me.LabelTracoIE = New System.Windows.Forms.Label()
        Me.ComboBoxFlagindIEDest = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'CartaoTextBox
        '
        Me.CartaoTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CartaoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CartaoTextBox.Enabled = False
        Me.CartaoTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.CartaoTextBox.Location = New System.Drawing.Point(100, 114)
        Me.CartaoTextBox.MaxLength = 20
        Me.CartaoTextBox.Name = "CartaoTextBox"
        Me.CartaoTextBox.Size = New System.Drawing.Size(188, 26)
        Me.CartaoTextBox.TabIndex = 25
        '
        'LabelCartao
        '
        Me.LabelCartao.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LabelCartao.AutoSize = True
        Me.LabelCartao.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LabelCartao.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.LabelCartao.Location = New System.Drawing.Point(8, 117)
        Me.LabelCartao.Name = "LabelCartao"
        Me.LabelCartao.Size = New System.Drawing.Size(60, 19)
        Me.LabelCartao.TabIndex = 24
        Me.LabelCartao.Text = "Cartão"
        '
        'SexoComboBox
        '
        Me.SexoComboBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.SexoComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.SexoComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.SexoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SexoComboBox.Enabled = False
        Me.SexoComboBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.SexoComboBox.FormattingEnabled = True
        Me.SexoComboBox.Items.AddRange(New Object() {"", "FEMININO", "MASCULINO"})
        Me.SexoComboBox.Location = New System.Drawing.Point(449, 436)
        Me.SexoComboBox.Name = "SexoComboBox"
        Me.SexoComboBox.Size = New System.Drawing.Size(126, 27)
        Me.SexoComboBox.TabIndex = 74
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(395, 439)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 19)
        Me.Label3.TabIndex = 73
        Me.Label3.Text = "Sexo"
        '
        'MilhagemCheckBox
        '
        Me.MilhagemCheckBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.MilhagemCheckBox.AutoSize = True
        Me.MilhagemCheckBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.MilhagemCheckBox.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.MilhagemCheckBox.Location = New System.Drawing.Point(681, 400)
        Me.MilhagemCheckBox.Name = "MilhagemCheckBox"
        Me.MilhagemCheckBox.Size = New System.Drawing.Size(101, 23)
        Me.MilhagemCheckBox.TabIndex = 68
        Me.MilhagemCheckBox.Text = "Milhagem"
        Me.MilhagemCheckBox.UseVisualStyleBackColor = True
        '
        'nr_DDDTextBox
        '
        Me.nr_DDDTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.nr_DDDTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.nr_DDDTextBox.Enabled = False
        Me.nr_DDDTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nr_DDDTextBox.Location = New System.Drawing.Point(306, 206)
        Me.nr_DDDTextBox.MaxLength = 3
        Me.nr_DDDTextBox.Name = "nr_DDDTextBox"
        Me.nr_DDDTextBox.Size = New System.Drawing.Size(44, 26)
        Me.nr_DDDTextBox.TabIndex = 36
        Me.nr_DDDTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'onlineLabel
        '
        Me.onlineLabel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.onlineLabel.AutoSize = True
        Me.onlineLabel.BackColor = System.Drawing.Color.Transparent
        Me.onlineLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.onlineLabel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.onlineLabel.ForeColor = System.Drawing.Color.Red
        Me.onlineLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.onlineLabel.Location = New System.Drawing.Point(359, 471)
        Me.onlineLabel.Name = "onlineLabel"
        Me.onlineLabel.Size = New System.Drawing.Size(66, 18)
        Me.onlineLabel.TabIndex = 77
        Me.onlineLabel.Text = "Off-Line"
        Me.onlineLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'F6Button
        '
        Me.F6Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F6Button.Enabled = False
        Me.F6Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F6Button.Image = CType(resources.GetObject("F6Button.Image"), System.Drawing.Image)
        Me.F6Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F6Button.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.F6Button.Location = New System.Drawing.Point(191, 502)
        Me.F6Button.Name = "F6Button"
        Me.F6Button.Size = New System.Drawing.Size(88, 40)
        Me.F6Button.TabIndex = 80
        Me.F6Button.Text = "F6"
        Me.F6Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F6Button.UseVisualStyleBackColor = True
        '
        'dt_nscMaskedTextBox
        '
        Me.dt_nscMaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.dt_nscMaskedTextBox.Enabled = False
        Me.dt_nscMaskedTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.dt_nscMaskedTextBox.Location = New System.Drawing.Point(442, 360)
        Me.dt_nscMaskedTextBox.Mask = "00/00/0000"
        Me.dt_nscMaskedTextBox.Name = "dt_nscMaskedTextBox"
        Me.dt_nscMaskedTextBox.Size = New System.Drawing.Size(85, 26)
        Me.dt_nscMaskedTextBox.TabIndex = 61
        Me.dt_nscMaskedTextBox.ValidatingType = GetType(Date)
        '
        'tpContComboBox
        '
        Me.tpContComboBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.tpContComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.tpContComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.tpContComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tpContComboBox.Enabled = False
        Me.tpContComboBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.tpContComboBox.FormattingEnabled = True
        Me.tpContComboBox.Location = New System.Drawing.Point(100, 398)
        Me.tpContComboBox.Name = "tpContComboBox"
        Me.tpContComboBox.Size = New System.Drawing.Size(126, 27)
        Me.tpContComboBox.TabIndex = 65
        '
        'LabelTipoContato
        '
        Me.LabelTipoContato.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LabelTipoContato.AutoSize = True
        Me.LabelTipoContato.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LabelTipoContato.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.LabelTipoContato.Location = New System.Drawing.Point(8, 401)
        Me.LabelTipoContato.Name = "LabelTipoContato"
        Me.LabelTipoContato.Size = New System.Drawing.Size(43, 19)
        Me.LabelTipoContato.TabIndex = 64
        Me.LabelTipoContato.Text = "Tipo"
        '
        'nro_imovelTextBox
        '
        Me.nro_imovelTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.nro_imovelTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.nro_imovelTextBox.Enabled = False
        Me.nro_imovelTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nro_imovelTextBox.Location = New System.Drawing.Point(720, 244)
        Me.nro_imovelTextBox.MaxLength = 5
        Me.nro_imovelTextBox.Name = "nro_imovelTextBox"
        Me.nro_imovelTextBox.Size = New System.Drawing.Size(55, 26)
        Me.nro_imovelTextBox.TabIndex = 47
        '
        'LabelNumero
        '
        Me.LabelNumero.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LabelNumero.AutoSize = True
        Me.LabelNumero.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LabelNumero.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.LabelNumero.Location = New System.Drawing.Point(688, 247)
        Me.LabelNumero.Name = "LabelNumero"
        Me.LabelNumero.Size = New System.Drawing.Size(27, 19)
        Me.LabelNumero.TabIndex = 46
        Me.LabelNumero.Text = "Nº"
        '
        'tpDocComboBox
        '
        Me.tpDocComboBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.tpDocComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.tpDocComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.tpDocComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tpDocComboBox.Enabled = False
        Me.tpDocComboBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.tpDocComboBox.FormattingEnabled = True
        Me.tpDocComboBox.Location = New System.Drawing.Point(295, 436)
        Me.tpDocComboBox.Name = "tpDocComboBox"
        Me.tpDocComboBox.Size = New System.Drawing.Size(92, 27)
        Me.tpDocComboBox.TabIndex = 72
        '
        'VInferiorFimLabel
        '
        Me.VInferiorFimLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VInferiorFimLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VInferiorFimLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.VInferiorFimLabel.ForeColor = System.Drawing.Color.Red
        Me.VInferiorFimLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.VInferiorFimLabel.Location = New System.Drawing.Point(0, 547)
        Me.VInferiorFimLabel.Name = "VInferiorFimLabel"
        Me.VInferiorFimLabel.Size = New System.Drawing.Size(780, 3)
        Me.VInferiorFimLabel.TabIndex = 94
        Me.VInferiorFimLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VMeio2FimLabel
        '
        Me.VMeio2FimLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VMeio2FimLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VMeio2FimLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.VMeio2FimLabel.ForeColor = System.Drawing.Color.Red
        Me.VMeio2FimLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.VMeio2FimLabel.Location = New System.Drawing.Point(2, 479)
        Me.VMeio2FimLabel.Name = "VMeio2FimLabel"
        Me.VMeio2FimLabel.Size = New System.Drawing.Size(778, 3)
        Me.VMeio2FimLabel.TabIndex = 93
        Me.VMeio2FimLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'HDMeio2Label
        '
        Me.HDMeio2Label.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HDMeio2Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.HDMeio2Label.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.HDMeio2Label.ForeColor = System.Drawing.Color.Red
        Me.HDMeio2Label.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.HDMeio2Label.Location = New System.Drawing.Point(780, 6)
        Me.HDMeio2Label.Name = "HDMeio2Label"
        Me.HDMeio2Label.Size = New System.Drawing.Size(3, 543)
        Me.HDMeio2Label.TabIndex = 89
        Me.HDMeio2Label.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VMeioFimLabel
        '
        Me.VMeioFimLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.VMeioFimLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VMeioFimLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.VMeioFimLabel.ForeColor = System.Drawing.Color.Red
        Me.VMeioFimLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.VMeioFimLabel.Location = New System.Drawing.Point(3, 192)
        Me.VMeioFimLabel.Name = "VMeioFimLabel"
        Me.VMeioFimLabel.Size = New System.Drawing.Size(776, 3)
        Me.VMeioFimLabel.TabIndex = 92
        Me.VMeioFimLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VMeioLabel
        '
        Me.VMeioLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.VMeioLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VMeioLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.VMeioLabel.ForeColor = System.Drawing.Color.Red
        Me.VMeioLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.VMeioLabel.Location = New System.Drawing.Point(3, 146)
        Me.VMeioLabel.Name = "VMeioLabel"
        Me.VMeioLabel.Size = New System.Drawing.Size(777, 3)
        Me.VMeioLabel.TabIndex = 91
        Me.VMeioLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VSuperiorLabel
        '
        Me.VSuperiorLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VSuperiorLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VSuperiorLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.VSuperiorLabel.ForeColor = System.Drawing.Color.Red
        Me.VSuperiorLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.VSuperiorLabel.Location = New System.Drawing.Point(3, 6)
        Me.VSuperiorLabel.Name = "VSuperiorLabel"
        Me.VSuperiorLabel.Size = New System.Drawing.Size(776, 3)
        Me.VSuperiorLabel.TabIndex = 87
        Me.VSuperiorLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'HEMeio2Label
        '
        Me.HEMeio2Label.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.HEMeio2Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.HEMeio2Label.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.HEMeio2Label.ForeColor = System.Drawing.Color.Red
        Me.HEMeio2Label.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.HEMeio2Label.Location = New System.Drawing.Point(2, 6)
        Me.HEMeio2Label.Name = "HEMeio2Label"
        Me.HEMeio2Label.Size = New System.Drawing.Size(3, 544)
        Me.HEMeio2Label.TabIndex = 88
        Me.HEMeio2Label.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dt_incLabel
        '
        Me.dt_incLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dt_incLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dt_incLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me.dt_incLabel.ForeColor = System.Drawing.Color.DarkRed
        Me.dt_incLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.dt_incLabel.Location = New System.Drawing.Point(649, 518)
        Me.dt_incLabel.Name = "dt_incLabel"
        Me.dt_incLabel.Size = New System.Drawing.Size(125, 17)
        Me.dt_incLabel.TabIndex = 86
        Me.dt_incLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tipo_cliLabel
        '
        Me.tipo_cliLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tipo_cliLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tipo_cliLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me.tipo_cliLabel.ForeColor = System.Drawing.Color.DarkRed
        Me.tipo_cliLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.tipo_cliLabel.Location = New System.Drawing.Point(649, 494)
        Me.tipo_cliLabel.Name = "tipo_cliLabel"
        Me.tipo_cliLabel.Size = New System.Drawing.Size(125, 17)
        Me.tipo_cliLabel.TabIndex = 85
        Me.tipo_cliLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'f12Button
        '
        Me.f12Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.f12Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.f12Button.Image = CType(resources.GetObject("f12Button.Image"), System.Drawing.Image)
        Me.f12Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.f12Button.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.f12Button.Location = New System.Drawing.Point(555, 502)
        Me.f12Button.Name = "f12Button"
        Me.f12Button.Size = New System.Drawing.Size(88, 40)
        Me.f12Button.TabIndex = 84
        Me.f12Button.Text = "F12"
        Me.f12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f12Button.UseVisualStyleBackColor = True
        '
        'f9Button
        '
        Me.f9Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.f9Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.f9Button.Image = CType(resources.GetObject("f9Button.Image"), System.Drawing.Image)
        Me.f9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.f9Button.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.f9Button.Location = New System.Drawing.Point(464, 502)
        Me.f9Button.Name = "f9Button"
        Me.f9Button.Size = New System.Drawing.Size(88, 40)
        Me.f9Button.TabIndex = 83
        Me.f9Button.Text = "F9"
        Me.f9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f9Button.UseVisualStyleBackColor = True
        '
        'f8Button
        '
        Me.f8Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.f8Button.Enabled = False
        Me.f8Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.f8Button.Image = CType(resources.GetObject("f8Button.Image"), System.Drawing.Image)
        Me.f8Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.f8Button.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.f8Button.Location = New System.Drawing.Point(373, 502)
        Me.f8Button.Name = "f8Button"
        Me.f8Button.Size = New System.Drawing.Size(88, 40)
        Me.f8Button.TabIndex = 82
        Me.f8Button.Text = "F8"
        Me.f8Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f8Button.UseVisualStyleBackColor = True
        '
        'f7Button
        '
        Me.f7Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.f7Button.Enabled = False
        Me.f7Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.f7Button.Image = CType(resources.GetObject("f7Button.Image"), System.Drawing.Image)
        Me.f7Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.f7Button.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.f7Button.Location = New System.Drawing.Point(282, 502)
        Me.f7Button.Name = "f7Button"
        Me.f7Button.Size = New System.Drawing.Size(88, 40)
        Me.f7Button.TabIndex = 81
        Me.f7Button.Text = "F7"
        Me.f7Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f7Button.UseVisualStyleBackColor = True
        '
        'f5Button
        '
        Me.f5Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.f5Button.Enabled = False
        Me.f5Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.f5Button.Image = CType(resources.GetObject("f5Button.Image"), System.Drawing.Image)
        Me.f5Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.f5Button.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.f5Button.Location = New System.Drawing.Point(100, 502)
        Me.f5Button.Name = "f5Button"
        Me.f5Button.Size = New System.Drawing.Size(88, 40)
        Me.f5Button.TabIndex = 79
        Me.f5Button.Text = "F5"
        Me.f5Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f5Button.UseVisualStyleBackColor = True
        '
        'f3Button
        '
        Me.f3Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.f3Button.Enabled = False
        Me.f3Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.f3Button.Image = CType(resources.GetObject("f3Button.Image"), System.Drawing.Image)
        Me.f3Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.f3Button.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.f3Button.Location = New System.Drawing.Point(8, 502)
        Me.f3Button.Name = "f3Button"
        Me.f3Button.Size = New System.Drawing.Size(88, 40)
        Me.f3Button.TabIndex = 78
        Me.f3Button.Text = "F3"
        Me.f3Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f3Button.UseVisualStyleBackColor = True
        '
        'setorComboBox
        '
        Me.setorComboBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.setorComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.setorComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.setorComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.setorComboBox.Enabled = False
        Me.setorComboBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.setorComboBox.FormattingEnabled = True
        Me.setorComboBox.Location = New System.Drawing.Point(636, 437)
        Me.setorComboBox.Name = "setorComboBox"
        Me.setorComboBox.Size = New System.Drawing.Size(139, 27)
        Me.setorComboBox.TabIndex = 76
        '
        'setorLabel
        '
        Me.setorLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.setorLabel.AutoSize = True
        Me.setorLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.setorLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.setorLabel.Location = New System.Drawing.Point(582, 441)
        Me.setorLabel.Name = "setorLabel"
        Me.setorLabel.Size = New System.Drawing.Size(50, 19)
        Me.setorLabel.TabIndex = 75
        Me.setorLabel.Text = "Setor"
        '
        'tipoLabel
        '
        Me.tipoLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.tipoLabel.AutoSize = True
        Me.tipoLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.tipoLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.tipoLabel.Location = New System.Drawing.Point(250, 440)
        Me.tipoLabel.Name = "tipoLabel"
        Me.tipoLabel.Size = New System.Drawing.Size(43, 19)
        Me.tipoLabel.TabIndex = 71
        Me.tipoLabel.Text = "Tipo"
        '
        'nr_docTextBox
        '
        Me.nr_docTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.nr_docTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.nr_docTextBox.Enabled = False
        Me.nr_docTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nr_docTextBox.Location = New System.Drawing.Point(99, 437)
        Me.nr_docTextBox.MaxLength = 25
        Me.nr_docTextBox.Name = "nr_docTextBox"
        Me.nr_docTextBox.Size = New System.Drawing.Size(151, 26)
        Me.nr_docTextBox.TabIndex = 70
        '
        'docLabel
        '
        Me.docLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.docLabel.AutoSize = True
        Me.docLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.docLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.docLabel.Location = New System.Drawing.Point(8, 440)
        Me.docLabel.Name = "docLabel"
        Me.docLabel.Size = New System.Drawing.Size(44, 19)
        Me.docLabel.TabIndex = 69
        Me.docLabel.Text = "Doc."
        '
        'nr_doc2TextBox
        '
        Me.nr_doc2TextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.nr_doc2TextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.nr_doc2TextBox.Enabled = False
        Me.nr_doc2TextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nr_doc2TextBox.Location = New System.Drawing.Point(100, 360)
        Me.nr_doc2TextBox.MaxLength = 25
        Me.nr_doc2TextBox.Name = "nr_doc2TextBox"
        Me.nr_doc2TextBox.Size = New System.Drawing.Size(151, 26)
        Me.nr_doc2TextBox.TabIndex = 57
        '
        'inscr_estLabel
        '
        Me.inscr_estLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.inscr_estLabel.AutoSize = True
        Me.inscr_estLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.inscr_estLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.inscr_estLabel.Location = New System.Drawing.Point(8, 363)
        Me.inscr_estLabel.Name = "inscr_estLabel"
        Me.inscr_estLabel.Size = New System.Drawing.Size(83, 19)
        Me.inscr_estLabel.TabIndex = 56
        Me.inscr_estLabel.Text = "Inscr. Est."
        '
        'contatoTextBox
        '
        Me.contatoTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.contatoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.contatoTextBox.Enabled = False
        Me.contatoTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.contatoTextBox.Location = New System.Drawing.Point(360, 398)
        Me.contatoTextBox.MaxLength = 40
        Me.contatoTextBox.Name = "contatoTextBox"
        Me.contatoTextBox.Size = New System.Drawing.Size(306, 26)
        Me.contatoTextBox.TabIndex = 67
        '
        'contatoLabel
        '
        Me.contatoLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.contatoLabel.AutoSize = True
        Me.contatoLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.contatoLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.contatoLabel.Location = New System.Drawing.Point(234, 402)
        Me.contatoLabel.Name = "contatoLabel"
        Me.contatoLabel.Size = New System.Drawing.Size(121, 19)
        Me.contatoLabel.TabIndex = 66
        Me.contatoLabel.Text = "Contato/E-mail"
        '
        'grupoComboBox
        '
        Me.grupoComboBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.grupoComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.grupoComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.grupoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.grupoComboBox.Enabled = False
        Me.grupoComboBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.grupoComboBox.FormattingEnabled = True
        Me.grupoComboBox.Location = New System.Drawing.Point(590, 358)
        Me.grupoComboBox.Name = "grupoComboBox"
        Me.grupoComboBox.Size = New System.Drawing.Size(185, 27)
        Me.grupoComboBox.TabIndex = 63
        '
        'grupoLabel
        '
        Me.grupoLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.grupoLabel.AutoSize = True
        Me.grupoLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.grupoLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.grupoLabel.Location = New System.Drawing.Point(530, 363)
        Me.grupoLabel.Name = "grupoLabel"
        Me.grupoLabel.Size = New System.Drawing.Size(57, 19)
        Me.grupoLabel.TabIndex = 62
        Me.grupoLabel.Text = "Grupo"
        '
        'nr_faxTextBox
        '
        Me.nr_faxTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.nr_faxTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.nr_faxTextBox.Enabled = False
        Me.nr_faxTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nr_faxTextBox.Location = New System.Drawing.Point(492, 206)
        Me.nr_faxTextBox.MaxLength = 15
        Me.nr_faxTextBox.Name = "nr_faxTextBox"
        Me.nr_faxTextBox.Size = New System.Drawing.Size(118, 26)
        Me.nr_faxTextBox.TabIndex = 39
        '
        'faxLabel
        '
        Me.faxLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.faxLabel.AutoSize = True
        Me.faxLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.faxLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.faxLabel.Location = New System.Drawing.Point(456, 209)
        Me.faxLabel.Name = "faxLabel"
        Me.faxLabel.Size = New System.Drawing.Size(37, 19)
        Me.faxLabel.TabIndex = 38
        Me.faxLabel.Text = "Fax"
        '
        'nr_celTextBox
        '
        Me.nr_celTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.nr_celTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.nr_celTextBox.Enabled = False
        Me.nr_celTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nr_celTextBox.Location = New System.Drawing.Point(653, 206)
        Me.nr_celTextBox.MaxLength = 15
        Me.nr_celTextBox.Name = "nr_celTextBox"
        Me.nr_celTextBox.Size = New System.Drawing.Size(122, 26)
        Me.nr_celTextBox.TabIndex = 41
        '
        'celularLabel
        '
        Me.celularLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.celularLabel.AutoSize = True
        Me.celularLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.celularLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.celularLabel.Location = New System.Drawing.Point(614, 209)
        Me.celularLabel.Name = "celularLabel"
        Me.celularLabel.Size = New System.Drawing.Size(38, 19)
        Me.celularLabel.TabIndex = 40
        Me.celularLabel.Text = "Cel."
        '
        'dataLabel
        '
        Me.dataLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.dataLabel.AutoSize = True
        Me.dataLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.dataLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.dataLabel.Location = New System.Drawing.Point(392, 363)
        Me.dataLabel.Name = "dataLabel"
        Me.dataLabel.Size = New System.Drawing.Size(44, 19)
        Me.dataLabel.TabIndex = 60
        Me.dataLabel.Text = "Data"
        '
        'ufComboBox
        '
        Me.ufComboBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ufComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.ufComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ufComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ufComboBox.Enabled = False
        Me.ufComboBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.ufComboBox.Location = New System.Drawing.Point(571, 321)
        Me.ufComboBox.Name = "ufComboBox"
        Me.ufComboBox.Size = New System.Drawing.Size(204, 27)
        Me.ufComboBox.TabIndex = 55
        '
        'estadoLabel
        '
        Me.estadoLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.estadoLabel.AutoSize = True
        Me.estadoLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.estadoLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.estadoLabel.Location = New System.Drawing.Point(504, 324)
        Me.estadoLabel.Name = "estadoLabel"
        Me.estadoLabel.Size = New System.Drawing.Size(63, 19)
        Me.estadoLabel.TabIndex = 54
        Me.estadoLabel.Text = "Estado"
        '
        'ds_municTextBox
        '
        Me.ds_municTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ds_municTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.ds_municTextBox.Enabled = False
        Me.ds_municTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.ds_municTextBox.Location = New System.Drawing.Point(100, 321)
        Me.ds_municTextBox.MaxLength = 30
        Me.ds_municTextBox.Name = "ds_municTextBox"
        Me.ds_municTextBox.Size = New System.Drawing.Size(398, 26)
        Me.ds_municTextBox.TabIndex = 53
        '
        'cidadeLabel
        '
        Me.cidadeLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cidadeLabel.AutoSize = True
        Me.cidadeLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.cidadeLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cidadeLabel.Location = New System.Drawing.Point(8, 324)
        Me.cidadeLabel.Name = "cidadeLabel"
        Me.cidadeLabel.Size = New System.Drawing.Size(63, 19)
        Me.cidadeLabel.TabIndex = 52
        Me.cidadeLabel.Text = "Cidade"
        '
        'ds_bairTextBox
        '
        Me.ds_bairTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ds_bairTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.ds_bairTextBox.Enabled = False
        Me.ds_bairTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.ds_bairTextBox.Location = New System.Drawing.Point(531, 284)
        Me.ds_bairTextBox.MaxLength = 25
        Me.ds_bairTextBox.Name = "ds_bairTextBox"
        Me.ds_bairTextBox.Size = New System.Drawing.Size(244, 26)
        Me.ds_bairTextBox.TabIndex = 51
        '
        'bairroLabel
        '
        Me.bairroLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.bairroLabel.AutoSize = True
        Me.bairroLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.bairroLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.bairroLabel.Location = New System.Drawing.Point(464, 287)
        Me.bairroLabel.Name = "bairroLabel"
        Me.bairroLabel.Size = New System.Drawing.Size(56, 19)
        Me.bairroLabel.TabIndex = 50
        Me.bairroLabel.Text = "Bairro"
        '
        'ds_complTextBox
        '
        Me.ds_complTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ds_complTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.ds_complTextBox.Enabled = False
        Me.ds_complTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.ds_complTextBox.Location = New System.Drawing.Point(100, 284)
        Me.ds_complTextBox.MaxLength = 15
        Me.ds_complTextBox.Name = "ds_complTextBox"
        Me.ds_complTextBox.Size = New System.Drawing.Size(185, 26)
        Me.ds_complTextBox.TabIndex = 49
        '
        'complementoLabel
        '
        Me.complementoLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.complementoLabel.AutoSize = True
        Me.complementoLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.complementoLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.complementoLabel.Location = New System.Drawing.Point(8, 287)
        Me.complementoLabel.Name = "complementoLabel"
        Me.complementoLabel.Size = New System.Drawing.Size(72, 19)
        Me.complementoLabel.TabIndex = 48
        Me.complementoLabel.Text = "Comple."
        '
        'ds_endTextBox
        '
        Me.ds_endTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ds_endTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.ds_endTextBox.Enabled = False
        Me.ds_endTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.ds_endTextBox.Location = New System.Drawing.Point(286, 244)
        Me.ds_endTextBox.MaxLength = 50
        Me.ds_endTextBox.Name = "ds_endTextBox"
        Me.ds_endTextBox.Size = New System.Drawing.Size(396, 26)
        Me.ds_endTextBox.TabIndex = 45
        '
        'enderecoLabel
        '
        Me.enderecoLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.enderecoLabel.AutoSize = True
        Me.enderecoLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.enderecoLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.enderecoLabel.Location = New System.Drawing.Point(198, 247)
        Me.enderecoLabel.Name = "enderecoLabel"
        Me.enderecoLabel.Size = New System.Drawing.Size(83, 19)
        Me.enderecoLabel.TabIndex = 44
        Me.enderecoLabel.Text = "Endereço"
        '
        'nr_foneTextBox
        '
        Me.nr_foneTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.nr_foneTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.nr_foneTextBox.Enabled = False
        Me.nr_foneTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nr_foneTextBox.Location = New System.Drawing.Point(356, 206)
        Me.nr_foneTextBox.MaxLength = 9
        Me.nr_foneTextBox.Name = "nr_foneTextBox"
        Me.nr_foneTextBox.Size = New System.Drawing.Size(96, 26)
        Me.nr_foneTextBox.TabIndex = 37
        Me.nr_foneTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'telefoneLabel
        '
        Me.telefoneLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.telefoneLabel.AutoSize = True
        Me.telefoneLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.telefoneLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.telefoneLabel.Location = New System.Drawing.Point(253, 209)
        Me.telefoneLabel.Name = "telefoneLabel"
        Me.telefoneLabel.Size = New System.Drawing.Size(48, 19)
        Me.telefoneLabel.TabIndex = 35
        Me.telefoneLabel.Text = "Fone"
        '
        'nr_cfcpfTextBox
        '
        Me.nr_cfcpfTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.nr_cfcpfTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.nr_cfcpfTextBox.Enabled = False
        Me.nr_cfcpfTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nr_cfcpfTextBox.Location = New System.Drawing.Point(100, 206)
        Me.nr_cfcpfTextBox.MaxLength = 15
        Me.nr_cfcpfTextBox.Name = "nr_cfcpfTextBox"
        Me.nr_cfcpfTextBox.Size = New System.Drawing.Size(150, 26)
        Me.nr_cfcpfTextBox.TabIndex = 34
        '
        'cpfCnpjLabel
        '
        Me.cpfCnpjLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cpfCnpjLabel.AutoSize = True
        Me.cpfCnpjLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.cpfCnpjLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cpfCnpjLabel.Location = New System.Drawing.Point(8, 209)
        Me.cpfCnpjLabel.Name = "cpfCnpjLabel"
        Me.cpfCnpjLabel.Size = New System.Drawing.Size(90, 19)
        Me.cpfCnpjLabel.TabIndex = 33
        Me.cpfCnpjLabel.Text = "CPF/CNPJ"
        '
        'funSldLabel
        '
        Me.funSldLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.funSldLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.funSldLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.funSldLabel.ForeColor = System.Drawing.Color.Red
        Me.funSldLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.funSldLabel.Location = New System.Drawing.Point(665, 160)
        Me.funSldLabel.Name = "funSldLabel"
        Me.funSldLabel.Size = New System.Drawing.Size(110, 21)
        Me.funSldLabel.TabIndex = 32
        Me.funSldLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dpnSldLabel
        '
        Me.dpnSldLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.dpnSldLabel.AutoSize = True
        Me.dpnSldLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.dpnSldLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.dpnSldLabel.Location = New System.Drawing.Point(611, 161)
        Me.dpnSldLabel.Name = "dpnSldLabel"
        Me.dpnSldLabel.Size = New System.Drawing.Size(53, 19)
        Me.dpnSldLabel.TabIndex = 31
        Me.dpnSldLabel.Text = "Saldo"
        '
        'funDebLabel
        '
        Me.funDebLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.funDebLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.funDebLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.funDebLabel.ForeColor = System.Drawing.Color.Red
        Me.funDebLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.funDebLabel.Location = New System.Drawing.Point(492, 161)
        Me.funDebLabel.Name = "funDebLabel"
        Me.funDebLabel.Size = New System.Drawing.Size(110, 21)
        Me.funDebLabel.TabIndex = 30
        Me.funDebLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dpnDebitoLabel
        '
        Me.dpnDebitoLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.dpnDebitoLabel.AutoSize = True
        Me.dpnDebitoLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.dpnDebitoLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.dpnDebitoLabel.Location = New System.Drawing.Point(432, 161)
        Me.dpnDebitoLabel.Name = "dpnDebitoLabel"
        Me.dpnDebitoLabel.Size = New System.Drawing.Size(59, 19)
        Me.dpnDebitoLabel.TabIndex = 29
        Me.dpnDebitoLabel.Text = "Débito"
        '
        'dependTextBox
        '
        Me.dependTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.dependTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.dependTextBox.Enabled = False
        Me.dependTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.dependTextBox.Location = New System.Drawing.Point(126, 158)
        Me.dependTextBox.Name = "dependTextBox"
        Me.dependTextBox.Size = New System.Drawing.Size(300, 26)
        Me.dependTextBox.TabIndex = 28
        '
        'dispDpnLabel
        '
        Me.dispDpnLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.dispDpnLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.dispDpnLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.dispDpnLabel.Location = New System.Drawing.Point(8, 161)
        Me.dispDpnLabel.Name = "dispDpnLabel"
        Me.dispDpnLabel.Size = New System.Drawing.Size(108, 21)
        Me.dispDpnLabel.TabIndex = 27
        Me.dispDpnLabel.Text = "Dependente"
        '
        'percent3Label
        '
        Me.percent3Label.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.percent3Label.AutoSize = True
        Me.percent3Label.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.percent3Label.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.percent3Label.Location = New System.Drawing.Point(752, 84)
        Me.percent3Label.Name = "percent3Label"
        Me.percent3Label.Size = New System.Drawing.Size(25, 19)
        Me.percent3Label.TabIndex = 90
        Me.percent3Label.Text = "%"
        '
        'pc_acrescLabel
        '
        Me.pc_acrescLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.pc_acrescLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pc_acrescLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.pc_acrescLabel.ForeColor = System.Drawing.Color.Black
        Me.pc_acrescLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.pc_acrescLabel.Location = New System.Drawing.Point(678, 84)
        Me.pc_acrescLabel.Name = "pc_acrescLabel"
        Me.pc_acrescLabel.Size = New System.Drawing.Size(70, 21)
        Me.pc_acrescLabel.TabIndex = 23
        Me.pc_acrescLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'jurosdiaLabel
        '
        Me.jurosdiaLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.jurosdiaLabel.AutoSize = True
        Me.jurosdiaLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.jurosdiaLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.jurosdiaLabel.Location = New System.Drawing.Point(591, 84)
        Me.jurosdiaLabel.Name = "jurosdiaLabel"
        Me.jurosdiaLabel.Size = New System.Drawing.Size(82, 19)
        Me.jurosdiaLabel.TabIndex = 22
        Me.jurosdiaLabel.Text = "Juros/Dia"
        '
        'dspDiaLabel
        '
        Me.dspDiaLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.dspDiaLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.dspDiaLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.dspDiaLabel.Location = New System.Drawing.Point(733, 116)
        Me.dspDiaLabel.Name = "dspDiaLabel"
        Me.dspDiaLabel.Size = New System.Drawing.Size(42, 21)
        Me.dspDiaLabel.TabIndex = 26
        '
        'nr_carencLabel
        '
        Me.nr_carencLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.nr_carencLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.nr_carencLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nr_carencLabel.ForeColor = System.Drawing.Color.Black
        Me.nr_carencLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.nr_carencLabel.Location = New System.Drawing.Point(536, 84)
        Me.nr_carencLabel.Name = "nr_carencLabel"
        Me.nr_carencLabel.Size = New System.Drawing.Size(38, 21)
        Me.nr_carencLabel.TabIndex = 21
        Me.nr_carencLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dspcarLabel
        '
        Me.dspcarLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.dspcarLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.dspcarLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.dspcarLabel.Location = New System.Drawing.Point(437, 84)
        Me.dspcarLabel.Name = "dspcarLabel"
        Me.dspcarLabel.Size = New System.Drawing.Size(94, 21)
        Me.dspcarLabel.TabIndex = 20
        Me.dspcarLabel.Text = "Carência"
        '
        'dt_vencLabel
        '
        Me.dt_vencLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.dt_vencLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dt_vencLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.dt_vencLabel.ForeColor = System.Drawing.Color.Red
        Me.dt_vencLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.dt_vencLabel.Location = New System.Drawing.Point(313, 84)
        Me.dt_vencLabel.Name = "dt_vencLabel"
        Me.dt_vencLabel.Size = New System.Drawing.Size(91, 21)
        Me.dt_vencLabel.TabIndex = 19
        Me.dt_vencLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dspFecLabel
        '
        Me.dspFecLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.dspFecLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.dspFecLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.dspFecLabel.Location = New System.Drawing.Point(192, 84)
        Me.dspFecLabel.Name = "dspFecLabel"
        Me.dspFecLabel.Size = New System.Drawing.Size(122, 21)
        Me.dspFecLabel.TabIndex = 18
        Me.dspFecLabel.Text = "Fechamento"
        '
        'percent2Label
        '
        Me.percent2Label.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.percent2Label.AutoSize = True
        Me.percent2Label.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.percent2Label.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.percent2Label.Location = New System.Drawing.Point(165, 86)
        Me.percent2Label.Name = "percent2Label"
        Me.percent2Label.Size = New System.Drawing.Size(25, 19)
        Me.percent2Label.TabIndex = 17
        Me.percent2Label.Text = "%"
        '
        'pc_pgtdpLabel
        '
        Me.pc_pgtdpLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.pc_pgtdpLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pc_pgtdpLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.pc_pgtdpLabel.ForeColor = System.Drawing.Color.Black
        Me.pc_pgtdpLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.pc_pgtdpLabel.Location = New System.Drawing.Point(100, 84)
        Me.pc_pgtdpLabel.Name = "pc_pgtdpLabel"
        Me.pc_pgtdpLabel.Size = New System.Drawing.Size(60, 21)
        Me.pc_pgtdpLabel.TabIndex = 16
        Me.pc_pgtdpLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'faturarLabel
        '
        Me.faturarLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.faturarLabel.AutoSize = True
        Me.faturarLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.faturarLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.faturarLabel.Location = New System.Drawing.Point(8, 84)
        Me.faturarLabel.Name = "faturarLabel"
        Me.faturarLabel.Size = New System.Drawing.Size(64, 19)
        Me.faturarLabel.TabIndex = 15
        Me.faturarLabel.Text = "Faturar"
        '
        'empLimLabel
        '
        Me.empLimLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.empLimLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.empLimLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.empLimLabel.ForeColor = System.Drawing.Color.DarkBlue
        Me.empLimLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.empLimLabel.Location = New System.Drawing.Point(665, 56)
        Me.empLimLabel.Name = "empLimLabel"
        Me.empLimLabel.Size = New System.Drawing.Size(110, 21)
        Me.empLimLabel.TabIndex = 14
        Me.empLimLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'limiteLabel
        '
        Me.limiteLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.limiteLabel.AutoSize = True
        Me.limiteLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.limiteLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.limiteLabel.Location = New System.Drawing.Point(611, 57)
        Me.limiteLabel.Name = "limiteLabel"
        Me.limiteLabel.Size = New System.Drawing.Size(55, 19)
        Me.limiteLabel.TabIndex = 13
        Me.limiteLabel.Text = "Limite"
        '
        'id_dscLabel
        '
        Me.id_dscLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.id_dscLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.id_dscLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.id_dscLabel.ForeColor = System.Drawing.Color.Black
        Me.id_dscLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.id_dscLabel.Location = New System.Drawing.Point(575, 56)
        Me.id_dscLabel.Name = "id_dscLabel"
        Me.id_dscLabel.Size = New System.Drawing.Size(19, 21)
        Me.id_dscLabel.TabIndex = 12
        Me.id_dscLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'percentLabel
        '
        Me.percentLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.percentLabel.AutoSize = True
        Me.percentLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.percentLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.percentLabel.Location = New System.Drawing.Point(545, 57)
        Me.percentLabel.Name = "percentLabel"
        Me.percentLabel.Size = New System.Drawing.Size(25, 19)
        Me.percentLabel.TabIndex = 11
        Me.percentLabel.Text = "%"
        '
        'pc_dscLabel
        '
        Me.pc_dscLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.pc_dscLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pc_dscLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.pc_dscLabel.ForeColor = System.Drawing.Color.Black
        Me.pc_dscLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.pc_dscLabel.Location = New System.Drawing.Point(468, 56)
        Me.pc_dscLabel.Name = "pc_dscLabel"
        Me.pc_dscLabel.Size = New System.Drawing.Size(71, 21)
        Me.pc_dscLabel.TabIndex = 10
        Me.pc_dscLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'descontoLabel
        '
        Me.descontoLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.descontoLabel.AutoSize = True
        Me.descontoLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.descontoLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.descontoLabel.Location = New System.Drawing.Point(383, 57)
        Me.descontoLabel.Name = "descontoLabel"
        Me.descontoLabel.Size = New System.Drawing.Size(83, 19)
        Me.descontoLabel.TabIndex = 9
        Me.descontoLabel.Text = "Desconto"
        '
        'ds_prmLabel
        '
        Me.ds_prmLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ds_prmLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ds_prmLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.ds_prmLabel.ForeColor = System.Drawing.Color.DarkRed
        Me.ds_prmLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ds_prmLabel.Location = New System.Drawing.Point(180, 56)
        Me.ds_prmLabel.Name = "ds_prmLabel"
        Me.ds_prmLabel.Size = New System.Drawing.Size(198, 21)
        Me.ds_prmLabel.TabIndex = 8
        Me.ds_prmLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'nr_tabLabel
        '
        Me.nr_tabLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.nr_tabLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.nr_tabLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nr_tabLabel.ForeColor = System.Drawing.Color.Black
        Me.nr_tabLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.nr_tabLabel.Location = New System.Drawing.Point(100, 56)
        Me.nr_tabLabel.Name = "nr_tabLabel"
        Me.nr_tabLabel.Size = New System.Drawing.Size(71, 21)
        Me.nr_tabLabel.TabIndex = 7
        Me.nr_tabLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'promocaoLabel
        '
        Me.promocaoLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.promocaoLabel.AutoSize = True
        Me.promocaoLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.promocaoLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.promocaoLabel.Location = New System.Drawing.Point(8, 57)
        Me.promocaoLabel.Name = "promocaoLabel"
        Me.promocaoLabel.Size = New System.Drawing.Size(88, 19)
        Me.promocaoLabel.TabIndex = 6
        Me.promocaoLabel.Text = "Promoção"
        '
        'empSldLabel
        '
        Me.empSldLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.empSldLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.empSldLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.empSldLabel.ForeColor = System.Drawing.Color.Red
        Me.empSldLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.empSldLabel.Location = New System.Drawing.Point(665, 24)
        Me.empSldLabel.Name = "empSldLabel"
        Me.empSldLabel.Size = New System.Drawing.Size(110, 26)
        Me.empSldLabel.TabIndex = 5
        Me.empSldLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'empDebLabel
        '
        Me.empDebLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.empDebLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.empDebLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.empDebLabel.ForeColor = System.Drawing.Color.Red
        Me.empDebLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.empDebLabel.Location = New System.Drawing.Point(506, 24)
        Me.empDebLabel.Name = "empDebLabel"
        Me.empDebLabel.Size = New System.Drawing.Size(107, 26)
        Me.empDebLabel.TabIndex = 3
        Me.empDebLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'saldoLabel
        '
        Me.saldoLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.saldoLabel.AutoSize = True
        Me.saldoLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.saldoLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.saldoLabel.Location = New System.Drawing.Point(614, 26)
        Me.saldoLabel.Name = "saldoLabel"
        Me.saldoLabel.Size = New System.Drawing.Size(53, 19)
        Me.saldoLabel.TabIndex = 4
        Me.saldoLabel.Text = "Saldo"
        '
        'debitoLabel
        '
        Me.debitoLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.debitoLabel.AutoSize = True
        Me.debitoLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.debitoLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.debitoLabel.Location = New System.Drawing.Point(445, 26)
        Me.debitoLabel.Name = "debitoLabel"
        Me.debitoLabel.Size = New System.Drawing.Size(59, 19)
        Me.debitoLabel.TabIndex = 2
        Me.debitoLabel.Text = "Débito"
        '
        'clienteTextBox
        '
        Me.clienteTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.clienteTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.clienteTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.clienteTextBox.Location = New System.Drawing.Point(100, 23)
        Me.clienteTextBox.MaxLength = 40
        Me.clienteTextBox.Name = "clienteTextBox"
        Me.clienteTextBox.Size = New System.Drawing.Size(342, 26)
        Me.clienteTextBox.TabIndex = 1
        '
        'clienteLabel
        '
        Me.clienteLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.clienteLabel.AutoSize = True
        Me.clienteLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.clienteLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.clienteLabel.Location = New System.Drawing.Point(8, 26)
        Me.clienteLabel.Name = "clienteLabel"
        Me.clienteLabel.Size = New System.Drawing.Size(62, 19)
        Me.clienteLabel.TabIndex = 0
        Me.clienteLabel.Text = "Cliente"
        '
        'nr_cepTextBox
        '
        Me.nr_cepTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.nr_cepTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.nr_cepTextBox.Enabled = False
        Me.nr_cepTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nr_cepTextBox.Location = New System.Drawing.Point(100, 244)
        Me.nr_cepTextBox.MaxLength = 8
        Me.nr_cepTextBox.Name = "nr_cepTextBox"
        Me.nr_cepTextBox.Size = New System.Drawing.Size(90, 26)
        Me.nr_cepTextBox.TabIndex = 43
        '
        'cepLabel
        '
        Me.cepLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cepLabel.AutoSize = True
        Me.cepLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.cepLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cepLabel.Location = New System.Drawing.Point(8, 247)
        Me.cepLabel.Name = "cepLabel"
        Me.cepLabel.Size = New System.Drawing.Size(40, 19)
        Me.cepLabel.TabIndex = 42
        Me.cepLabel.Text = "Cep"
        '
        'LabelTracoIE
        '
        Me.LabelTracoIE.AutoSize = True
        Me.LabelTracoIE.Location = New System.Drawing.Point(255, 367)
        Me.LabelTracoIE.Name = "LabelTracoIE"
        Me.LabelTracoIE.Size = New System.Drawing.Size(10, 13)
        Me.LabelTracoIE.TabIndex = 58
        Me.LabelTracoIE.Text = "-"
        '
        'ComboBoxFlagindIEDest
        '
        Me.ComboBoxFlagindIEDest.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ComboBoxFlagindIEDest.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.ComboBoxFlagindIEDest.Enabled = False
        Me.ComboBoxFlagindIEDest.Font = New System.Drawing.Font("Courier New", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ComboBoxFlagindIEDest.FormattingEnabled = True
        Me.ComboBoxFlagindIEDest.Location = New System.Drawing.Point(269, 361)
        Me.ComboBoxFlagindIEDest.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.ComboBoxFlagindIEDest.Name = "ComboBoxFlagindIEDest"
        Me.ComboBoxFlagindIEDest.Size = New System.Drawing.Size(119, 24)
        Me.ComboBoxFlagindIEDest.TabIndex = 59
        '
        'FormCli010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 556)
        Me.Controls.Add(Me.LabelTracoIE)
        Me.Controls.Add(Me.ComboBoxFlagindIEDest)
        Me.Controls.Add(Me.nr_cepTextBox)
        Me.Controls.Add(Me.cepLabel)
        Me.Controls.Add(Me.VSuperiorLabel)
        Me.Controls.Add(Me.CartaoTextBox)
        Me.Controls.Add(Me.LabelCartao)
        Me.Controls.Add(Me.SexoComboBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.nr_DDDTextBox)
        Me.Controls.Add(Me.onlineLabel)
        Me.Controls.Add(Me.F6Button)
        Me.Controls.Add(Me.dt_nscMaskedTextBox)
        Me.Controls.Add(Me.tpContComboBox)
        Me.Controls.Add(Me.LabelTipoContato)
        Me.Controls.Add(Me.nro_imovelTextBox)
        Me.Controls.Add(Me.LabelNumero)
        Me.Controls.Add(Me.tpDocComboBox)
        Me.Controls.Add(Me.VInferiorFimLabel)
        Me.Controls.Add(Me.VMeio2FimLabel)
        Me.Controls.Add(Me.VMeioFimLabel)
        Me.Controls.Add(Me.VMeioLabel)
        Me.Controls.Add(Me.HEMeio2Label)
        Me.Controls.Add(Me.dt_incLabel)
        Me.Controls.Add(Me.tipo_cliLabel)
        Me.Controls.Add(Me.f12Button)
        Me.Controls.Add(Me.f9Button)
        Me.Controls.Add(Me.f8Button)
        Me.Controls.Add(Me.f7Button)
        Me.Controls.Add(Me.f5Button)
        Me.Controls.Add(Me.f3Button)
        Me.Controls.Add(Me.setorComboBox)
        Me.Controls.Add(Me.setorLabel)
        Me.Controls.Add(Me.tipoLabel)
        Me.Controls.Add(Me.nr_docTextBox)
        Me.Controls.Add(Me.docLabel)
        Me.Controls.Add(Me.nr_doc2TextBox)
        Me.Controls.Add(Me.inscr_estLabel)
        Me.Controls.Add(Me.contatoTextBox)
        Me.Controls.Add(Me.contatoLabel)
        Me.Controls.Add(Me.grupoComboBox)
        Me.Controls.Add(Me.grupoLabel)
        Me.Controls.Add(Me.nr_faxTextBox)
        Me.Controls.Add(Me.faxLabel)
        Me.Controls.Add(Me.nr_celTextBox)
        Me.Controls.Add(Me.celularLabel)
        Me.Controls.Add(Me.dataLabel)
        Me.Controls.Add(Me.ufComboBox)
        Me.Controls.Add(Me.estadoLabel)
        Me.Controls.Add(Me.ds_municTextBox)
        Me.Controls.Add(Me.cidadeLabel)
        Me.Controls.Add(Me.ds_bairTextBox)
        Me.Controls.Add(Me.bairroLabel)
        Me.Controls.Add(Me.ds_complTextBox)
        Me.Controls.Add(Me.complementoLabel)
        Me.Controls.Add(Me.ds_endTextBox)
        Me.Controls.Add(Me.enderecoLabel)
        Me.Controls.Add(Me.nr_foneTextBox)
        Me.Controls.Add(Me.telefoneLabel)
        Me.Controls.Add(Me.nr_cfcpfTextBox)
        Me.Controls.Add(Me.cpfCnpjLabel)
        Me.Controls.Add(Me.funSldLabel)
        Me.Controls.Add(Me.dpnSldLabel)
        Me.Controls.Add(Me.funDebLabel)
        Me.Controls.Add(Me.dpnDebitoLabel)
        Me.Controls.Add(Me.dependTextBox)
        Me.Controls.Add(Me.dispDpnLabel)
        Me.Controls.Add(Me.pc_acrescLabel)
        Me.Controls.Add(Me.jurosdiaLabel)
        Me.Controls.Add(Me.dspDiaLabel)
        Me.Controls.Add(Me.nr_carencLabel)
        Me.Controls.Add(Me.dspcarLabel)
        Me.Controls.Add(Me.dt_vencLabel)
        Me.Controls.Add(Me.dspFecLabel)
        Me.Controls.Add(Me.percent2Label)
        Me.Controls.Add(Me.pc_pgtdpLabel)
        Me.Controls.Add(Me.faturarLabel)
        Me.Controls.Add(Me.empLimLabel)
        Me.Controls.Add(Me.limiteLabel)
        Me.Controls.Add(Me.id_dscLabel)
        Me.Controls.Add(Me.percentLabel)
        Me.Controls.Add(Me.pc_dscLabel)
        Me.Controls.Add(Me.descontoLabel)
        Me.Controls.Add(Me.ds_prmLabel)
        Me.Controls.Add(Me.nr_tabLabel)
        Me.Controls.Add(Me.promocaoLabel)
        Me.Controls.Add(Me.empSldLabel)
        Me.Controls.Add(Me.empDebLabel)
        Me.Controls.Add(Me.saldoLabel)
        Me.Controls.Add(Me.debitoLabel)
        Me.Controls.Add(Me.clienteTextBox)
        Me.Controls.Add(Me.clienteLabel)
        Me.Controls.Add(Me.HDMeio2Label)
        Me.Controls.Add(Me.percent3Label)
        Me.Controls.Add(Me.MilhagemCheckBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Name = "FormCli010"
        Me.Text = "FormCli010"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
