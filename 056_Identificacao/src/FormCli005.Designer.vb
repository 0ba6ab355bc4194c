Partial Class FormCli005
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCli005))
        Me.saldoLabel = New System.Windows.Forms.Label()
        Me.debitoLabel = New System.Windows.Forms.Label()
        Me.clienteTextBox = New System.Windows.Forms.TextBox()
        Me.clienteLabel = New System.Windows.Forms.Label()
        Me.empDebLabel = New System.Windows.Forms.Label()
        Me.empSldLabel = New System.Windows.Forms.Label()
        Me.promocaoLabel = New System.Windows.Forms.Label()
        Me.nr_tabLabel = New System.Windows.Forms.Label()
        Me.ds_prmLabel = New System.Windows.Forms.Label()
        Me.descontoLabel = New System.Windows.Forms.Label()
        Me.pc_dscLabel = New System.Windows.Forms.Label()
        Me.percentLabel = New System.Windows.Forms.Label()
        Me.id_dscLabel = New System.Windows.Forms.Label()
        Me.limiteLabel = New System.Windows.Forms.Label()
        Me.empLimLabel = New System.Windows.Forms.Label()
        Me.faturarLabel = New System.Windows.Forms.Label()
        Me.pc_pgtdpLabel = New System.Windows.Forms.Label()
        Me.percent2Label = New System.Windows.Forms.Label()
        Me.dspFecLabel = New System.Windows.Forms.Label()
        Me.dt_vencLabel = New System.Windows.Forms.Label()
        Me.dspcarLabel = New System.Windows.Forms.Label()
        Me.nr_carencLabel = New System.Windows.Forms.Label()
        Me.dspDiaLabel = New System.Windows.Forms.Label()
        Me.jurosdiaLabel = New System.Windows.Forms.Label()
        Me.pc_acrescLabel = New System.Windows.Forms.Label()
        Me.percent3Label = New System.Windows.Forms.Label()
        Me.dispDpnLabel = New System.Windows.Forms.Label()
        Me.dependTextBox = New System.Windows.Forms.TextBox()
        Me.dpnDebitoLabel = New System.Windows.Forms.Label()
        Me.funDebLabel = New System.Windows.Forms.Label()
        Me.dpnSldLabel = New System.Windows.Forms.Label()
        Me.funSldLabel = New System.Windows.Forms.Label()
        Me.cpfCnpjLabel = New System.Windows.Forms.Label()
        Me.nr_cfcpfTextBox = New System.Windows.Forms.TextBox()
        Me.telefoneLabel = New System.Windows.Forms.Label()
        Me.nr_foneTextBox = New System.Windows.Forms.TextBox()
        Me.cepLabel = New System.Windows.Forms.Label()
        Me.nr_cepTextBox = New System.Windows.Forms.TextBox()
        Me.enderecoLabel = New System.Windows.Forms.Label()
        Me.ds_endTextBox = New System.Windows.Forms.TextBox()
        Me.complementoLabel = New System.Windows.Forms.Label()
        Me.ds_complTextBox = New System.Windows.Forms.TextBox()
        Me.bairroLabel = New System.Windows.Forms.Label()
        Me.ds_bairTextBox = New System.Windows.Forms.TextBox()
        Me.cidadeLabel = New System.Windows.Forms.Label()
        Me.ds_municTextBox = New System.Windows.Forms.TextBox()
        Me.estadoLabel = New System.Windows.Forms.Label()
        Me.ufComboBox = New System.Windows.Forms.ComboBox()
        Me.dataLabel = New System.Windows.Forms.Label()
        Me.celularLabel = New System.Windows.Forms.Label()
        Me.nr_celTextBox = New System.Windows.Forms.TextBox()
        Me.faxLabel = New System.Windows.Forms.Label()
        Me.nr_faxTextBox = New System.Windows.Forms.TextBox()
        Me.grupoLabel = New System.Windows.Forms.Label()
        Me.grupoComboBox = New System.Windows.Forms.ComboBox()
        Me.contatoLabel = New System.Windows.Forms.Label()
        Me.contatoTextBox = New System.Windows.Forms.TextBox()
        Me.inscr_estLabel = New System.Windows.Forms.Label()
        Me.nr_doc2TextBox = New System.Windows.Forms.TextBox()
        Me.docLabel = New System.Windows.Forms.Label()
        Me.nr_docTextBox = New System.Windows.Forms.TextBox()
        Me.tipoLabel = New System.Windows.Forms.Label()
        Me.setorLabel = New System.Windows.Forms.Label()
        Me.setorComboBox = New System.Windows.Forms.ComboBox()
        Me.tipo_cliLabel = New System.Windows.Forms.Label()
        Me.dt_incLabel = New System.Windows.Forms.Label()
        Me.HEMeio2Label = New System.Windows.Forms.Label()
        Me.VSuperiorLabel = New System.Windows.Forms.Label()
        Me.VMeioLabel = New System.Windows.Forms.Label()
        Me.VMeioFimLabel = New System.Windows.Forms.Label()
        Me.HDMeio2Label = New System.Windows.Forms.Label()
        Me.VMeio2FimLabel = New System.Windows.Forms.Label()
        Me.VInferiorFimLabel = New System.Windows.Forms.Label()
        Me.tpDocComboBox = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.nro_imovelTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tpContComboBox = New System.Windows.Forms.ComboBox()
        Me.dt_nscMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.f12Button = New System.Windows.Forms.Button()
        Me.f9Button = New System.Windows.Forms.Button()
        Me.f8Button = New System.Windows.Forms.Button()
        Me.f7Button = New System.Windows.Forms.Button()
        Me.F6Button = New System.Windows.Forms.Button()
        Me.f5Button = New System.Windows.Forms.Button()
        Me.f3Button = New System.Windows.Forms.Button()
        Me.onlineLabel = New System.Windows.Forms.Label()
        Me.nr_DDDTextBox = New System.Windows.Forms.TextBox()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.SexoComboBox = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.MilhagemCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CartaoTextBox = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'saldoLabel
        '
        resources.ApplyResources(Me.saldoLabel, "saldoLabel")
        Me.saldoLabel.Name = "saldoLabel"
        '
        'debitoLabel
        '
        resources.ApplyResources(Me.debitoLabel, "debitoLabel")
        Me.debitoLabel.Name = "debitoLabel"
        '
        'clienteTextBox
        '
        resources.ApplyResources(Me.clienteTextBox, "clienteTextBox")
        Me.clienteTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.clienteTextBox.Name = "clienteTextBox"
        '
        'clienteLabel
        '
        resources.ApplyResources(Me.clienteLabel, "clienteLabel")
        Me.clienteLabel.Name = "clienteLabel"
        '
        'empDebLabel
        '
        resources.ApplyResources(Me.empDebLabel, "empDebLabel")
        Me.empDebLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.empDebLabel.ForeColor = System.Drawing.Color.Red
        Me.empDebLabel.Name = "empDebLabel"
        '
        'empSldLabel
        '
        resources.ApplyResources(Me.empSldLabel, "empSldLabel")
        Me.empSldLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.empSldLabel.ForeColor = System.Drawing.Color.Red
        Me.empSldLabel.Name = "empSldLabel"
        '
        'promocaoLabel
        '
        resources.ApplyResources(Me.promocaoLabel, "promocaoLabel")
        Me.promocaoLabel.Name = "promocaoLabel"
        '
        'nr_tabLabel
        '
        resources.ApplyResources(Me.nr_tabLabel, "nr_tabLabel")
        Me.nr_tabLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.nr_tabLabel.ForeColor = System.Drawing.Color.Black
        Me.nr_tabLabel.Name = "nr_tabLabel"
        '
        'ds_prmLabel
        '
        resources.ApplyResources(Me.ds_prmLabel, "ds_prmLabel")
        Me.ds_prmLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ds_prmLabel.ForeColor = System.Drawing.Color.DarkRed
        Me.ds_prmLabel.Name = "ds_prmLabel"
        '
        'descontoLabel
        '
        resources.ApplyResources(Me.descontoLabel, "descontoLabel")
        Me.descontoLabel.Name = "descontoLabel"
        '
        'pc_dscLabel
        '
        resources.ApplyResources(Me.pc_dscLabel, "pc_dscLabel")
        Me.pc_dscLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pc_dscLabel.ForeColor = System.Drawing.Color.Black
        Me.pc_dscLabel.Name = "pc_dscLabel"
        '
        'percentLabel
        '
        resources.ApplyResources(Me.percentLabel, "percentLabel")
        Me.percentLabel.Name = "percentLabel"
        '
        'id_dscLabel
        '
        resources.ApplyResources(Me.id_dscLabel, "id_dscLabel")
        Me.id_dscLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.id_dscLabel.ForeColor = System.Drawing.Color.Black
        Me.id_dscLabel.Name = "id_dscLabel"
        '
        'limiteLabel
        '
        resources.ApplyResources(Me.limiteLabel, "limiteLabel")
        Me.limiteLabel.Name = "limiteLabel"
        '
        'empLimLabel
        '
        resources.ApplyResources(Me.empLimLabel, "empLimLabel")
        Me.empLimLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.empLimLabel.ForeColor = System.Drawing.Color.DarkBlue
        Me.empLimLabel.Name = "empLimLabel"
        '
        'faturarLabel
        '
        resources.ApplyResources(Me.faturarLabel, "faturarLabel")
        Me.faturarLabel.Name = "faturarLabel"
        '
        'pc_pgtdpLabel
        '
        resources.ApplyResources(Me.pc_pgtdpLabel, "pc_pgtdpLabel")
        Me.pc_pgtdpLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pc_pgtdpLabel.ForeColor = System.Drawing.Color.Black
        Me.pc_pgtdpLabel.Name = "pc_pgtdpLabel"
        '
        'percent2Label
        '
        resources.ApplyResources(Me.percent2Label, "percent2Label")
        Me.percent2Label.Name = "percent2Label"
        '
        'dspFecLabel
        '
        resources.ApplyResources(Me.dspFecLabel, "dspFecLabel")
        Me.dspFecLabel.Name = "dspFecLabel"
        '
        'dt_vencLabel
        '
        resources.ApplyResources(Me.dt_vencLabel, "dt_vencLabel")
        Me.dt_vencLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dt_vencLabel.ForeColor = System.Drawing.Color.Red
        Me.dt_vencLabel.Name = "dt_vencLabel"
        '
        'dspcarLabel
        '
        resources.ApplyResources(Me.dspcarLabel, "dspcarLabel")
        Me.dspcarLabel.Name = "dspcarLabel"
        '
        'nr_carencLabel
        '
        resources.ApplyResources(Me.nr_carencLabel, "nr_carencLabel")
        Me.nr_carencLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.nr_carencLabel.ForeColor = System.Drawing.Color.Black
        Me.nr_carencLabel.Name = "nr_carencLabel"
        '
        'dspDiaLabel
        '
        resources.ApplyResources(Me.dspDiaLabel, "dspDiaLabel")
        Me.dspDiaLabel.Name = "dspDiaLabel"
        '
        'jurosdiaLabel
        '
        resources.ApplyResources(Me.jurosdiaLabel, "jurosdiaLabel")
        Me.jurosdiaLabel.Name = "jurosdiaLabel"
        '
        'pc_acrescLabel
        '
        resources.ApplyResources(Me.pc_acrescLabel, "pc_acrescLabel")
        Me.pc_acrescLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pc_acrescLabel.ForeColor = System.Drawing.Color.Black
        Me.pc_acrescLabel.Name = "pc_acrescLabel"
        '
        'percent3Label
        '
        resources.ApplyResources(Me.percent3Label, "percent3Label")
        Me.percent3Label.Name = "percent3Label"
        '
        'dispDpnLabel
        '
        resources.ApplyResources(Me.dispDpnLabel, "dispDpnLabel")
        Me.dispDpnLabel.Name = "dispDpnLabel"
        '
        'dependTextBox
        '
        resources.ApplyResources(Me.dependTextBox, "dependTextBox")
        Me.dependTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.dependTextBox.Name = "dependTextBox"
        '
        'dpnDebitoLabel
        '
        resources.ApplyResources(Me.dpnDebitoLabel, "dpnDebitoLabel")
        Me.dpnDebitoLabel.Name = "dpnDebitoLabel"
        '
        'funDebLabel
        '
        resources.ApplyResources(Me.funDebLabel, "funDebLabel")
        Me.funDebLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.funDebLabel.ForeColor = System.Drawing.Color.Red
        Me.funDebLabel.Name = "funDebLabel"
        '
        'dpnSldLabel
        '
        resources.ApplyResources(Me.dpnSldLabel, "dpnSldLabel")
        Me.dpnSldLabel.Name = "dpnSldLabel"
        '
        'funSldLabel
        '
        resources.ApplyResources(Me.funSldLabel, "funSldLabel")
        Me.funSldLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.funSldLabel.ForeColor = System.Drawing.Color.Red
        Me.funSldLabel.Name = "funSldLabel"
        '
        'cpfCnpjLabel
        '
        resources.ApplyResources(Me.cpfCnpjLabel, "cpfCnpjLabel")
        Me.cpfCnpjLabel.Name = "cpfCnpjLabel"
        '
        'nr_cfcpfTextBox
        '
        resources.ApplyResources(Me.nr_cfcpfTextBox, "nr_cfcpfTextBox")
        Me.nr_cfcpfTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.nr_cfcpfTextBox.Name = "nr_cfcpfTextBox"
        '
        'telefoneLabel
        '
        resources.ApplyResources(Me.telefoneLabel, "telefoneLabel")
        Me.telefoneLabel.Name = "telefoneLabel"
        '
        'nr_foneTextBox
        '
        resources.ApplyResources(Me.nr_foneTextBox, "nr_foneTextBox")
        Me.nr_foneTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.nr_foneTextBox.Name = "nr_foneTextBox"
        '
        'cepLabel
        '
        resources.ApplyResources(Me.cepLabel, "cepLabel")
        Me.cepLabel.Name = "cepLabel"
        '
        'nr_cepTextBox
        '
        resources.ApplyResources(Me.nr_cepTextBox, "nr_cepTextBox")
        Me.nr_cepTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.nr_cepTextBox.Name = "nr_cepTextBox"
        '
        'enderecoLabel
        '
        resources.ApplyResources(Me.enderecoLabel, "enderecoLabel")
        Me.enderecoLabel.Name = "enderecoLabel"
        '
        'ds_endTextBox
        '
        resources.ApplyResources(Me.ds_endTextBox, "ds_endTextBox")
        Me.ds_endTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.ds_endTextBox.Name = "ds_endTextBox"
        '
        'complementoLabel
        '
        resources.ApplyResources(Me.complementoLabel, "complementoLabel")
        Me.complementoLabel.Name = "complementoLabel"
        '
        'ds_complTextBox
        '
        resources.ApplyResources(Me.ds_complTextBox, "ds_complTextBox")
        Me.ds_complTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.ds_complTextBox.Name = "ds_complTextBox"
        '
        'bairroLabel
        '
        resources.ApplyResources(Me.bairroLabel, "bairroLabel")
        Me.bairroLabel.Name = "bairroLabel"
        '
        'ds_bairTextBox
        '
        resources.ApplyResources(Me.ds_bairTextBox, "ds_bairTextBox")
        Me.ds_bairTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.ds_bairTextBox.Name = "ds_bairTextBox"
        '
        'cidadeLabel
        '
        resources.ApplyResources(Me.cidadeLabel, "cidadeLabel")
        Me.cidadeLabel.Name = "cidadeLabel"
        '
        'ds_municTextBox
        '
        resources.ApplyResources(Me.ds_municTextBox, "ds_municTextBox")
        Me.ds_municTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.ds_municTextBox.Name = "ds_municTextBox"
        '
        'estadoLabel
        '
        resources.ApplyResources(Me.estadoLabel, "estadoLabel")
        Me.estadoLabel.Name = "estadoLabel"
        '
        'ufComboBox
        '
        resources.ApplyResources(Me.ufComboBox, "ufComboBox")
        Me.ufComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.ufComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ufComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ufComboBox.Name = "ufComboBox"
        '
        'dataLabel
        '
        resources.ApplyResources(Me.dataLabel, "dataLabel")
        Me.dataLabel.Name = "dataLabel"
        '
        'celularLabel
        '
        resources.ApplyResources(Me.celularLabel, "celularLabel")
        Me.celularLabel.Name = "celularLabel"
        '
        'nr_celTextBox
        '
        resources.ApplyResources(Me.nr_celTextBox, "nr_celTextBox")
        Me.nr_celTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.nr_celTextBox.Name = "nr_celTextBox"
        '
        'faxLabel
        '
        resources.ApplyResources(Me.faxLabel, "faxLabel")
        Me.faxLabel.Name = "faxLabel"
        '
        'nr_faxTextBox
        '
        resources.ApplyResources(Me.nr_faxTextBox, "nr_faxTextBox")
        Me.nr_faxTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.nr_faxTextBox.Name = "nr_faxTextBox"
        '
        'grupoLabel
        '
        resources.ApplyResources(Me.grupoLabel, "grupoLabel")
        Me.grupoLabel.Name = "grupoLabel"
        '
        'grupoComboBox
        '
        resources.ApplyResources(Me.grupoComboBox, "grupoComboBox")
        Me.grupoComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.grupoComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.grupoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.grupoComboBox.FormattingEnabled = True
        Me.grupoComboBox.Name = "grupoComboBox"
        '
        'contatoLabel
        '
        resources.ApplyResources(Me.contatoLabel, "contatoLabel")
        Me.contatoLabel.Name = "contatoLabel"
        '
        'contatoTextBox
        '
        resources.ApplyResources(Me.contatoTextBox, "contatoTextBox")
        Me.contatoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.contatoTextBox.Name = "contatoTextBox"
        '
        'inscr_estLabel
        '
        resources.ApplyResources(Me.inscr_estLabel, "inscr_estLabel")
        Me.inscr_estLabel.Name = "inscr_estLabel"
        '
        'nr_doc2TextBox
        '
        resources.ApplyResources(Me.nr_doc2TextBox, "nr_doc2TextBox")
        Me.nr_doc2TextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.nr_doc2TextBox.Name = "nr_doc2TextBox"
        '
        'docLabel
        '
        resources.ApplyResources(Me.docLabel, "docLabel")
        Me.docLabel.Name = "docLabel"
        '
        'nr_docTextBox
        '
        resources.ApplyResources(Me.nr_docTextBox, "nr_docTextBox")
        Me.nr_docTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.nr_docTextBox.Name = "nr_docTextBox"
        '
        'tipoLabel
        '
        resources.ApplyResources(Me.tipoLabel, "tipoLabel")
        Me.tipoLabel.Name = "tipoLabel"
        '
        'setorLabel
        '
        resources.ApplyResources(Me.setorLabel, "setorLabel")
        Me.setorLabel.Name = "setorLabel"
        '
        'setorComboBox
        '
        resources.ApplyResources(Me.setorComboBox, "setorComboBox")
        Me.setorComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.setorComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.setorComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.setorComboBox.FormattingEnabled = True
        Me.setorComboBox.Name = "setorComboBox"
        '
        'tipo_cliLabel
        '
        resources.ApplyResources(Me.tipo_cliLabel, "tipo_cliLabel")
        Me.tipo_cliLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tipo_cliLabel.ForeColor = System.Drawing.Color.DarkRed
        Me.tipo_cliLabel.Name = "tipo_cliLabel"
        '
        'dt_incLabel
        '
        resources.ApplyResources(Me.dt_incLabel, "dt_incLabel")
        Me.dt_incLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dt_incLabel.ForeColor = System.Drawing.Color.DarkRed
        Me.dt_incLabel.Name = "dt_incLabel"
        '
        'HEMeio2Label
        '
        resources.ApplyResources(Me.HEMeio2Label, "HEMeio2Label")
        Me.HEMeio2Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.HEMeio2Label.ForeColor = System.Drawing.Color.Red
        Me.HEMeio2Label.Name = "HEMeio2Label"
        '
        'VSuperiorLabel
        '
        resources.ApplyResources(Me.VSuperiorLabel, "VSuperiorLabel")
        Me.VSuperiorLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VSuperiorLabel.ForeColor = System.Drawing.Color.Red
        Me.VSuperiorLabel.Name = "VSuperiorLabel"
        '
        'VMeioLabel
        '
        resources.ApplyResources(Me.VMeioLabel, "VMeioLabel")
        Me.VMeioLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VMeioLabel.ForeColor = System.Drawing.Color.Red
        Me.VMeioLabel.Name = "VMeioLabel"
        '
        'VMeioFimLabel
        '
        resources.ApplyResources(Me.VMeioFimLabel, "VMeioFimLabel")
        Me.VMeioFimLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VMeioFimLabel.ForeColor = System.Drawing.Color.Red
        Me.VMeioFimLabel.Name = "VMeioFimLabel"
        '
        'HDMeio2Label
        '
        resources.ApplyResources(Me.HDMeio2Label, "HDMeio2Label")
        Me.HDMeio2Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.HDMeio2Label.ForeColor = System.Drawing.Color.Red
        Me.HDMeio2Label.Name = "HDMeio2Label"
        '
        'VMeio2FimLabel
        '
        resources.ApplyResources(Me.VMeio2FimLabel, "VMeio2FimLabel")
        Me.VMeio2FimLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VMeio2FimLabel.ForeColor = System.Drawing.Color.Red
        Me.VMeio2FimLabel.Name = "VMeio2FimLabel"
        '
        'VInferiorFimLabel
        '
        resources.ApplyResources(Me.VInferiorFimLabel, "VInferiorFimLabel")
        Me.VInferiorFimLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VInferiorFimLabel.ForeColor = System.Drawing.Color.Red
        Me.VInferiorFimLabel.Name = "VInferiorFimLabel"
        '
        'tpDocComboBox
        '
        resources.ApplyResources(Me.tpDocComboBox, "tpDocComboBox")
        Me.tpDocComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.tpDocComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.tpDocComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tpDocComboBox.FormattingEnabled = True
        Me.tpDocComboBox.Name = "tpDocComboBox"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'nro_imovelTextBox
        '
        resources.ApplyResources(Me.nro_imovelTextBox, "nro_imovelTextBox")
        Me.nro_imovelTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.nro_imovelTextBox.Name = "nro_imovelTextBox"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'tpContComboBox
        '
        resources.ApplyResources(Me.tpContComboBox, "tpContComboBox")
        Me.tpContComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.tpContComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.tpContComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tpContComboBox.FormattingEnabled = True
        Me.tpContComboBox.Name = "tpContComboBox"
        '
        'dt_nscMaskedTextBox
        '
        resources.ApplyResources(Me.dt_nscMaskedTextBox, "dt_nscMaskedTextBox")
        Me.dt_nscMaskedTextBox.Name = "dt_nscMaskedTextBox"
        Me.dt_nscMaskedTextBox.ValidatingType = GetType(Date)
        '
        'f12Button
        '
        resources.ApplyResources(Me.f12Button, "f12Button")
        Me.f12Button.Name = "f12Button"
        Me.f12Button.UseVisualStyleBackColor = True
        '
        'f9Button
        '
        resources.ApplyResources(Me.f9Button, "f9Button")
        Me.f9Button.Name = "f9Button"
        Me.f9Button.UseVisualStyleBackColor = True
        '
        'f8Button
        '
        resources.ApplyResources(Me.f8Button, "f8Button")
        Me.f8Button.Name = "f8Button"
        Me.f8Button.UseVisualStyleBackColor = True
        '
        'f7Button
        '
        resources.ApplyResources(Me.f7Button, "f7Button")
        Me.f7Button.Name = "f7Button"
        Me.f7Button.UseVisualStyleBackColor = True
        '
        'F6Button
        '
        resources.ApplyResources(Me.F6Button, "F6Button")
        Me.F6Button.Name = "F6Button"
        Me.F6Button.UseVisualStyleBackColor = True
        '
        'f5Button
        '
        resources.ApplyResources(Me.f5Button, "f5Button")
        Me.f5Button.Name = "f5Button"
        Me.f5Button.UseVisualStyleBackColor = True
        '
        'f3Button
        '
        resources.ApplyResources(Me.f3Button, "f3Button")
        Me.f3Button.Name = "f3Button"
        Me.f3Button.UseVisualStyleBackColor = True
        '
        'onlineLabel
        '
        resources.ApplyResources(Me.onlineLabel, "onlineLabel")
        Me.onlineLabel.BackColor = System.Drawing.Color.Transparent
        Me.onlineLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.onlineLabel.ForeColor = System.Drawing.Color.Red
        Me.onlineLabel.Name = "onlineLabel"
        '
        'nr_DDDTextBox
        '
        resources.ApplyResources(Me.nr_DDDTextBox, "nr_DDDTextBox")
        Me.nr_DDDTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.nr_DDDTextBox.Name = "nr_DDDTextBox"
        '
        'SexoComboBox
        '
        resources.ApplyResources(Me.SexoComboBox, "SexoComboBox")
        Me.SexoComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.SexoComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.SexoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SexoComboBox.FormattingEnabled = True
        Me.SexoComboBox.Items.AddRange(New Object() {resources.GetString("SexoComboBox.Items"), resources.GetString("SexoComboBox.Items1"), resources.GetString("SexoComboBox.Items2")})
        Me.SexoComboBox.Name = "SexoComboBox"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'MilhagemCheckBox
        '
        resources.ApplyResources(Me.MilhagemCheckBox, "MilhagemCheckBox")
        Me.MilhagemCheckBox.Name = "MilhagemCheckBox"
        Me.MilhagemCheckBox.UseVisualStyleBackColor = True
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'CartaoTextBox
        '
        resources.ApplyResources(Me.CartaoTextBox, "CartaoTextBox")
        Me.CartaoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CartaoTextBox.Name = "CartaoTextBox"
        '
        'FormCli005
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.CartaoTextBox)
        Me.Controls.Add(Me.Label5)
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
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.KeyPreview = True
        Me.Name = "FormCli005"
        Me.ShowIcon = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
