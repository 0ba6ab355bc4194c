Partial Class FormCli006
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCli006))
        Me.SexoComboBox = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.MilhagemCheckBox = New System.Windows.Forms.CheckBox()
        Me.nr_DDDTextBox = New System.Windows.Forms.TextBox()
        Me.onlineLabel = New System.Windows.Forms.Label()
        Me.F6Button = New System.Windows.Forms.Button()
        Me.dt_nscMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.tpContComboBox = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.nro_imovelTextBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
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
        Me.grupoComboBox = New System.Windows.Forms.ComboBox()
        Me.grupoLabel = New System.Windows.Forms.Label()
        Me.nr_faxTextBox = New System.Windows.Forms.TextBox()
        Me.faxLabel = New System.Windows.Forms.Label()
        Me.nr_celTextBox = New System.Windows.Forms.TextBox()
        Me.celularLabel = New System.Windows.Forms.Label()
        Me.dataLabel = New System.Windows.Forms.Label()
        Me.nr_docTextBox = New System.Windows.Forms.TextBox()
        Me.docLabel = New System.Windows.Forms.Label()
        Me.nr_doc2TextBox = New System.Windows.Forms.TextBox()
        Me.inscr_estLabel = New System.Windows.Forms.Label()
        Me.contatoTextBox = New System.Windows.Forms.TextBox()
        Me.contatoLabel = New System.Windows.Forms.Label()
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
        Me.nr_cepTextBox = New System.Windows.Forms.TextBox()
        Me.cepLabel = New System.Windows.Forms.Label()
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
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.SuspendLayout()
        '
        'SexoComboBox
        '
        Me.SexoComboBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.SexoComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.SexoComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.SexoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SexoComboBox.Enabled = False
        Me.SexoComboBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.SexoComboBox.FormattingEnabled = True
        Me.SexoComboBox.Items.AddRange(New Object() {"", "FEMININO", "MASCULINO"})
        Me.SexoComboBox.Location = New System.Drawing.Point(185, 503)
        Me.SexoComboBox.Name = "SexoComboBox"
        Me.SexoComboBox.Size = New System.Drawing.Size(126, 27)
        Me.SexoComboBox.TabIndex = 192
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(131, 506)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 19)
        Me.Label3.TabIndex = 193
        Me.Label3.Text = "Sexo"
        '
        'MilhagemCheckBox
        '
        Me.MilhagemCheckBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.MilhagemCheckBox.AutoSize = True
        Me.MilhagemCheckBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.MilhagemCheckBox.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.MilhagemCheckBox.Location = New System.Drawing.Point(20, 505)
        Me.MilhagemCheckBox.Name = "MilhagemCheckBox"
        Me.MilhagemCheckBox.Size = New System.Drawing.Size(101, 23)
        Me.MilhagemCheckBox.TabIndex = 191
        Me.MilhagemCheckBox.Text = "Milhagem"
        Me.MilhagemCheckBox.UseVisualStyleBackColor = True
        '
        'nr_DDDTextBox
        '
        Me.nr_DDDTextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.nr_DDDTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.nr_DDDTextBox.Enabled = False
        Me.nr_DDDTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nr_DDDTextBox.Location = New System.Drawing.Point(805, 271)
        Me.nr_DDDTextBox.MaxLength = 3
        Me.nr_DDDTextBox.Name = "nr_DDDTextBox"
        Me.nr_DDDTextBox.Size = New System.Drawing.Size(44, 26)
        Me.nr_DDDTextBox.TabIndex = 109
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
        Me.onlineLabel.Location = New System.Drawing.Point(577, 670)
        Me.onlineLabel.Name = "onlineLabel"
        Me.onlineLabel.Size = New System.Drawing.Size(66, 18)
        Me.onlineLabel.TabIndex = 190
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
        Me.F6Button.Location = New System.Drawing.Point(427, 704)
        Me.F6Button.Name = "F6Button"
        Me.F6Button.Size = New System.Drawing.Size(88, 40)
        Me.F6Button.TabIndex = 150
        Me.F6Button.Text = "F6"
        Me.F6Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F6Button.UseVisualStyleBackColor = True
        '
        'dt_nscMaskedTextBox
        '
        Me.dt_nscMaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.dt_nscMaskedTextBox.Enabled = False
        Me.dt_nscMaskedTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.dt_nscMaskedTextBox.Location = New System.Drawing.Point(619, 465)
        Me.dt_nscMaskedTextBox.Mask = "00/00/0000"
        Me.dt_nscMaskedTextBox.Name = "dt_nscMaskedTextBox"
        Me.dt_nscMaskedTextBox.Size = New System.Drawing.Size(85, 26)
        Me.dt_nscMaskedTextBox.TabIndex = 126
        Me.dt_nscMaskedTextBox.ValidatingType = GetType(Date)
        '
        'tpContComboBox
        '
        Me.tpContComboBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.tpContComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.tpContComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.tpContComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tpContComboBox.Enabled = False
        Me.tpContComboBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.tpContComboBox.FormattingEnabled = True
        Me.tpContComboBox.Location = New System.Drawing.Point(1115, 566)
        Me.tpContComboBox.Name = "tpContComboBox"
        Me.tpContComboBox.Size = New System.Drawing.Size(126, 27)
        Me.tpContComboBox.TabIndex = 136
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(1069, 570)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(43, 19)
        Me.Label2.TabIndex = 182
        Me.Label2.Text = "Tipo"
        '
        'nro_imovelTextBox
        '
        Me.nro_imovelTextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.nro_imovelTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.nro_imovelTextBox.Enabled = False
        Me.nro_imovelTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nro_imovelTextBox.Location = New System.Drawing.Point(837, 323)
        Me.nro_imovelTextBox.MaxLength = 5
        Me.nro_imovelTextBox.Name = "nro_imovelTextBox"
        Me.nro_imovelTextBox.Size = New System.Drawing.Size(55, 26)
        Me.nro_imovelTextBox.TabIndex = 116
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(808, 326)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(27, 19)
        Me.Label1.TabIndex = 172
        Me.Label1.Text = "Nº"
        '
        'tpDocComboBox
        '
        Me.tpDocComboBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.tpDocComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.tpDocComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.tpDocComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tpDocComboBox.Enabled = False
        Me.tpDocComboBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.tpDocComboBox.FormattingEnabled = True
        Me.tpDocComboBox.Location = New System.Drawing.Point(894, 622)
        Me.tpDocComboBox.Name = "tpDocComboBox"
        Me.tpDocComboBox.Size = New System.Drawing.Size(92, 27)
        Me.tpDocComboBox.TabIndex = 141
        '
        'VInferiorFimLabel
        '
        Me.VInferiorFimLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VInferiorFimLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VInferiorFimLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.VInferiorFimLabel.ForeColor = System.Drawing.Color.Red
        Me.VInferiorFimLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.VInferiorFimLabel.Location = New System.Drawing.Point(5, 755)
        Me.VInferiorFimLabel.Name = "VInferiorFimLabel"
        Me.VInferiorFimLabel.Size = New System.Drawing.Size(1253, 3)
        Me.VInferiorFimLabel.TabIndex = 103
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
        Me.VMeio2FimLabel.Location = New System.Drawing.Point(5, 681)
        Me.VMeio2FimLabel.Name = "VMeio2FimLabel"
        Me.VMeio2FimLabel.Size = New System.Drawing.Size(1252, 3)
        Me.VMeio2FimLabel.TabIndex = 187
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
        Me.HDMeio2Label.Location = New System.Drawing.Point(1256, 5)
        Me.HDMeio2Label.Name = "HDMeio2Label"
        Me.HDMeio2Label.Size = New System.Drawing.Size(3, 752)
        Me.HDMeio2Label.TabIndex = 170
        Me.HDMeio2Label.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VMeioFimLabel
        '
        Me.VMeioFimLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VMeioFimLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VMeioFimLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.VMeioFimLabel.ForeColor = System.Drawing.Color.Red
        Me.VMeioFimLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.VMeioFimLabel.Location = New System.Drawing.Point(4, 242)
        Me.VMeioFimLabel.Name = "VMeioFimLabel"
        Me.VMeioFimLabel.Size = New System.Drawing.Size(1254, 3)
        Me.VMeioFimLabel.TabIndex = 165
        Me.VMeioFimLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VMeioLabel
        '
        Me.VMeioLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VMeioLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VMeioLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.VMeioLabel.ForeColor = System.Drawing.Color.Red
        Me.VMeioLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.VMeioLabel.Location = New System.Drawing.Point(4, 185)
        Me.VMeioLabel.Name = "VMeioLabel"
        Me.VMeioLabel.Size = New System.Drawing.Size(1253, 3)
        Me.VMeioLabel.TabIndex = 159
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
        Me.VSuperiorLabel.Location = New System.Drawing.Point(7, 5)
        Me.VSuperiorLabel.Name = "VSuperiorLabel"
        Me.VSuperiorLabel.Size = New System.Drawing.Size(1251, 3)
        Me.VSuperiorLabel.TabIndex = 104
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
        Me.HEMeio2Label.Location = New System.Drawing.Point(5, 4)
        Me.HEMeio2Label.Name = "HEMeio2Label"
        Me.HEMeio2Label.Size = New System.Drawing.Size(3, 750)
        Me.HEMeio2Label.TabIndex = 166
        Me.HEMeio2Label.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dt_incLabel
        '
        Me.dt_incLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dt_incLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dt_incLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me.dt_incLabel.ForeColor = System.Drawing.Color.DarkRed
        Me.dt_incLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.dt_incLabel.Location = New System.Drawing.Point(1127, 724)
        Me.dt_incLabel.Name = "dt_incLabel"
        Me.dt_incLabel.Size = New System.Drawing.Size(125, 17)
        Me.dt_incLabel.TabIndex = 189
        Me.dt_incLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tipo_cliLabel
        '
        Me.tipo_cliLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tipo_cliLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tipo_cliLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me.tipo_cliLabel.ForeColor = System.Drawing.Color.DarkRed
        Me.tipo_cliLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.tipo_cliLabel.Location = New System.Drawing.Point(1127, 700)
        Me.tipo_cliLabel.Name = "tipo_cliLabel"
        Me.tipo_cliLabel.Size = New System.Drawing.Size(125, 17)
        Me.tipo_cliLabel.TabIndex = 188
        Me.tipo_cliLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'f12Button
        '
        Me.f12Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.f12Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.f12Button.Image = CType(resources.GetObject("f12Button.Image"), System.Drawing.Image)
        Me.f12Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.f12Button.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.f12Button.Location = New System.Drawing.Point(791, 704)
        Me.f12Button.Name = "f12Button"
        Me.f12Button.Size = New System.Drawing.Size(88, 40)
        Me.f12Button.TabIndex = 158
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
        Me.f9Button.Location = New System.Drawing.Point(700, 704)
        Me.f9Button.Name = "f9Button"
        Me.f9Button.Size = New System.Drawing.Size(88, 40)
        Me.f9Button.TabIndex = 156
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
        Me.f8Button.Location = New System.Drawing.Point(609, 704)
        Me.f8Button.Name = "f8Button"
        Me.f8Button.Size = New System.Drawing.Size(88, 40)
        Me.f8Button.TabIndex = 153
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
        Me.f7Button.Location = New System.Drawing.Point(518, 704)
        Me.f7Button.Name = "f7Button"
        Me.f7Button.Size = New System.Drawing.Size(88, 40)
        Me.f7Button.TabIndex = 152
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
        Me.f5Button.Location = New System.Drawing.Point(336, 704)
        Me.f5Button.Name = "f5Button"
        Me.f5Button.Size = New System.Drawing.Size(88, 40)
        Me.f5Button.TabIndex = 148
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
        Me.f3Button.Location = New System.Drawing.Point(245, 704)
        Me.f3Button.Name = "f3Button"
        Me.f3Button.Size = New System.Drawing.Size(88, 40)
        Me.f3Button.TabIndex = 145
        Me.f3Button.Text = "F3"
        Me.f3Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f3Button.UseVisualStyleBackColor = True
        '
        'setorComboBox
        '
        Me.setorComboBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.setorComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.setorComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.setorComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.setorComboBox.Enabled = False
        Me.setorComboBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.setorComboBox.FormattingEnabled = True
        Me.setorComboBox.Location = New System.Drawing.Point(1116, 622)
        Me.setorComboBox.Name = "setorComboBox"
        Me.setorComboBox.Size = New System.Drawing.Size(126, 27)
        Me.setorComboBox.TabIndex = 144
        '
        'setorLabel
        '
        Me.setorLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.setorLabel.AutoSize = True
        Me.setorLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.setorLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.setorLabel.Location = New System.Drawing.Point(1062, 626)
        Me.setorLabel.Name = "setorLabel"
        Me.setorLabel.Size = New System.Drawing.Size(50, 19)
        Me.setorLabel.TabIndex = 186
        Me.setorLabel.Text = "Setor"
        '
        'tipoLabel
        '
        Me.tipoLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.tipoLabel.AutoSize = True
        Me.tipoLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.tipoLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.tipoLabel.Location = New System.Drawing.Point(849, 626)
        Me.tipoLabel.Name = "tipoLabel"
        Me.tipoLabel.Size = New System.Drawing.Size(43, 19)
        Me.tipoLabel.TabIndex = 185
        Me.tipoLabel.Text = "Tipo"
        '
        'grupoComboBox
        '
        Me.grupoComboBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.grupoComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.grupoComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.grupoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.grupoComboBox.Enabled = False
        Me.grupoComboBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.grupoComboBox.FormattingEnabled = True
        Me.grupoComboBox.Location = New System.Drawing.Point(109, 567)
        Me.grupoComboBox.Name = "grupoComboBox"
        Me.grupoComboBox.Size = New System.Drawing.Size(203, 27)
        Me.grupoComboBox.TabIndex = 132
        '
        'grupoLabel
        '
        Me.grupoLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.grupoLabel.AutoSize = True
        Me.grupoLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.grupoLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.grupoLabel.Location = New System.Drawing.Point(17, 571)
        Me.grupoLabel.Name = "grupoLabel"
        Me.grupoLabel.Size = New System.Drawing.Size(57, 19)
        Me.grupoLabel.TabIndex = 180
        Me.grupoLabel.Text = "Grupo"
        '
        'nr_faxTextBox
        '
        Me.nr_faxTextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.nr_faxTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.nr_faxTextBox.Enabled = False
        Me.nr_faxTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nr_faxTextBox.Location = New System.Drawing.Point(1015, 493)
        Me.nr_faxTextBox.MaxLength = 15
        Me.nr_faxTextBox.Name = "nr_faxTextBox"
        Me.nr_faxTextBox.Size = New System.Drawing.Size(222, 26)
        Me.nr_faxTextBox.TabIndex = 130
        '
        'faxLabel
        '
        Me.faxLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.faxLabel.AutoSize = True
        Me.faxLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.faxLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.faxLabel.Location = New System.Drawing.Point(951, 496)
        Me.faxLabel.Name = "faxLabel"
        Me.faxLabel.Size = New System.Drawing.Size(37, 19)
        Me.faxLabel.TabIndex = 179
        Me.faxLabel.Text = "Fax"
        '
        'nr_celTextBox
        '
        Me.nr_celTextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.nr_celTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.nr_celTextBox.Enabled = False
        Me.nr_celTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nr_celTextBox.Location = New System.Drawing.Point(1015, 430)
        Me.nr_celTextBox.MaxLength = 15
        Me.nr_celTextBox.Name = "nr_celTextBox"
        Me.nr_celTextBox.Size = New System.Drawing.Size(222, 26)
        Me.nr_celTextBox.TabIndex = 127
        '
        'celularLabel
        '
        Me.celularLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.celularLabel.AutoSize = True
        Me.celularLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.celularLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.celularLabel.Location = New System.Drawing.Point(951, 437)
        Me.celularLabel.Name = "celularLabel"
        Me.celularLabel.Size = New System.Drawing.Size(63, 19)
        Me.celularLabel.TabIndex = 178
        Me.celularLabel.Text = "Celular"
        '
        'dataLabel
        '
        Me.dataLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.dataLabel.AutoSize = True
        Me.dataLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.dataLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.dataLabel.Location = New System.Drawing.Point(560, 469)
        Me.dataLabel.Name = "dataLabel"
        Me.dataLabel.Size = New System.Drawing.Size(44, 19)
        Me.dataLabel.TabIndex = 177
        Me.dataLabel.Text = "Data"
        '
        'nr_docTextBox
        '
        Me.nr_docTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.nr_docTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.nr_docTextBox.Enabled = False
        Me.nr_docTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nr_docTextBox.Location = New System.Drawing.Point(520, 623)
        Me.nr_docTextBox.MaxLength = 25
        Me.nr_docTextBox.Name = "nr_docTextBox"
        Me.nr_docTextBox.Size = New System.Drawing.Size(199, 26)
        Me.nr_docTextBox.TabIndex = 139
        '
        'docLabel
        '
        Me.docLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.docLabel.AutoSize = True
        Me.docLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.docLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.docLabel.Location = New System.Drawing.Point(472, 626)
        Me.docLabel.Name = "docLabel"
        Me.docLabel.Size = New System.Drawing.Size(44, 19)
        Me.docLabel.TabIndex = 184
        Me.docLabel.Text = "Doc."
        '
        'nr_doc2TextBox
        '
        Me.nr_doc2TextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.nr_doc2TextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.nr_doc2TextBox.Enabled = False
        Me.nr_doc2TextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nr_doc2TextBox.Location = New System.Drawing.Point(108, 623)
        Me.nr_doc2TextBox.MaxLength = 25
        Me.nr_doc2TextBox.Name = "nr_doc2TextBox"
        Me.nr_doc2TextBox.Size = New System.Drawing.Size(151, 26)
        Me.nr_doc2TextBox.TabIndex = 138
        '
        'inscr_estLabel
        '
        Me.inscr_estLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.inscr_estLabel.AutoSize = True
        Me.inscr_estLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.inscr_estLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.inscr_estLabel.Location = New System.Drawing.Point(16, 626)
        Me.inscr_estLabel.Name = "inscr_estLabel"
        Me.inscr_estLabel.Size = New System.Drawing.Size(83, 19)
        Me.inscr_estLabel.TabIndex = 183
        Me.inscr_estLabel.Text = "Inscr. Est."
        '
        'contatoTextBox
        '
        Me.contatoTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.contatoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.contatoTextBox.Enabled = False
        Me.contatoTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.contatoTextBox.Location = New System.Drawing.Point(572, 566)
        Me.contatoTextBox.MaxLength = 40
        Me.contatoTextBox.Name = "contatoTextBox"
        Me.contatoTextBox.Size = New System.Drawing.Size(360, 26)
        Me.contatoTextBox.TabIndex = 134
        '
        'contatoLabel
        '
        Me.contatoLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.contatoLabel.AutoSize = True
        Me.contatoLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.contatoLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.contatoLabel.Location = New System.Drawing.Point(446, 570)
        Me.contatoLabel.Name = "contatoLabel"
        Me.contatoLabel.Size = New System.Drawing.Size(121, 19)
        Me.contatoLabel.TabIndex = 181
        Me.contatoLabel.Text = "Contato/E-mail"
        '
        'ufComboBox
        '
        Me.ufComboBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ufComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.ufComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ufComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ufComboBox.Enabled = False
        Me.ufComboBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.ufComboBox.Location = New System.Drawing.Point(113, 434)
        Me.ufComboBox.Name = "ufComboBox"
        Me.ufComboBox.Size = New System.Drawing.Size(204, 27)
        Me.ufComboBox.TabIndex = 124
        '
        'estadoLabel
        '
        Me.estadoLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.estadoLabel.AutoSize = True
        Me.estadoLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.estadoLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.estadoLabel.Location = New System.Drawing.Point(21, 438)
        Me.estadoLabel.Name = "estadoLabel"
        Me.estadoLabel.Size = New System.Drawing.Size(63, 19)
        Me.estadoLabel.TabIndex = 176
        Me.estadoLabel.Text = "Estado"
        '
        'ds_municTextBox
        '
        Me.ds_municTextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ds_municTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.ds_municTextBox.Enabled = False
        Me.ds_municTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.ds_municTextBox.Location = New System.Drawing.Point(744, 379)
        Me.ds_municTextBox.MaxLength = 30
        Me.ds_municTextBox.Name = "ds_municTextBox"
        Me.ds_municTextBox.Size = New System.Drawing.Size(495, 26)
        Me.ds_municTextBox.TabIndex = 122
        '
        'cidadeLabel
        '
        Me.cidadeLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.cidadeLabel.AutoSize = True
        Me.cidadeLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.cidadeLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cidadeLabel.Location = New System.Drawing.Point(676, 382)
        Me.cidadeLabel.Name = "cidadeLabel"
        Me.cidadeLabel.Size = New System.Drawing.Size(63, 19)
        Me.cidadeLabel.TabIndex = 175
        Me.cidadeLabel.Text = "Cidade"
        '
        'ds_bairTextBox
        '
        Me.ds_bairTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.ds_bairTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.ds_bairTextBox.Enabled = False
        Me.ds_bairTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.ds_bairTextBox.Location = New System.Drawing.Point(113, 379)
        Me.ds_bairTextBox.MaxLength = 25
        Me.ds_bairTextBox.Name = "ds_bairTextBox"
        Me.ds_bairTextBox.Size = New System.Drawing.Size(432, 26)
        Me.ds_bairTextBox.TabIndex = 120
        '
        'bairroLabel
        '
        Me.bairroLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.bairroLabel.AutoSize = True
        Me.bairroLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.bairroLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.bairroLabel.Location = New System.Drawing.Point(21, 382)
        Me.bairroLabel.Name = "bairroLabel"
        Me.bairroLabel.Size = New System.Drawing.Size(56, 19)
        Me.bairroLabel.TabIndex = 174
        Me.bairroLabel.Text = "Bairro"
        '
        'ds_complTextBox
        '
        Me.ds_complTextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ds_complTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.ds_complTextBox.Enabled = False
        Me.ds_complTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.ds_complTextBox.Location = New System.Drawing.Point(961, 323)
        Me.ds_complTextBox.MaxLength = 15
        Me.ds_complTextBox.Name = "ds_complTextBox"
        Me.ds_complTextBox.Size = New System.Drawing.Size(281, 26)
        Me.ds_complTextBox.TabIndex = 118
        '
        'complementoLabel
        '
        Me.complementoLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.complementoLabel.AutoSize = True
        Me.complementoLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.complementoLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.complementoLabel.Location = New System.Drawing.Point(895, 326)
        Me.complementoLabel.Name = "complementoLabel"
        Me.complementoLabel.Size = New System.Drawing.Size(63, 19)
        Me.complementoLabel.TabIndex = 173
        Me.complementoLabel.Text = "Compl."
        '
        'ds_endTextBox
        '
        Me.ds_endTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.ds_endTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.ds_endTextBox.Enabled = False
        Me.ds_endTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.ds_endTextBox.Location = New System.Drawing.Point(113, 323)
        Me.ds_endTextBox.MaxLength = 50
        Me.ds_endTextBox.Name = "ds_endTextBox"
        Me.ds_endTextBox.Size = New System.Drawing.Size(690, 26)
        Me.ds_endTextBox.TabIndex = 115
        '
        'enderecoLabel
        '
        Me.enderecoLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.enderecoLabel.AutoSize = True
        Me.enderecoLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.enderecoLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.enderecoLabel.Location = New System.Drawing.Point(21, 326)
        Me.enderecoLabel.Name = "enderecoLabel"
        Me.enderecoLabel.Size = New System.Drawing.Size(83, 19)
        Me.enderecoLabel.TabIndex = 171
        Me.enderecoLabel.Text = "Endereço"
        '
        'nr_cepTextBox
        '
        Me.nr_cepTextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.nr_cepTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.nr_cepTextBox.Enabled = False
        Me.nr_cepTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nr_cepTextBox.Location = New System.Drawing.Point(1115, 271)
        Me.nr_cepTextBox.MaxLength = 8
        Me.nr_cepTextBox.Name = "nr_cepTextBox"
        Me.nr_cepTextBox.Size = New System.Drawing.Size(125, 26)
        Me.nr_cepTextBox.TabIndex = 113
        '
        'cepLabel
        '
        Me.cepLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.cepLabel.AutoSize = True
        Me.cepLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.cepLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cepLabel.Location = New System.Drawing.Point(1066, 274)
        Me.cepLabel.Name = "cepLabel"
        Me.cepLabel.Size = New System.Drawing.Size(40, 19)
        Me.cepLabel.TabIndex = 169
        Me.cepLabel.Text = "Cep"
        '
        'nr_foneTextBox
        '
        Me.nr_foneTextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.nr_foneTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.nr_foneTextBox.Enabled = False
        Me.nr_foneTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nr_foneTextBox.Location = New System.Drawing.Point(854, 271)
        Me.nr_foneTextBox.MaxLength = 8
        Me.nr_foneTextBox.Name = "nr_foneTextBox"
        Me.nr_foneTextBox.Size = New System.Drawing.Size(96, 26)
        Me.nr_foneTextBox.TabIndex = 110
        Me.nr_foneTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'telefoneLabel
        '
        Me.telefoneLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.telefoneLabel.AutoSize = True
        Me.telefoneLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.telefoneLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.telefoneLabel.Location = New System.Drawing.Point(710, 274)
        Me.telefoneLabel.Name = "telefoneLabel"
        Me.telefoneLabel.Size = New System.Drawing.Size(74, 19)
        Me.telefoneLabel.TabIndex = 168
        Me.telefoneLabel.Text = "Telefone"
        '
        'nr_cfcpfTextBox
        '
        Me.nr_cfcpfTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.nr_cfcpfTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.nr_cfcpfTextBox.Enabled = False
        Me.nr_cfcpfTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nr_cfcpfTextBox.Location = New System.Drawing.Point(113, 271)
        Me.nr_cfcpfTextBox.MaxLength = 15
        Me.nr_cfcpfTextBox.Name = "nr_cfcpfTextBox"
        Me.nr_cfcpfTextBox.Size = New System.Drawing.Size(488, 26)
        Me.nr_cfcpfTextBox.TabIndex = 108
        '
        'cpfCnpjLabel
        '
        Me.cpfCnpjLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cpfCnpjLabel.AutoSize = True
        Me.cpfCnpjLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.cpfCnpjLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cpfCnpjLabel.Location = New System.Drawing.Point(21, 274)
        Me.cpfCnpjLabel.Name = "cpfCnpjLabel"
        Me.cpfCnpjLabel.Size = New System.Drawing.Size(90, 19)
        Me.cpfCnpjLabel.TabIndex = 167
        Me.cpfCnpjLabel.Text = "CPF/CNPJ"
        '
        'funSldLabel
        '
        Me.funSldLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.funSldLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.funSldLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.funSldLabel.ForeColor = System.Drawing.Color.Red
        Me.funSldLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.funSldLabel.Location = New System.Drawing.Point(1129, 201)
        Me.funSldLabel.Name = "funSldLabel"
        Me.funSldLabel.Size = New System.Drawing.Size(110, 21)
        Me.funSldLabel.TabIndex = 164
        Me.funSldLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dpnSldLabel
        '
        Me.dpnSldLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dpnSldLabel.AutoSize = True
        Me.dpnSldLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.dpnSldLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.dpnSldLabel.Location = New System.Drawing.Point(1078, 202)
        Me.dpnSldLabel.Name = "dpnSldLabel"
        Me.dpnSldLabel.Size = New System.Drawing.Size(53, 19)
        Me.dpnSldLabel.TabIndex = 163
        Me.dpnSldLabel.Text = "Saldo"
        '
        'funDebLabel
        '
        Me.funDebLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.funDebLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.funDebLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.funDebLabel.ForeColor = System.Drawing.Color.Red
        Me.funDebLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.funDebLabel.Location = New System.Drawing.Point(956, 202)
        Me.funDebLabel.Name = "funDebLabel"
        Me.funDebLabel.Size = New System.Drawing.Size(110, 21)
        Me.funDebLabel.TabIndex = 162
        Me.funDebLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dpnDebitoLabel
        '
        Me.dpnDebitoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dpnDebitoLabel.AutoSize = True
        Me.dpnDebitoLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.dpnDebitoLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.dpnDebitoLabel.Location = New System.Drawing.Point(894, 202)
        Me.dpnDebitoLabel.Name = "dpnDebitoLabel"
        Me.dpnDebitoLabel.Size = New System.Drawing.Size(59, 19)
        Me.dpnDebitoLabel.TabIndex = 161
        Me.dpnDebitoLabel.Text = "Débito"
        '
        'dependTextBox
        '
        Me.dependTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dependTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.dependTextBox.Enabled = False
        Me.dependTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.dependTextBox.Location = New System.Drawing.Point(132, 199)
        Me.dependTextBox.Name = "dependTextBox"
        Me.dependTextBox.Size = New System.Drawing.Size(746, 26)
        Me.dependTextBox.TabIndex = 106
        '
        'dispDpnLabel
        '
        Me.dispDpnLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.dispDpnLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.dispDpnLabel.Location = New System.Drawing.Point(18, 202)
        Me.dispDpnLabel.Name = "dispDpnLabel"
        Me.dispDpnLabel.Size = New System.Drawing.Size(113, 21)
        Me.dispDpnLabel.TabIndex = 160
        Me.dispDpnLabel.Text = "Dependente"
        '
        'percent3Label
        '
        Me.percent3Label.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.percent3Label.AutoSize = True
        Me.percent3Label.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.percent3Label.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.percent3Label.Location = New System.Drawing.Point(1215, 134)
        Me.percent3Label.Name = "percent3Label"
        Me.percent3Label.Size = New System.Drawing.Size(25, 19)
        Me.percent3Label.TabIndex = 157
        Me.percent3Label.Text = "%"
        '
        'pc_acrescLabel
        '
        Me.pc_acrescLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pc_acrescLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pc_acrescLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.pc_acrescLabel.ForeColor = System.Drawing.Color.Black
        Me.pc_acrescLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.pc_acrescLabel.Location = New System.Drawing.Point(1139, 134)
        Me.pc_acrescLabel.Name = "pc_acrescLabel"
        Me.pc_acrescLabel.Size = New System.Drawing.Size(70, 21)
        Me.pc_acrescLabel.TabIndex = 155
        Me.pc_acrescLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'jurosdiaLabel
        '
        Me.jurosdiaLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.jurosdiaLabel.AutoSize = True
        Me.jurosdiaLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.jurosdiaLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.jurosdiaLabel.Location = New System.Drawing.Point(1053, 134)
        Me.jurosdiaLabel.Name = "jurosdiaLabel"
        Me.jurosdiaLabel.Size = New System.Drawing.Size(82, 19)
        Me.jurosdiaLabel.TabIndex = 154
        Me.jurosdiaLabel.Text = "Juros/Dia"
        '
        'dspDiaLabel
        '
        Me.dspDiaLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.dspDiaLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.dspDiaLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.dspDiaLabel.Location = New System.Drawing.Point(908, 170)
        Me.dspDiaLabel.Name = "dspDiaLabel"
        Me.dspDiaLabel.Size = New System.Drawing.Size(42, 21)
        Me.dspDiaLabel.TabIndex = 151
        '
        'nr_carencLabel
        '
        Me.nr_carencLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nr_carencLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.nr_carencLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nr_carencLabel.ForeColor = System.Drawing.Color.Black
        Me.nr_carencLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.nr_carencLabel.Location = New System.Drawing.Point(930, 134)
        Me.nr_carencLabel.Name = "nr_carencLabel"
        Me.nr_carencLabel.Size = New System.Drawing.Size(38, 21)
        Me.nr_carencLabel.TabIndex = 149
        Me.nr_carencLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dspcarLabel
        '
        Me.dspcarLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dspcarLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.dspcarLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.dspcarLabel.Location = New System.Drawing.Point(831, 134)
        Me.dspcarLabel.Name = "dspcarLabel"
        Me.dspcarLabel.Size = New System.Drawing.Size(94, 21)
        Me.dspcarLabel.TabIndex = 147
        Me.dspcarLabel.Text = "Carência"
        '
        'dt_vencLabel
        '
        Me.dt_vencLabel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.dt_vencLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dt_vencLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.dt_vencLabel.ForeColor = System.Drawing.Color.Red
        Me.dt_vencLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.dt_vencLabel.Location = New System.Drawing.Point(525, 134)
        Me.dt_vencLabel.Name = "dt_vencLabel"
        Me.dt_vencLabel.Size = New System.Drawing.Size(91, 21)
        Me.dt_vencLabel.TabIndex = 146
        Me.dt_vencLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dspFecLabel
        '
        Me.dspFecLabel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.dspFecLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.dspFecLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.dspFecLabel.Location = New System.Drawing.Point(403, 134)
        Me.dspFecLabel.Name = "dspFecLabel"
        Me.dspFecLabel.Size = New System.Drawing.Size(122, 21)
        Me.dspFecLabel.TabIndex = 143
        Me.dspFecLabel.Text = "Fechamento"
        '
        'percent2Label
        '
        Me.percent2Label.AutoSize = True
        Me.percent2Label.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.percent2Label.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.percent2Label.Location = New System.Drawing.Point(144, 134)
        Me.percent2Label.Name = "percent2Label"
        Me.percent2Label.Size = New System.Drawing.Size(25, 19)
        Me.percent2Label.TabIndex = 142
        Me.percent2Label.Text = "%"
        '
        'pc_pgtdpLabel
        '
        Me.pc_pgtdpLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pc_pgtdpLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.pc_pgtdpLabel.ForeColor = System.Drawing.Color.Black
        Me.pc_pgtdpLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.pc_pgtdpLabel.Location = New System.Drawing.Point(78, 134)
        Me.pc_pgtdpLabel.Name = "pc_pgtdpLabel"
        Me.pc_pgtdpLabel.Size = New System.Drawing.Size(60, 21)
        Me.pc_pgtdpLabel.TabIndex = 140
        Me.pc_pgtdpLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'faturarLabel
        '
        Me.faturarLabel.AutoSize = True
        Me.faturarLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.faturarLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.faturarLabel.Location = New System.Drawing.Point(13, 134)
        Me.faturarLabel.Name = "faturarLabel"
        Me.faturarLabel.Size = New System.Drawing.Size(64, 19)
        Me.faturarLabel.TabIndex = 137
        Me.faturarLabel.Text = "Faturar"
        '
        'empLimLabel
        '
        Me.empLimLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.empLimLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.empLimLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.empLimLabel.ForeColor = System.Drawing.Color.DarkBlue
        Me.empLimLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.empLimLabel.Location = New System.Drawing.Point(1131, 78)
        Me.empLimLabel.Name = "empLimLabel"
        Me.empLimLabel.Size = New System.Drawing.Size(110, 21)
        Me.empLimLabel.TabIndex = 135
        Me.empLimLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'limiteLabel
        '
        Me.limiteLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.limiteLabel.AutoSize = True
        Me.limiteLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.limiteLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.limiteLabel.Location = New System.Drawing.Point(1073, 79)
        Me.limiteLabel.Name = "limiteLabel"
        Me.limiteLabel.Size = New System.Drawing.Size(55, 19)
        Me.limiteLabel.TabIndex = 133
        Me.limiteLabel.Text = "Limite"
        '
        'id_dscLabel
        '
        Me.id_dscLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.id_dscLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.id_dscLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.id_dscLabel.ForeColor = System.Drawing.Color.Black
        Me.id_dscLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.id_dscLabel.Location = New System.Drawing.Point(1036, 78)
        Me.id_dscLabel.Name = "id_dscLabel"
        Me.id_dscLabel.Size = New System.Drawing.Size(19, 21)
        Me.id_dscLabel.TabIndex = 131
        Me.id_dscLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'percentLabel
        '
        Me.percentLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.percentLabel.AutoSize = True
        Me.percentLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.percentLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.percentLabel.Location = New System.Drawing.Point(1006, 79)
        Me.percentLabel.Name = "percentLabel"
        Me.percentLabel.Size = New System.Drawing.Size(25, 19)
        Me.percentLabel.TabIndex = 129
        Me.percentLabel.Text = "%"
        '
        'pc_dscLabel
        '
        Me.pc_dscLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pc_dscLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pc_dscLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.pc_dscLabel.ForeColor = System.Drawing.Color.Black
        Me.pc_dscLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.pc_dscLabel.Location = New System.Drawing.Point(929, 78)
        Me.pc_dscLabel.Name = "pc_dscLabel"
        Me.pc_dscLabel.Size = New System.Drawing.Size(71, 21)
        Me.pc_dscLabel.TabIndex = 128
        Me.pc_dscLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'descontoLabel
        '
        Me.descontoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.descontoLabel.AutoSize = True
        Me.descontoLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.descontoLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.descontoLabel.Location = New System.Drawing.Point(845, 79)
        Me.descontoLabel.Name = "descontoLabel"
        Me.descontoLabel.Size = New System.Drawing.Size(83, 19)
        Me.descontoLabel.TabIndex = 125
        Me.descontoLabel.Text = "Desconto"
        '
        'ds_prmLabel
        '
        Me.ds_prmLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ds_prmLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ds_prmLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.ds_prmLabel.ForeColor = System.Drawing.Color.DarkRed
        Me.ds_prmLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ds_prmLabel.Location = New System.Drawing.Point(185, 78)
        Me.ds_prmLabel.Name = "ds_prmLabel"
        Me.ds_prmLabel.Size = New System.Drawing.Size(634, 21)
        Me.ds_prmLabel.TabIndex = 123
        Me.ds_prmLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'nr_tabLabel
        '
        Me.nr_tabLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.nr_tabLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nr_tabLabel.ForeColor = System.Drawing.Color.Black
        Me.nr_tabLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.nr_tabLabel.Location = New System.Drawing.Point(102, 78)
        Me.nr_tabLabel.Name = "nr_tabLabel"
        Me.nr_tabLabel.Size = New System.Drawing.Size(71, 21)
        Me.nr_tabLabel.TabIndex = 121
        Me.nr_tabLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'promocaoLabel
        '
        Me.promocaoLabel.AutoSize = True
        Me.promocaoLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.promocaoLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.promocaoLabel.Location = New System.Drawing.Point(13, 79)
        Me.promocaoLabel.Name = "promocaoLabel"
        Me.promocaoLabel.Size = New System.Drawing.Size(88, 19)
        Me.promocaoLabel.TabIndex = 119
        Me.promocaoLabel.Text = "Promoção"
        '
        'empSldLabel
        '
        Me.empSldLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.empSldLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.empSldLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.empSldLabel.ForeColor = System.Drawing.Color.Red
        Me.empSldLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.empSldLabel.Location = New System.Drawing.Point(1134, 17)
        Me.empSldLabel.Name = "empSldLabel"
        Me.empSldLabel.Size = New System.Drawing.Size(110, 26)
        Me.empSldLabel.TabIndex = 117
        Me.empSldLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'empDebLabel
        '
        Me.empDebLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.empDebLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.empDebLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.empDebLabel.ForeColor = System.Drawing.Color.Red
        Me.empDebLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.empDebLabel.Location = New System.Drawing.Point(957, 17)
        Me.empDebLabel.Name = "empDebLabel"
        Me.empDebLabel.Size = New System.Drawing.Size(110, 26)
        Me.empDebLabel.TabIndex = 112
        Me.empDebLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'saldoLabel
        '
        Me.saldoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.saldoLabel.AutoSize = True
        Me.saldoLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.saldoLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.saldoLabel.Location = New System.Drawing.Point(1081, 19)
        Me.saldoLabel.Name = "saldoLabel"
        Me.saldoLabel.Size = New System.Drawing.Size(53, 19)
        Me.saldoLabel.TabIndex = 114
        Me.saldoLabel.Text = "Saldo"
        '
        'debitoLabel
        '
        Me.debitoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.debitoLabel.AutoSize = True
        Me.debitoLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.debitoLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.debitoLabel.Location = New System.Drawing.Point(896, 19)
        Me.debitoLabel.Name = "debitoLabel"
        Me.debitoLabel.Size = New System.Drawing.Size(59, 19)
        Me.debitoLabel.TabIndex = 111
        Me.debitoLabel.Text = "Débito"
        '
        'clienteTextBox
        '
        Me.clienteTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.clienteTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.clienteTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.clienteTextBox.Location = New System.Drawing.Point(81, 17)
        Me.clienteTextBox.MaxLength = 40
        Me.clienteTextBox.Name = "clienteTextBox"
        Me.clienteTextBox.Size = New System.Drawing.Size(803, 26)
        Me.clienteTextBox.TabIndex = 105
        '
        'clienteLabel
        '
        Me.clienteLabel.AutoSize = True
        Me.clienteLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.clienteLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.clienteLabel.Location = New System.Drawing.Point(13, 19)
        Me.clienteLabel.Name = "clienteLabel"
        Me.clienteLabel.Size = New System.Drawing.Size(62, 19)
        Me.clienteLabel.TabIndex = 107
        Me.clienteLabel.Text = "Cliente"
        '
        'FormCli006
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1264, 762)
        Me.Controls.Add(Me.SexoComboBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.MilhagemCheckBox)
        Me.Controls.Add(Me.nr_DDDTextBox)
        Me.Controls.Add(Me.onlineLabel)
        Me.Controls.Add(Me.F6Button)
        Me.Controls.Add(Me.dt_nscMaskedTextBox)
        Me.Controls.Add(Me.tpContComboBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.nro_imovelTextBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tpDocComboBox)
        Me.Controls.Add(Me.VInferiorFimLabel)
        Me.Controls.Add(Me.VMeio2FimLabel)
        Me.Controls.Add(Me.HDMeio2Label)
        Me.Controls.Add(Me.VMeioFimLabel)
        Me.Controls.Add(Me.VMeioLabel)
        Me.Controls.Add(Me.VSuperiorLabel)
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
        Me.Controls.Add(Me.grupoComboBox)
        Me.Controls.Add(Me.grupoLabel)
        Me.Controls.Add(Me.nr_faxTextBox)
        Me.Controls.Add(Me.faxLabel)
        Me.Controls.Add(Me.nr_celTextBox)
        Me.Controls.Add(Me.celularLabel)
        Me.Controls.Add(Me.dataLabel)
        Me.Controls.Add(Me.nr_docTextBox)
        Me.Controls.Add(Me.docLabel)
        Me.Controls.Add(Me.nr_doc2TextBox)
        Me.Controls.Add(Me.inscr_estLabel)
        Me.Controls.Add(Me.contatoTextBox)
        Me.Controls.Add(Me.contatoLabel)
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
        Me.Controls.Add(Me.nr_cepTextBox)
        Me.Controls.Add(Me.cepLabel)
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
        Me.Controls.Add(Me.percent3Label)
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
        Me.Font = New System.Drawing.Font("Arial Narrow", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "FormCli006"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Identificação de Cliente"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
