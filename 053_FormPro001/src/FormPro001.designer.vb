Partial Class FormPro001
    Inherits System.Windows.Forms.Form

    'NOTA: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPro001))
        Me.ProdutoTabControl = New System.Windows.Forms.TabControl()
        Me.ProdutoTabPage = New System.Windows.Forms.TabPage()
        Me.ValidoTEditData = New ZenreRa.TEditData(Me.components)
        Me.EntradaTextBox = New System.Windows.Forms.TextBox()
        Me.RemotaComboBox = New System.Windows.Forms.ComboBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.TussTextBox = New System.Windows.Forms.TextBox()
        Me.TussLabel = New System.Windows.Forms.Label()
        Me.ComprimentoComboBox = New System.Windows.Forms.ComboBox()
        Me.ComprimentoTextBox = New System.Windows.Forms.TextBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.LarguraComboBox = New System.Windows.Forms.ComboBox()
        Me.LarguraTextBox = New System.Windows.Forms.TextBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.AlturaComboBox = New System.Windows.Forms.ComboBox()
        Me.AlturaTextBox = New System.Windows.Forms.TextBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.FCPButton = New System.Windows.Forms.Button()
        Me.ReducaoButton = New System.Windows.Forms.Button()
        Me.ReducaoCheckBox = New System.Windows.Forms.CheckBox()
        Me.MargemCheckBox = New System.Windows.Forms.CheckBox()
        Me.F10Button = New System.Windows.Forms.Button()
        Me.ControleCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.dtAlteracaoLabel = New System.Windows.Forms.Label()
        Me.DtVendaLabel = New System.Windows.Forms.Label()
        Me.LojaLabel = New System.Windows.Forms.Label()
        Me.CadastroLabel = New System.Windows.Forms.Label()
        Me.ComplComboBox = New System.Windows.Forms.ComboBox()
        Me.ComplTextBox = New System.Windows.Forms.TextBox()
        Me.ComplementoLabel = New System.Windows.Forms.Label()
        Me.ArredCheckBox = New System.Windows.Forms.CheckBox()
        Me.ProprioCheckBox = New System.Windows.Forms.CheckBox()
        Me.EstoqueTextBox = New System.Windows.Forms.TextBox()
        Me.MinimoTextBox = New System.Windows.Forms.TextBox()
        Me.VencimentoLabel = New System.Windows.Forms.Label()
        Me.DcalculadaTextBox = New System.Windows.Forms.TextBox()
        Me.DinformadaTextBox = New System.Windows.Forms.TextBox()
        Me.CalculadaLabel = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.MinimoLabel = New System.Windows.Forms.Label()
        Me.VenLabel = New System.Windows.Forms.Label()
        Me.EstoqueLabel = New System.Windows.Forms.Label()
        Me.CurvaLabel = New System.Windows.Forms.Label()
        Me.ValorLabel = New System.Windows.Forms.Label()
        Me.QuantidadeLabel = New System.Windows.Forms.Label()
        Me.SituacaoLabel = New System.Windows.Forms.Label()
        Me.RankValorLabel = New System.Windows.Forms.Label()
        Me.RankQtdeLabel = New System.Windows.Forms.Label()
        Me.F8Button = New System.Windows.Forms.Button()
        Me.F6Button = New System.Windows.Forms.Button()
        Me.F5Button = New System.Windows.Forms.Button()
        Me.KitCheckBox = New System.Windows.Forms.CheckBox()
        Me.FabricanteTextBox = New System.Windows.Forms.TextBox()
        Me.FabricanteLabel = New System.Windows.Forms.Label()
        Me.TecnicaTextBox = New System.Windows.Forms.TextBox()
        Me.TecnicoLabel = New System.Windows.Forms.Label()
        Me.LoteButton = New System.Windows.Forms.Button()
        Me.EndSimNaoLabel = New System.Windows.Forms.Label()
        Me.UnidadeComboBox = New System.Windows.Forms.ComboBox()
        Me.UnidadeLabel = New System.Windows.Forms.Label()
        Me.GrupoComboBox = New System.Windows.Forms.ComboBox()
        Me.GrupoLabel = New System.Windows.Forms.Label()
        Me.EtiquetaComboBox = New System.Windows.Forms.ComboBox()
        Me.EtiquetaLabel = New System.Windows.Forms.Label()
        Me.EnderecoComboBox = New System.Windows.Forms.ComboBox()
        Me.EnderecoLabel = New System.Windows.Forms.Label()
        Me.TipoComboBox = New System.Windows.Forms.ComboBox()
        Me.TipoLabel = New System.Windows.Forms.Label()
        Me.Atributo2ComboBox = New System.Windows.Forms.ComboBox()
        Me.Atributo2Label = New System.Windows.Forms.Label()
        Me.Atributo1ComboBox = New System.Windows.Forms.ComboBox()
        Me.Atributo1Label = New System.Windows.Forms.Label()
        Me.LinhaComboBox = New System.Windows.Forms.ComboBox()
        Me.LinhaLabel = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.MaximoTextBox = New System.Windows.Forms.TextBox()
        Me.MaximoLabel = New System.Windows.Forms.Label()
        Me.ValidoLabel = New System.Windows.Forms.Label()
        Me.ValorDescontoTextBox = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.VdescontoLabel = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.MaxSimNaoLabel = New System.Windows.Forms.Label()
        Me.DescontoTextBox = New System.Windows.Forms.TextBox()
        Me.DescontoLabel = New System.Windows.Forms.Label()
        Me.AtivaButton = New System.Windows.Forms.Button()
        Me.F11Button = New System.Windows.Forms.Button()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F4Button = New System.Windows.Forms.Button()
        Me.ExcluirButton = New System.Windows.Forms.Button()
        Me.CancelarButton = New System.Windows.Forms.Button()
        Me.F7Button = New System.Windows.Forms.Button()
        Me.F3Button = New System.Windows.Forms.Button()
        Me.DataAtualLabel = New System.Windows.Forms.Label()
        Me.PrecoVendaTextBox = New System.Windows.Forms.TextBox()
        Me.MargemTextBox = New System.Windows.Forms.TextBox()
        Me.EmbalagemTextBox = New System.Windows.Forms.TextBox()
        Me.PrecocompraTextBox = New System.Windows.Forms.TextBox()
        Me.DataLabel = New System.Windows.Forms.Label()
        Me.PrecoVendaLabel = New System.Windows.Forms.Label()
        Me.MargemLabel = New System.Windows.Forms.Label()
        Me.EmbalagemLabel = New System.Windows.Forms.Label()
        Me.PrecocompraLabel = New System.Windows.Forms.Label()
        Me.DescricaoTextBox = New System.Windows.Forms.TextBox()
        Me.CodigoTextBox = New System.Windows.Forms.TextBox()
        Me.DescricaoLabel = New System.Windows.Forms.Label()
        Me.CodigoLabel = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FiscalTabPage = New System.Windows.Forms.TabPage()
        Me.CestTextBox = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.ProdFiscalLabel = New System.Windows.Forms.Label()
        Me.InfoLabel = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.InterTextBox = New System.Windows.Forms.TextBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.EstadualTextBox = New System.Windows.Forms.TextBox()
        Me.PisTextBox = New System.Windows.Forms.TextBox()
        Me.CofinsTextBox = New System.Windows.Forms.TextBox()
        Me.SitTextBox = New System.Windows.Forms.TextBox()
        Me.MvaTextBox = New System.Windows.Forms.TextBox()
        Me.TribTextBox = New System.Windows.Forms.TextBox()
        Me.CfopTextBox = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.OrigemTextBox = New System.Windows.Forms.TextBox()
        Me.OperacaoComboBox = New System.Windows.Forms.ComboBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.PerPisTextBox = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.PerCofinsTextBox = New System.Windows.Forms.TextBox()
        Me.F10ProdButton = New System.Windows.Forms.Button()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.SituacaoTextBox = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.ClassificacaoTextBox = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.IpiTextBox = New System.Windows.Forms.TextBox()
        Me.IpiLabel = New System.Windows.Forms.Label()
        Me.ClassificacaoLabel = New System.Windows.Forms.Label()
        Me.SituaçãoLabel = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TributacaoTextBox = New System.Windows.Forms.TextBox()
        Me.TributaçãoLabel = New System.Windows.Forms.Label()
        Me.InfoTabPage = New System.Windows.Forms.TabPage()
        Me.F10InfoButton = New System.Windows.Forms.Button()
        Me.ObservacaoTextBox = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.AlteraTimer = New System.Windows.Forms.Timer(Me.components)
        Me.FidelidadeCheckBox = New System.Windows.Forms.CheckBox()
        Me.ProdutoTabControl.SuspendLayout()
        Me.ProdutoTabPage.SuspendLayout()
        Me.FiscalTabPage.SuspendLayout()
        Me.InfoTabPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'ProdutoTabControl
        '
        Me.ProdutoTabControl.Controls.Add(Me.ProdutoTabPage)
        Me.ProdutoTabControl.Controls.Add(Me.FiscalTabPage)
        Me.ProdutoTabControl.Controls.Add(Me.InfoTabPage)
        Me.ProdutoTabControl.Location = New System.Drawing.Point(4, 7)
        Me.ProdutoTabControl.Name = "ProdutoTabControl"
        Me.ProdutoTabControl.SelectedIndex = 0
        Me.ProdutoTabControl.Size = New System.Drawing.Size(786, 553)
        Me.ProdutoTabControl.TabIndex = 0
        '
        'ProdutoTabPage
        '
        Me.ProdutoTabPage.BackColor = System.Drawing.SystemColors.Control
        Me.ProdutoTabPage.Controls.Add(Me.FidelidadeCheckBox)
        Me.ProdutoTabPage.Controls.Add(Me.ValidoTEditData)
        Me.ProdutoTabPage.Controls.Add(Me.EntradaTextBox)
        Me.ProdutoTabPage.Controls.Add(Me.RemotaComboBox)
        Me.ProdutoTabPage.Controls.Add(Me.Label46)
        Me.ProdutoTabPage.Controls.Add(Me.TussTextBox)
        Me.ProdutoTabPage.Controls.Add(Me.TussLabel)
        Me.ProdutoTabPage.Controls.Add(Me.ComprimentoComboBox)
        Me.ProdutoTabPage.Controls.Add(Me.ComprimentoTextBox)
        Me.ProdutoTabPage.Controls.Add(Me.Label45)
        Me.ProdutoTabPage.Controls.Add(Me.LarguraComboBox)
        Me.ProdutoTabPage.Controls.Add(Me.LarguraTextBox)
        Me.ProdutoTabPage.Controls.Add(Me.Label44)
        Me.ProdutoTabPage.Controls.Add(Me.AlturaComboBox)
        Me.ProdutoTabPage.Controls.Add(Me.AlturaTextBox)
        Me.ProdutoTabPage.Controls.Add(Me.Label43)
        Me.ProdutoTabPage.Controls.Add(Me.FCPButton)
        Me.ProdutoTabPage.Controls.Add(Me.ReducaoButton)
        Me.ProdutoTabPage.Controls.Add(Me.ReducaoCheckBox)
        Me.ProdutoTabPage.Controls.Add(Me.MargemCheckBox)
        Me.ProdutoTabPage.Controls.Add(Me.F10Button)
        Me.ProdutoTabPage.Controls.Add(Me.ControleCheckBox)
        Me.ProdutoTabPage.Controls.Add(Me.Label17)
        Me.ProdutoTabPage.Controls.Add(Me.Label16)
        Me.ProdutoTabPage.Controls.Add(Me.dtAlteracaoLabel)
        Me.ProdutoTabPage.Controls.Add(Me.DtVendaLabel)
        Me.ProdutoTabPage.Controls.Add(Me.LojaLabel)
        Me.ProdutoTabPage.Controls.Add(Me.CadastroLabel)
        Me.ProdutoTabPage.Controls.Add(Me.ComplComboBox)
        Me.ProdutoTabPage.Controls.Add(Me.ComplTextBox)
        Me.ProdutoTabPage.Controls.Add(Me.ComplementoLabel)
        Me.ProdutoTabPage.Controls.Add(Me.ArredCheckBox)
        Me.ProdutoTabPage.Controls.Add(Me.ProprioCheckBox)
        Me.ProdutoTabPage.Controls.Add(Me.EstoqueTextBox)
        Me.ProdutoTabPage.Controls.Add(Me.MinimoTextBox)
        Me.ProdutoTabPage.Controls.Add(Me.VencimentoLabel)
        Me.ProdutoTabPage.Controls.Add(Me.DcalculadaTextBox)
        Me.ProdutoTabPage.Controls.Add(Me.DinformadaTextBox)
        Me.ProdutoTabPage.Controls.Add(Me.CalculadaLabel)
        Me.ProdutoTabPage.Controls.Add(Me.Label14)
        Me.ProdutoTabPage.Controls.Add(Me.MinimoLabel)
        Me.ProdutoTabPage.Controls.Add(Me.VenLabel)
        Me.ProdutoTabPage.Controls.Add(Me.EstoqueLabel)
        Me.ProdutoTabPage.Controls.Add(Me.CurvaLabel)
        Me.ProdutoTabPage.Controls.Add(Me.ValorLabel)
        Me.ProdutoTabPage.Controls.Add(Me.QuantidadeLabel)
        Me.ProdutoTabPage.Controls.Add(Me.SituacaoLabel)
        Me.ProdutoTabPage.Controls.Add(Me.RankValorLabel)
        Me.ProdutoTabPage.Controls.Add(Me.RankQtdeLabel)
        Me.ProdutoTabPage.Controls.Add(Me.F8Button)
        Me.ProdutoTabPage.Controls.Add(Me.F6Button)
        Me.ProdutoTabPage.Controls.Add(Me.F5Button)
        Me.ProdutoTabPage.Controls.Add(Me.KitCheckBox)
        Me.ProdutoTabPage.Controls.Add(Me.FabricanteTextBox)
        Me.ProdutoTabPage.Controls.Add(Me.FabricanteLabel)
        Me.ProdutoTabPage.Controls.Add(Me.TecnicaTextBox)
        Me.ProdutoTabPage.Controls.Add(Me.TecnicoLabel)
        Me.ProdutoTabPage.Controls.Add(Me.LoteButton)
        Me.ProdutoTabPage.Controls.Add(Me.EndSimNaoLabel)
        Me.ProdutoTabPage.Controls.Add(Me.UnidadeComboBox)
        Me.ProdutoTabPage.Controls.Add(Me.UnidadeLabel)
        Me.ProdutoTabPage.Controls.Add(Me.GrupoComboBox)
        Me.ProdutoTabPage.Controls.Add(Me.GrupoLabel)
        Me.ProdutoTabPage.Controls.Add(Me.EtiquetaComboBox)
        Me.ProdutoTabPage.Controls.Add(Me.EtiquetaLabel)
        Me.ProdutoTabPage.Controls.Add(Me.EnderecoComboBox)
        Me.ProdutoTabPage.Controls.Add(Me.EnderecoLabel)
        Me.ProdutoTabPage.Controls.Add(Me.TipoComboBox)
        Me.ProdutoTabPage.Controls.Add(Me.TipoLabel)
        Me.ProdutoTabPage.Controls.Add(Me.Atributo2ComboBox)
        Me.ProdutoTabPage.Controls.Add(Me.Atributo2Label)
        Me.ProdutoTabPage.Controls.Add(Me.Atributo1ComboBox)
        Me.ProdutoTabPage.Controls.Add(Me.Atributo1Label)
        Me.ProdutoTabPage.Controls.Add(Me.LinhaComboBox)
        Me.ProdutoTabPage.Controls.Add(Me.LinhaLabel)
        Me.ProdutoTabPage.Controls.Add(Me.Label12)
        Me.ProdutoTabPage.Controls.Add(Me.MaximoTextBox)
        Me.ProdutoTabPage.Controls.Add(Me.MaximoLabel)
        Me.ProdutoTabPage.Controls.Add(Me.ValidoLabel)
        Me.ProdutoTabPage.Controls.Add(Me.ValorDescontoTextBox)
        Me.ProdutoTabPage.Controls.Add(Me.Label11)
        Me.ProdutoTabPage.Controls.Add(Me.VdescontoLabel)
        Me.ProdutoTabPage.Controls.Add(Me.Label10)
        Me.ProdutoTabPage.Controls.Add(Me.MaxSimNaoLabel)
        Me.ProdutoTabPage.Controls.Add(Me.DescontoTextBox)
        Me.ProdutoTabPage.Controls.Add(Me.DescontoLabel)
        Me.ProdutoTabPage.Controls.Add(Me.AtivaButton)
        Me.ProdutoTabPage.Controls.Add(Me.F11Button)
        Me.ProdutoTabPage.Controls.Add(Me.F12Button)
        Me.ProdutoTabPage.Controls.Add(Me.F9Button)
        Me.ProdutoTabPage.Controls.Add(Me.F4Button)
        Me.ProdutoTabPage.Controls.Add(Me.ExcluirButton)
        Me.ProdutoTabPage.Controls.Add(Me.CancelarButton)
        Me.ProdutoTabPage.Controls.Add(Me.F7Button)
        Me.ProdutoTabPage.Controls.Add(Me.F3Button)
        Me.ProdutoTabPage.Controls.Add(Me.DataAtualLabel)
        Me.ProdutoTabPage.Controls.Add(Me.PrecoVendaTextBox)
        Me.ProdutoTabPage.Controls.Add(Me.MargemTextBox)
        Me.ProdutoTabPage.Controls.Add(Me.EmbalagemTextBox)
        Me.ProdutoTabPage.Controls.Add(Me.PrecocompraTextBox)
        Me.ProdutoTabPage.Controls.Add(Me.DataLabel)
        Me.ProdutoTabPage.Controls.Add(Me.PrecoVendaLabel)
        Me.ProdutoTabPage.Controls.Add(Me.MargemLabel)
        Me.ProdutoTabPage.Controls.Add(Me.EmbalagemLabel)
        Me.ProdutoTabPage.Controls.Add(Me.PrecocompraLabel)
        Me.ProdutoTabPage.Controls.Add(Me.DescricaoTextBox)
        Me.ProdutoTabPage.Controls.Add(Me.CodigoTextBox)
        Me.ProdutoTabPage.Controls.Add(Me.DescricaoLabel)
        Me.ProdutoTabPage.Controls.Add(Me.CodigoLabel)
        Me.ProdutoTabPage.Controls.Add(Me.Label9)
        Me.ProdutoTabPage.Controls.Add(Me.Label8)
        Me.ProdutoTabPage.Controls.Add(Me.Label7)
        Me.ProdutoTabPage.Controls.Add(Me.Label6)
        Me.ProdutoTabPage.Controls.Add(Me.Label5)
        Me.ProdutoTabPage.Controls.Add(Me.Label4)
        Me.ProdutoTabPage.Controls.Add(Me.Label3)
        Me.ProdutoTabPage.Controls.Add(Me.Label2)
        Me.ProdutoTabPage.Controls.Add(Me.Label1)
        Me.ProdutoTabPage.Location = New System.Drawing.Point(4, 28)
        Me.ProdutoTabPage.Name = "ProdutoTabPage"
        Me.ProdutoTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.ProdutoTabPage.Size = New System.Drawing.Size(778, 521)
        Me.ProdutoTabPage.TabIndex = 0
        Me.ProdutoTabPage.Text = "Produto"
        '
        'ValidoTEditData
        '
        Me.ValidoTEditData.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ValidoTEditData.InputType = ZenreRa.TEditData._ITipo.Caracter
        Me.ValidoTEditData.Location = New System.Drawing.Point(461, 361)
        Me.ValidoTEditData.MaxLength = 10
        Me.ValidoTEditData.Name = "ValidoTEditData"
        Me.ValidoTEditData.Size = New System.Drawing.Size(70, 22)
        Me.ValidoTEditData.TabIndex = 37
        Me.ValidoTEditData.Text = "__/__/____"
        Me.ValidoTEditData.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'EntradaTextBox
        '
        Me.EntradaTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EntradaTextBox.Location = New System.Drawing.Point(137, 325)
        Me.EntradaTextBox.MaxLength = 1
        Me.EntradaTextBox.Name = "EntradaTextBox"
        Me.EntradaTextBox.Size = New System.Drawing.Size(24, 22)
        Me.EntradaTextBox.TabIndex = 31
        Me.EntradaTextBox.Text = "X"
        Me.EntradaTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'RemotaComboBox
        '
        Me.RemotaComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.RemotaComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.RemotaComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RemotaComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RemotaComboBox.FormattingEnabled = True
        Me.RemotaComboBox.Location = New System.Drawing.Point(119, 210)
        Me.RemotaComboBox.Name = "RemotaComboBox"
        Me.RemotaComboBox.Size = New System.Drawing.Size(197, 24)
        Me.RemotaComboBox.TabIndex = 24
        Me.RemotaComboBox.Visible = False
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label46.Location = New System.Drawing.Point(12, 214)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(101, 16)
        Me.Label46.TabIndex = 116
        Me.Label46.Text = "Venda Remota"
        Me.Label46.Visible = False
        '
        'TussTextBox
        '
        Me.TussTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TussTextBox.Location = New System.Drawing.Point(503, 211)
        Me.TussTextBox.MaxLength = 10
        Me.TussTextBox.Name = "TussTextBox"
        Me.TussTextBox.Size = New System.Drawing.Size(77, 22)
        Me.TussTextBox.TabIndex = 25
        Me.TussTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TussLabel
        '
        Me.TussLabel.AutoSize = True
        Me.TussLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TussLabel.Location = New System.Drawing.Point(461, 214)
        Me.TussLabel.Name = "TussLabel"
        Me.TussLabel.Size = New System.Drawing.Size(35, 16)
        Me.TussLabel.TabIndex = 115
        Me.TussLabel.Text = "Tuss"
        '
        'ComprimentoComboBox
        '
        Me.ComprimentoComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.ComprimentoComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComprimentoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComprimentoComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComprimentoComboBox.FormattingEnabled = True
        Me.ComprimentoComboBox.Location = New System.Drawing.Point(173, 181)
        Me.ComprimentoComboBox.Name = "ComprimentoComboBox"
        Me.ComprimentoComboBox.Size = New System.Drawing.Size(61, 24)
        Me.ComprimentoComboBox.TabIndex = 18
        '
        'ComprimentoTextBox
        '
        Me.ComprimentoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComprimentoTextBox.Location = New System.Drawing.Point(105, 181)
        Me.ComprimentoTextBox.MaxLength = 13
        Me.ComprimentoTextBox.Name = "ComprimentoTextBox"
        Me.ComprimentoTextBox.Size = New System.Drawing.Size(56, 22)
        Me.ComprimentoTextBox.TabIndex = 17
        Me.ComprimentoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label45.Location = New System.Drawing.Point(12, 185)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(94, 16)
        Me.Label45.TabIndex = 114
        Me.Label45.Text = "Comprimento"
        '
        'LarguraComboBox
        '
        Me.LarguraComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.LarguraComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.LarguraComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LarguraComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LarguraComboBox.FormattingEnabled = True
        Me.LarguraComboBox.Location = New System.Drawing.Point(569, 180)
        Me.LarguraComboBox.Name = "LarguraComboBox"
        Me.LarguraComboBox.Size = New System.Drawing.Size(61, 24)
        Me.LarguraComboBox.TabIndex = 22
        '
        'LarguraTextBox
        '
        Me.LarguraTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LarguraTextBox.Location = New System.Drawing.Point(503, 180)
        Me.LarguraTextBox.MaxLength = 13
        Me.LarguraTextBox.Name = "LarguraTextBox"
        Me.LarguraTextBox.Size = New System.Drawing.Size(56, 22)
        Me.LarguraTextBox.TabIndex = 21
        Me.LarguraTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label44.Location = New System.Drawing.Point(434, 184)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(58, 16)
        Me.Label44.TabIndex = 113
        Me.Label44.Text = "Largura"
        '
        'AlturaComboBox
        '
        Me.AlturaComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.AlturaComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.AlturaComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AlturaComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AlturaComboBox.FormattingEnabled = True
        Me.AlturaComboBox.Location = New System.Drawing.Point(362, 180)
        Me.AlturaComboBox.Name = "AlturaComboBox"
        Me.AlturaComboBox.Size = New System.Drawing.Size(61, 24)
        Me.AlturaComboBox.TabIndex = 20
        '
        'AlturaTextBox
        '
        Me.AlturaTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AlturaTextBox.Location = New System.Drawing.Point(296, 180)
        Me.AlturaTextBox.MaxLength = 13
        Me.AlturaTextBox.Name = "AlturaTextBox"
        Me.AlturaTextBox.Size = New System.Drawing.Size(56, 22)
        Me.AlturaTextBox.TabIndex = 19
        Me.AlturaTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label43.Location = New System.Drawing.Point(239, 184)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(46, 16)
        Me.Label43.TabIndex = 112
        Me.Label43.Text = "Altura"
        '
        'FCPButton
        '
        Me.FCPButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FCPButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FCPButton.Location = New System.Drawing.Point(695, 152)
        Me.FCPButton.Name = "FCPButton"
        Me.FCPButton.Size = New System.Drawing.Size(67, 23)
        Me.FCPButton.TabIndex = 16
        Me.FCPButton.Text = "FCP"
        Me.FCPButton.UseVisualStyleBackColor = True
        '
        'ReducaoButton
        '
        Me.ReducaoButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReducaoButton.Enabled = False
        Me.ReducaoButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReducaoButton.Location = New System.Drawing.Point(598, 152)
        Me.ReducaoButton.Name = "ReducaoButton"
        Me.ReducaoButton.Size = New System.Drawing.Size(84, 23)
        Me.ReducaoButton.TabIndex = 15
        Me.ReducaoButton.Text = "Redução"
        Me.ReducaoButton.UseVisualStyleBackColor = True
        '
        'ReducaoCheckBox
        '
        Me.ReducaoCheckBox.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.ReducaoCheckBox.AutoSize = True
        Me.ReducaoCheckBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReducaoCheckBox.Location = New System.Drawing.Point(518, 153)
        Me.ReducaoCheckBox.Name = "ReducaoCheckBox"
        Me.ReducaoCheckBox.Size = New System.Drawing.Size(83, 20)
        Me.ReducaoCheckBox.TabIndex = 14
        Me.ReducaoCheckBox.Text = "Redução"
        Me.ReducaoCheckBox.UseVisualStyleBackColor = True
        '
        'MargemCheckBox
        '
        Me.MargemCheckBox.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.MargemCheckBox.AutoSize = True
        Me.MargemCheckBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MargemCheckBox.Location = New System.Drawing.Point(538, 307)
        Me.MargemCheckBox.Name = "MargemCheckBox"
        Me.MargemCheckBox.Size = New System.Drawing.Size(99, 19)
        Me.MargemCheckBox.TabIndex = 31
        Me.MargemCheckBox.Text = "Fixa Margem"
        Me.MargemCheckBox.UseVisualStyleBackColor = True
        '
        'F10Button
        '
        Me.F10Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F10Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F10Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F10Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F10Button.Image = CType(resources.GetObject("F10Button.Image"), System.Drawing.Image)
        Me.F10Button.Location = New System.Drawing.Point(524, 468)
        Me.F10Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F10Button.Name = "F10Button"
        Me.F10Button.Size = New System.Drawing.Size(75, 38)
        Me.F10Button.TabIndex = 54
        Me.F10Button.Text = "F10 Fiscais"
        Me.F10Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F10Button.UseVisualStyleBackColor = True
        '
        'ControleCheckBox
        '
        Me.ControleCheckBox.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.ControleCheckBox.AutoSize = True
        Me.ControleCheckBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ControleCheckBox.Location = New System.Drawing.Point(680, 306)
        Me.ControleCheckBox.Name = "ControleCheckBox"
        Me.ControleCheckBox.Size = New System.Drawing.Size(81, 20)
        Me.ControleCheckBox.TabIndex = 33
        Me.ControleCheckBox.Text = "Controle"
        Me.ControleCheckBox.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(567, 284)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(93, 16)
        Me.Label17.TabIndex = 111
        Me.Label17.Text = "Última Venda"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(12, 284)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(114, 16)
        Me.Label16.TabIndex = 110
        Me.Label16.Text = "Última Alteração"
        '
        'dtAlteracaoLabel
        '
        Me.dtAlteracaoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dtAlteracaoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtAlteracaoLabel.Location = New System.Drawing.Point(136, 281)
        Me.dtAlteracaoLabel.Name = "dtAlteracaoLabel"
        Me.dtAlteracaoLabel.Size = New System.Drawing.Size(86, 22)
        Me.dtAlteracaoLabel.TabIndex = 27
        Me.dtAlteracaoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DtVendaLabel
        '
        Me.DtVendaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DtVendaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DtVendaLabel.Location = New System.Drawing.Point(676, 281)
        Me.DtVendaLabel.Name = "DtVendaLabel"
        Me.DtVendaLabel.Size = New System.Drawing.Size(86, 22)
        Me.DtVendaLabel.TabIndex = 109
        Me.DtVendaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LojaLabel
        '
        Me.LojaLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LojaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LojaLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LojaLabel.Location = New System.Drawing.Point(14, 255)
        Me.LojaLabel.Name = "LojaLabel"
        Me.LojaLabel.Size = New System.Drawing.Size(747, 22)
        Me.LojaLabel.TabIndex = 108
        Me.LojaLabel.Text = "Cadastro de Produto da Loja >> "
        Me.LojaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CadastroLabel
        '
        Me.CadastroLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CadastroLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CadastroLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.CadastroLabel.Location = New System.Drawing.Point(15, 14)
        Me.CadastroLabel.Name = "CadastroLabel"
        Me.CadastroLabel.Size = New System.Drawing.Size(747, 20)
        Me.CadastroLabel.TabIndex = 107
        Me.CadastroLabel.Text = "Cadastro de Produto Geral"
        Me.CadastroLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ComplComboBox
        '
        Me.ComplComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.ComplComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComplComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComplComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComplComboBox.FormattingEnabled = True
        Me.ComplComboBox.Location = New System.Drawing.Point(701, 121)
        Me.ComplComboBox.Name = "ComplComboBox"
        Me.ComplComboBox.Size = New System.Drawing.Size(61, 24)
        Me.ComplComboBox.TabIndex = 11
        '
        'ComplTextBox
        '
        Me.ComplTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComplTextBox.Location = New System.Drawing.Point(597, 123)
        Me.ComplTextBox.MaxLength = 13
        Me.ComplTextBox.Name = "ComplTextBox"
        Me.ComplTextBox.Size = New System.Drawing.Size(96, 22)
        Me.ComplTextBox.TabIndex = 10
        Me.ComplTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ComplementoLabel
        '
        Me.ComplementoLabel.AutoSize = True
        Me.ComplementoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComplementoLabel.Location = New System.Drawing.Point(535, 126)
        Me.ComplementoLabel.Name = "ComplementoLabel"
        Me.ComplementoLabel.Size = New System.Drawing.Size(53, 16)
        Me.ComplementoLabel.TabIndex = 106
        Me.ComplementoLabel.Text = "Compl."
        '
        'ArredCheckBox
        '
        Me.ArredCheckBox.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.ArredCheckBox.AutoSize = True
        Me.ArredCheckBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ArredCheckBox.Location = New System.Drawing.Point(446, 153)
        Me.ArredCheckBox.Name = "ArredCheckBox"
        Me.ArredCheckBox.Size = New System.Drawing.Size(66, 20)
        Me.ArredCheckBox.TabIndex = 13
        Me.ArredCheckBox.Text = "Arred."
        Me.ArredCheckBox.UseVisualStyleBackColor = True
        '
        'ProprioCheckBox
        '
        Me.ProprioCheckBox.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.ProprioCheckBox.AutoSize = True
        Me.ProprioCheckBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProprioCheckBox.Location = New System.Drawing.Point(468, 65)
        Me.ProprioCheckBox.Name = "ProprioCheckBox"
        Me.ProprioCheckBox.Size = New System.Drawing.Size(74, 20)
        Me.ProprioCheckBox.TabIndex = 3
        Me.ProprioCheckBox.Text = "Próprio"
        Me.ProprioCheckBox.UseVisualStyleBackColor = True
        '
        'EstoqueTextBox
        '
        Me.EstoqueTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.EstoqueTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EstoqueTextBox.Location = New System.Drawing.Point(115, 435)
        Me.EstoqueTextBox.MaxLength = 11
        Me.EstoqueTextBox.Name = "EstoqueTextBox"
        Me.EstoqueTextBox.Size = New System.Drawing.Size(85, 22)
        Me.EstoqueTextBox.TabIndex = 43
        Me.EstoqueTextBox.Text = "0"
        Me.EstoqueTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'MinimoTextBox
        '
        Me.MinimoTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.MinimoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimoTextBox.Location = New System.Drawing.Point(274, 435)
        Me.MinimoTextBox.MaxLength = 8
        Me.MinimoTextBox.Name = "MinimoTextBox"
        Me.MinimoTextBox.Size = New System.Drawing.Size(95, 22)
        Me.MinimoTextBox.TabIndex = 44
        Me.MinimoTextBox.Text = "0,000"
        Me.MinimoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'VencimentoLabel
        '
        Me.VencimentoLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.VencimentoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VencimentoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VencimentoLabel.Location = New System.Drawing.Point(487, 283)
        Me.VencimentoLabel.Name = "VencimentoLabel"
        Me.VencimentoLabel.Size = New System.Drawing.Size(74, 18)
        Me.VencimentoLabel.TabIndex = 29
        Me.VencimentoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DcalculadaTextBox
        '
        Me.DcalculadaTextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.DcalculadaTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DcalculadaTextBox.Location = New System.Drawing.Point(667, 435)
        Me.DcalculadaTextBox.MaxLength = 8
        Me.DcalculadaTextBox.Name = "DcalculadaTextBox"
        Me.DcalculadaTextBox.Size = New System.Drawing.Size(95, 22)
        Me.DcalculadaTextBox.TabIndex = 46
        Me.DcalculadaTextBox.Text = "0,000"
        Me.DcalculadaTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DinformadaTextBox
        '
        Me.DinformadaTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.DinformadaTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DinformadaTextBox.Location = New System.Drawing.Point(468, 435)
        Me.DinformadaTextBox.MaxLength = 8
        Me.DinformadaTextBox.Name = "DinformadaTextBox"
        Me.DinformadaTextBox.Size = New System.Drawing.Size(95, 22)
        Me.DinformadaTextBox.TabIndex = 45
        Me.DinformadaTextBox.Text = "0,000"
        Me.DinformadaTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CalculadaLabel
        '
        Me.CalculadaLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.CalculadaLabel.AutoSize = True
        Me.CalculadaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CalculadaLabel.Location = New System.Drawing.Point(590, 438)
        Me.CalculadaLabel.Name = "CalculadaLabel"
        Me.CalculadaLabel.Size = New System.Drawing.Size(72, 16)
        Me.CalculadaLabel.TabIndex = 105
        Me.CalculadaLabel.Text = "Calculada"
        '
        'Label14
        '
        Me.Label14.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(386, 438)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(73, 16)
        Me.Label14.TabIndex = 104
        Me.Label14.Text = "Informada"
        '
        'MinimoLabel
        '
        Me.MinimoLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.MinimoLabel.AutoSize = True
        Me.MinimoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimoLabel.ForeColor = System.Drawing.Color.Blue
        Me.MinimoLabel.Location = New System.Drawing.Point(210, 438)
        Me.MinimoLabel.Name = "MinimoLabel"
        Me.MinimoLabel.Size = New System.Drawing.Size(55, 16)
        Me.MinimoLabel.TabIndex = 103
        Me.MinimoLabel.Text = "Mínimo"
        '
        'VenLabel
        '
        Me.VenLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.VenLabel.AutoSize = True
        Me.VenLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VenLabel.ForeColor = System.Drawing.Color.Blue
        Me.VenLabel.Location = New System.Drawing.Point(398, 284)
        Me.VenLabel.Name = "VenLabel"
        Me.VenLabel.Size = New System.Drawing.Size(83, 16)
        Me.VenLabel.TabIndex = 102
        Me.VenLabel.Text = "Vencimento"
        '
        'EstoqueLabel
        '
        Me.EstoqueLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.EstoqueLabel.AutoSize = True
        Me.EstoqueLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EstoqueLabel.ForeColor = System.Drawing.Color.Blue
        Me.EstoqueLabel.Location = New System.Drawing.Point(12, 438)
        Me.EstoqueLabel.Name = "EstoqueLabel"
        Me.EstoqueLabel.Size = New System.Drawing.Size(95, 16)
        Me.EstoqueLabel.TabIndex = 101
        Me.EstoqueLabel.Text = "Estoque Atual"
        '
        'CurvaLabel
        '
        Me.CurvaLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.CurvaLabel.AutoSize = True
        Me.CurvaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CurvaLabel.Location = New System.Drawing.Point(432, 401)
        Me.CurvaLabel.Name = "CurvaLabel"
        Me.CurvaLabel.Size = New System.Drawing.Size(45, 16)
        Me.CurvaLabel.TabIndex = 100
        Me.CurvaLabel.Text = "Curva"
        '
        'ValorLabel
        '
        Me.ValorLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ValorLabel.AutoSize = True
        Me.ValorLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ValorLabel.Location = New System.Drawing.Point(560, 401)
        Me.ValorLabel.Name = "ValorLabel"
        Me.ValorLabel.Size = New System.Drawing.Size(41, 16)
        Me.ValorLabel.TabIndex = 83
        Me.ValorLabel.Text = "Valor"
        '
        'QuantidadeLabel
        '
        Me.QuantidadeLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.QuantidadeLabel.AutoSize = True
        Me.QuantidadeLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QuantidadeLabel.Location = New System.Drawing.Point(485, 401)
        Me.QuantidadeLabel.Name = "QuantidadeLabel"
        Me.QuantidadeLabel.Size = New System.Drawing.Size(38, 16)
        Me.QuantidadeLabel.TabIndex = 82
        Me.QuantidadeLabel.Text = "Qtde"
        '
        'SituacaoLabel
        '
        Me.SituacaoLabel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.SituacaoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SituacaoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SituacaoLabel.ForeColor = System.Drawing.Color.Red
        Me.SituacaoLabel.Location = New System.Drawing.Point(322, 230)
        Me.SituacaoLabel.Name = "SituacaoLabel"
        Me.SituacaoLabel.Size = New System.Drawing.Size(126, 21)
        Me.SituacaoLabel.TabIndex = 99
        Me.SituacaoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RankValorLabel
        '
        Me.RankValorLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.RankValorLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.RankValorLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RankValorLabel.ForeColor = System.Drawing.Color.Blue
        Me.RankValorLabel.Location = New System.Drawing.Point(607, 400)
        Me.RankValorLabel.Name = "RankValorLabel"
        Me.RankValorLabel.Size = New System.Drawing.Size(23, 19)
        Me.RankValorLabel.TabIndex = 49
        '
        'RankQtdeLabel
        '
        Me.RankQtdeLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.RankQtdeLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.RankQtdeLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RankQtdeLabel.ForeColor = System.Drawing.Color.Blue
        Me.RankQtdeLabel.Location = New System.Drawing.Point(529, 400)
        Me.RankQtdeLabel.Name = "RankQtdeLabel"
        Me.RankQtdeLabel.Size = New System.Drawing.Size(23, 19)
        Me.RankQtdeLabel.TabIndex = 48
        '
        'F8Button
        '
        Me.F8Button.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.F8Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F8Button.Location = New System.Drawing.Point(641, 399)
        Me.F8Button.Name = "F8Button"
        Me.F8Button.Size = New System.Drawing.Size(121, 23)
        Me.F8Button.TabIndex = 42
        Me.F8Button.Text = "F8 - Fornecedores"
        Me.F8Button.UseVisualStyleBackColor = True
        '
        'F6Button
        '
        Me.F6Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.F6Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F6Button.Image = CType(resources.GetObject("F6Button.Image"), System.Drawing.Image)
        Me.F6Button.Location = New System.Drawing.Point(648, 180)
        Me.F6Button.Name = "F6Button"
        Me.F6Button.Size = New System.Drawing.Size(114, 25)
        Me.F6Button.TabIndex = 23
        Me.F6Button.Text = "F6- Alternativo"
        Me.F6Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F6Button.UseVisualStyleBackColor = True
        '
        'F5Button
        '
        Me.F5Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.F5Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F5Button.Image = CType(resources.GetObject("F5Button.Image"), System.Drawing.Image)
        Me.F5Button.Location = New System.Drawing.Point(663, 210)
        Me.F5Button.Name = "F5Button"
        Me.F5Button.Size = New System.Drawing.Size(99, 25)
        Me.F5Button.TabIndex = 26
        Me.F5Button.Text = "F5 - Detalhe"
        Me.F5Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F5Button.UseVisualStyleBackColor = True
        '
        'KitCheckBox
        '
        Me.KitCheckBox.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.KitCheckBox.AutoSize = True
        Me.KitCheckBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KitCheckBox.Location = New System.Drawing.Point(680, 332)
        Me.KitCheckBox.Name = "KitCheckBox"
        Me.KitCheckBox.Size = New System.Drawing.Size(44, 20)
        Me.KitCheckBox.TabIndex = 34
        Me.KitCheckBox.Text = "Kit"
        Me.KitCheckBox.UseVisualStyleBackColor = True
        '
        'FabricanteTextBox
        '
        Me.FabricanteTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FabricanteTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FabricanteTextBox.Location = New System.Drawing.Point(105, 63)
        Me.FabricanteTextBox.MaxLength = 50
        Me.FabricanteTextBox.Name = "FabricanteTextBox"
        Me.FabricanteTextBox.Size = New System.Drawing.Size(357, 22)
        Me.FabricanteTextBox.TabIndex = 2
        '
        'FabricanteLabel
        '
        Me.FabricanteLabel.AutoSize = True
        Me.FabricanteLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FabricanteLabel.Location = New System.Drawing.Point(12, 67)
        Me.FabricanteLabel.Name = "FabricanteLabel"
        Me.FabricanteLabel.Size = New System.Drawing.Size(76, 16)
        Me.FabricanteLabel.TabIndex = 98
        Me.FabricanteLabel.Text = "Fabricante"
        '
        'TecnicaTextBox
        '
        Me.TecnicaTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TecnicaTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TecnicaTextBox.Location = New System.Drawing.Point(105, 151)
        Me.TecnicaTextBox.MaxLength = 50
        Me.TecnicaTextBox.Name = "TecnicaTextBox"
        Me.TecnicaTextBox.Size = New System.Drawing.Size(332, 22)
        Me.TecnicaTextBox.TabIndex = 12
        '
        'TecnicoLabel
        '
        Me.TecnicoLabel.AutoSize = True
        Me.TecnicoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TecnicoLabel.Location = New System.Drawing.Point(12, 154)
        Me.TecnicoLabel.Name = "TecnicoLabel"
        Me.TecnicoLabel.Size = New System.Drawing.Size(57, 16)
        Me.TecnicoLabel.TabIndex = 97
        Me.TecnicoLabel.Text = "Tecnica"
        '
        'LoteButton
        '
        Me.LoteButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LoteButton.Enabled = False
        Me.LoteButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LoteButton.Location = New System.Drawing.Point(701, 364)
        Me.LoteButton.Name = "LoteButton"
        Me.LoteButton.Size = New System.Drawing.Size(61, 23)
        Me.LoteButton.TabIndex = 39
        Me.LoteButton.Text = "Lote"
        Me.LoteButton.UseVisualStyleBackColor = True
        '
        'EndSimNaoLabel
        '
        Me.EndSimNaoLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.EndSimNaoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.EndSimNaoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EndSimNaoLabel.Location = New System.Drawing.Point(401, 399)
        Me.EndSimNaoLabel.Name = "EndSimNaoLabel"
        Me.EndSimNaoLabel.Size = New System.Drawing.Size(23, 21)
        Me.EndSimNaoLabel.TabIndex = 47
        Me.EndSimNaoLabel.Text = "N"
        Me.EndSimNaoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UnidadeComboBox
        '
        Me.UnidadeComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.UnidadeComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.UnidadeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UnidadeComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UnidadeComboBox.FormattingEnabled = True
        Me.UnidadeComboBox.Location = New System.Drawing.Point(601, 92)
        Me.UnidadeComboBox.Name = "UnidadeComboBox"
        Me.UnidadeComboBox.Size = New System.Drawing.Size(161, 24)
        Me.UnidadeComboBox.TabIndex = 7
        '
        'UnidadeLabel
        '
        Me.UnidadeLabel.AutoSize = True
        Me.UnidadeLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UnidadeLabel.Location = New System.Drawing.Point(527, 94)
        Me.UnidadeLabel.Name = "UnidadeLabel"
        Me.UnidadeLabel.Size = New System.Drawing.Size(61, 16)
        Me.UnidadeLabel.TabIndex = 96
        Me.UnidadeLabel.Text = "Unidade"
        '
        'GrupoComboBox
        '
        Me.GrupoComboBox.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.GrupoComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.GrupoComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.GrupoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GrupoComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrupoComboBox.FormattingEnabled = True
        Me.GrupoComboBox.Location = New System.Drawing.Point(105, 120)
        Me.GrupoComboBox.Name = "GrupoComboBox"
        Me.GrupoComboBox.Size = New System.Drawing.Size(156, 24)
        Me.GrupoComboBox.TabIndex = 8
        '
        'GrupoLabel
        '
        Me.GrupoLabel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.GrupoLabel.AutoSize = True
        Me.GrupoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrupoLabel.Location = New System.Drawing.Point(12, 126)
        Me.GrupoLabel.Name = "GrupoLabel"
        Me.GrupoLabel.Size = New System.Drawing.Size(47, 16)
        Me.GrupoLabel.TabIndex = 95
        Me.GrupoLabel.Text = "Grupo"
        '
        'EtiquetaComboBox
        '
        Me.EtiquetaComboBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.EtiquetaComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.EtiquetaComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.EtiquetaComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.EtiquetaComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EtiquetaComboBox.FormattingEnabled = True
        Me.EtiquetaComboBox.Location = New System.Drawing.Point(81, 398)
        Me.EtiquetaComboBox.Name = "EtiquetaComboBox"
        Me.EtiquetaComboBox.Size = New System.Drawing.Size(99, 24)
        Me.EtiquetaComboBox.TabIndex = 40
        '
        'EtiquetaLabel
        '
        Me.EtiquetaLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.EtiquetaLabel.AutoSize = True
        Me.EtiquetaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EtiquetaLabel.Location = New System.Drawing.Point(12, 401)
        Me.EtiquetaLabel.Name = "EtiquetaLabel"
        Me.EtiquetaLabel.Size = New System.Drawing.Size(60, 16)
        Me.EtiquetaLabel.TabIndex = 94
        Me.EtiquetaLabel.Text = "Etiqueta"
        '
        'EnderecoComboBox
        '
        Me.EnderecoComboBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.EnderecoComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.EnderecoComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.EnderecoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.EnderecoComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EnderecoComboBox.FormattingEnabled = True
        Me.EnderecoComboBox.Location = New System.Drawing.Point(270, 398)
        Me.EnderecoComboBox.Name = "EnderecoComboBox"
        Me.EnderecoComboBox.Size = New System.Drawing.Size(121, 24)
        Me.EnderecoComboBox.TabIndex = 41
        '
        'EnderecoLabel
        '
        Me.EnderecoLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.EnderecoLabel.AutoSize = True
        Me.EnderecoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EnderecoLabel.Location = New System.Drawing.Point(192, 401)
        Me.EnderecoLabel.Name = "EnderecoLabel"
        Me.EnderecoLabel.Size = New System.Drawing.Size(68, 16)
        Me.EnderecoLabel.TabIndex = 81
        Me.EnderecoLabel.Text = "Endereço"
        '
        'TipoComboBox
        '
        Me.TipoComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TipoComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.TipoComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.TipoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TipoComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TipoComboBox.FormattingEnabled = True
        Me.TipoComboBox.Location = New System.Drawing.Point(338, 121)
        Me.TipoComboBox.Name = "TipoComboBox"
        Me.TipoComboBox.Size = New System.Drawing.Size(156, 24)
        Me.TipoComboBox.TabIndex = 9
        '
        'TipoLabel
        '
        Me.TipoLabel.AllowDrop = True
        Me.TipoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TipoLabel.AutoSize = True
        Me.TipoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TipoLabel.Location = New System.Drawing.Point(264, 126)
        Me.TipoLabel.Name = "TipoLabel"
        Me.TipoLabel.Size = New System.Drawing.Size(36, 16)
        Me.TipoLabel.TabIndex = 93
        Me.TipoLabel.Text = "Tipo"
        '
        'Atributo2ComboBox
        '
        Me.Atributo2ComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Atributo2ComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.Atributo2ComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.Atributo2ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Atributo2ComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Atributo2ComboBox.FormattingEnabled = True
        Me.Atributo2ComboBox.Location = New System.Drawing.Point(338, 91)
        Me.Atributo2ComboBox.Name = "Atributo2ComboBox"
        Me.Atributo2ComboBox.Size = New System.Drawing.Size(156, 24)
        Me.Atributo2ComboBox.TabIndex = 6
        '
        'Atributo2Label
        '
        Me.Atributo2Label.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Atributo2Label.AutoSize = True
        Me.Atributo2Label.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Atributo2Label.Location = New System.Drawing.Point(264, 94)
        Me.Atributo2Label.Name = "Atributo2Label"
        Me.Atributo2Label.Size = New System.Drawing.Size(69, 16)
        Me.Atributo2Label.TabIndex = 92
        Me.Atributo2Label.Text = "Atributo 2"
        '
        'Atributo1ComboBox
        '
        Me.Atributo1ComboBox.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Atributo1ComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.Atributo1ComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.Atributo1ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Atributo1ComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Atributo1ComboBox.FormattingEnabled = True
        Me.Atributo1ComboBox.Location = New System.Drawing.Point(105, 90)
        Me.Atributo1ComboBox.Name = "Atributo1ComboBox"
        Me.Atributo1ComboBox.Size = New System.Drawing.Size(156, 24)
        Me.Atributo1ComboBox.TabIndex = 5
        '
        'Atributo1Label
        '
        Me.Atributo1Label.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Atributo1Label.AutoSize = True
        Me.Atributo1Label.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Atributo1Label.Location = New System.Drawing.Point(12, 94)
        Me.Atributo1Label.Name = "Atributo1Label"
        Me.Atributo1Label.Size = New System.Drawing.Size(69, 16)
        Me.Atributo1Label.TabIndex = 91
        Me.Atributo1Label.Text = "Atributo 1"
        '
        'LinhaComboBox
        '
        Me.LinhaComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.LinhaComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.LinhaComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LinhaComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinhaComboBox.FormattingEnabled = True
        Me.LinhaComboBox.Location = New System.Drawing.Point(600, 63)
        Me.LinhaComboBox.Name = "LinhaComboBox"
        Me.LinhaComboBox.Size = New System.Drawing.Size(162, 24)
        Me.LinhaComboBox.TabIndex = 4
        '
        'LinhaLabel
        '
        Me.LinhaLabel.AllowDrop = True
        Me.LinhaLabel.AutoSize = True
        Me.LinhaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinhaLabel.Location = New System.Drawing.Point(544, 66)
        Me.LinhaLabel.Name = "LinhaLabel"
        Me.LinhaLabel.Size = New System.Drawing.Size(44, 16)
        Me.LinhaLabel.TabIndex = 90
        Me.LinhaLabel.Text = "Linha"
        '
        'Label12
        '
        Me.Label12.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(673, 366)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(18, 16)
        Me.Label12.TabIndex = 89
        Me.Label12.Text = "%"
        '
        'MaximoTextBox
        '
        Me.MaximoTextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.MaximoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximoTextBox.Location = New System.Drawing.Point(604, 363)
        Me.MaximoTextBox.MaxLength = 5
        Me.MaximoTextBox.Name = "MaximoTextBox"
        Me.MaximoTextBox.Size = New System.Drawing.Size(62, 22)
        Me.MaximoTextBox.TabIndex = 38
        Me.MaximoTextBox.Text = "0,00"
        Me.MaximoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'MaximoLabel
        '
        Me.MaximoLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.MaximoLabel.AutoSize = True
        Me.MaximoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximoLabel.Location = New System.Drawing.Point(540, 366)
        Me.MaximoLabel.Name = "MaximoLabel"
        Me.MaximoLabel.Size = New System.Drawing.Size(59, 16)
        Me.MaximoLabel.TabIndex = 88
        Me.MaximoLabel.Text = "Máximo"
        '
        'ValidoLabel
        '
        Me.ValidoLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ValidoLabel.AutoSize = True
        Me.ValidoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ValidoLabel.Location = New System.Drawing.Point(382, 366)
        Me.ValidoLabel.Name = "ValidoLabel"
        Me.ValidoLabel.Size = New System.Drawing.Size(73, 16)
        Me.ValidoLabel.TabIndex = 87
        Me.ValidoLabel.Text = "Válido até"
        '
        'ValorDescontoTextBox
        '
        Me.ValorDescontoTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ValorDescontoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ValorDescontoTextBox.Location = New System.Drawing.Point(275, 363)
        Me.ValorDescontoTextBox.MaxLength = 8
        Me.ValorDescontoTextBox.Name = "ValorDescontoTextBox"
        Me.ValorDescontoTextBox.Size = New System.Drawing.Size(95, 22)
        Me.ValorDescontoTextBox.TabIndex = 36
        Me.ValorDescontoTextBox.Text = "0,00"
        Me.ValorDescontoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label11
        '
        Me.Label11.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(252, 366)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(15, 16)
        Me.Label11.TabIndex = 86
        Me.Label11.Text = "$"
        '
        'VdescontoLabel
        '
        Me.VdescontoLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.VdescontoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VdescontoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VdescontoLabel.Location = New System.Drawing.Point(178, 365)
        Me.VdescontoLabel.Name = "VdescontoLabel"
        Me.VdescontoLabel.Size = New System.Drawing.Size(65, 19)
        Me.VdescontoLabel.TabIndex = 40
        Me.VdescontoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(151, 366)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(18, 16)
        Me.Label10.TabIndex = 85
        Me.Label10.Text = "%"
        '
        'MaxSimNaoLabel
        '
        Me.MaxSimNaoLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.MaxSimNaoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.MaxSimNaoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaxSimNaoLabel.Location = New System.Drawing.Point(489, 328)
        Me.MaxSimNaoLabel.Name = "MaxSimNaoLabel"
        Me.MaxSimNaoLabel.Size = New System.Drawing.Size(18, 19)
        Me.MaxSimNaoLabel.TabIndex = 35
        Me.MaxSimNaoLabel.Text = "N"
        '
        'DescontoTextBox
        '
        Me.DescontoTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DescontoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescontoTextBox.Location = New System.Drawing.Point(90, 363)
        Me.DescontoTextBox.MaxLength = 5
        Me.DescontoTextBox.Name = "DescontoTextBox"
        Me.DescontoTextBox.Size = New System.Drawing.Size(53, 22)
        Me.DescontoTextBox.TabIndex = 35
        Me.DescontoTextBox.Text = "0,00"
        Me.DescontoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DescontoLabel
        '
        Me.DescontoLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DescontoLabel.AutoSize = True
        Me.DescontoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescontoLabel.Location = New System.Drawing.Point(12, 366)
        Me.DescontoLabel.Name = "DescontoLabel"
        Me.DescontoLabel.Size = New System.Drawing.Size(66, 16)
        Me.DescontoLabel.TabIndex = 84
        Me.DescontoLabel.Text = "Desconto"
        '
        'AtivaButton
        '
        Me.AtivaButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.AtivaButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.AtivaButton.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.AtivaButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.AtivaButton.Image = CType(resources.GetObject("AtivaButton.Image"), System.Drawing.Image)
        Me.AtivaButton.Location = New System.Drawing.Point(154, 468)
        Me.AtivaButton.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.AtivaButton.Name = "AtivaButton"
        Me.AtivaButton.Size = New System.Drawing.Size(65, 38)
        Me.AtivaButton.TabIndex = 49
        Me.AtivaButton.UseVisualStyleBackColor = True
        '
        'F11Button
        '
        Me.F11Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F11Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F11Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F11Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F11Button.Image = CType(resources.GetObject("F11Button.Image"), System.Drawing.Image)
        Me.F11Button.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.F11Button.Location = New System.Drawing.Point(604, 468)
        Me.F11Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F11Button.Name = "F11Button"
        Me.F11Button.Size = New System.Drawing.Size(65, 38)
        Me.F11Button.TabIndex = 55
        Me.F11Button.Text = "F11"
        Me.F11Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F11Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F11Button.UseVisualStyleBackColor = True
        '
        'F12Button
        '
        Me.F12Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F12Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F12Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(675, 468)
        Me.F12Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(65, 38)
        Me.F12Button.TabIndex = 56
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F9Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F9Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(445, 468)
        Me.F9Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 38)
        Me.F9Button.TabIndex = 53
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F4Button
        '
        Me.F4Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F4Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F4Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F4Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F4Button.Image = CType(resources.GetObject("F4Button.Image"), System.Drawing.Image)
        Me.F4Button.Location = New System.Drawing.Point(293, 468)
        Me.F4Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F4Button.Name = "F4Button"
        Me.F4Button.Size = New System.Drawing.Size(65, 38)
        Me.F4Button.TabIndex = 51
        Me.F4Button.Text = "F4"
        Me.F4Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F4Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F4Button.UseVisualStyleBackColor = True
        '
        'ExcluirButton
        '
        Me.ExcluirButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ExcluirButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ExcluirButton.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.ExcluirButton.Image = CType(resources.GetObject("ExcluirButton.Image"), System.Drawing.Image)
        Me.ExcluirButton.Location = New System.Drawing.Point(17, 468)
        Me.ExcluirButton.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.ExcluirButton.Name = "ExcluirButton"
        Me.ExcluirButton.Size = New System.Drawing.Size(65, 38)
        Me.ExcluirButton.TabIndex = 47
        Me.ExcluirButton.UseVisualStyleBackColor = True
        '
        'CancelarButton
        '
        Me.CancelarButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.CancelarButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.CancelarButton.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.CancelarButton.Image = CType(resources.GetObject("CancelarButton.Image"), System.Drawing.Image)
        Me.CancelarButton.Location = New System.Drawing.Point(85, 468)
        Me.CancelarButton.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.CancelarButton.Name = "CancelarButton"
        Me.CancelarButton.Size = New System.Drawing.Size(65, 38)
        Me.CancelarButton.TabIndex = 48
        Me.CancelarButton.UseVisualStyleBackColor = True
        '
        'F7Button
        '
        Me.F7Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F7Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F7Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F7Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F7Button.Image = CType(resources.GetObject("F7Button.Image"), System.Drawing.Image)
        Me.F7Button.Location = New System.Drawing.Point(362, 468)
        Me.F7Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F7Button.Name = "F7Button"
        Me.F7Button.Size = New System.Drawing.Size(75, 38)
        Me.F7Button.TabIndex = 52
        Me.F7Button.Text = "F7"
        Me.F7Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F7Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F7Button.UseVisualStyleBackColor = True
        '
        'F3Button
        '
        Me.F3Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F3Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F3Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F3Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F3Button.Image = CType(resources.GetObject("F3Button.Image"), System.Drawing.Image)
        Me.F3Button.Location = New System.Drawing.Point(224, 468)
        Me.F3Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F3Button.Name = "F3Button"
        Me.F3Button.Size = New System.Drawing.Size(65, 38)
        Me.F3Button.TabIndex = 50
        Me.F3Button.Text = "F3"
        Me.F3Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F3Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F3Button.UseVisualStyleBackColor = True
        '
        'DataAtualLabel
        '
        Me.DataAtualLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.DataAtualLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DataAtualLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataAtualLabel.Location = New System.Drawing.Point(313, 283)
        Me.DataAtualLabel.Name = "DataAtualLabel"
        Me.DataAtualLabel.Size = New System.Drawing.Size(74, 18)
        Me.DataAtualLabel.TabIndex = 28
        Me.DataAtualLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PrecoVendaTextBox
        '
        Me.PrecoVendaTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PrecoVendaTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrecoVendaTextBox.Location = New System.Drawing.Point(373, 326)
        Me.PrecoVendaTextBox.MaxLength = 10
        Me.PrecoVendaTextBox.Name = "PrecoVendaTextBox"
        Me.PrecoVendaTextBox.Size = New System.Drawing.Size(105, 22)
        Me.PrecoVendaTextBox.TabIndex = 30
        Me.PrecoVendaTextBox.Text = "0,00"
        Me.PrecoVendaTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'MargemTextBox
        '
        Me.MargemTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.MargemTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MargemTextBox.Location = New System.Drawing.Point(276, 326)
        Me.MargemTextBox.MaxLength = 8
        Me.MargemTextBox.Name = "MargemTextBox"
        Me.MargemTextBox.Size = New System.Drawing.Size(80, 22)
        Me.MargemTextBox.TabIndex = 29
        Me.MargemTextBox.Text = "100,0000"
        Me.MargemTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'EmbalagemTextBox
        '
        Me.EmbalagemTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.EmbalagemTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EmbalagemTextBox.Location = New System.Drawing.Point(177, 326)
        Me.EmbalagemTextBox.MaxLength = 8
        Me.EmbalagemTextBox.Name = "EmbalagemTextBox"
        Me.EmbalagemTextBox.Size = New System.Drawing.Size(80, 22)
        Me.EmbalagemTextBox.TabIndex = 28
        Me.EmbalagemTextBox.Text = "1,000"
        Me.EmbalagemTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PrecocompraTextBox
        '
        Me.PrecocompraTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PrecocompraTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrecocompraTextBox.Location = New System.Drawing.Point(15, 326)
        Me.PrecocompraTextBox.MaxLength = 10
        Me.PrecocompraTextBox.Name = "PrecocompraTextBox"
        Me.PrecocompraTextBox.Size = New System.Drawing.Size(105, 22)
        Me.PrecocompraTextBox.TabIndex = 27
        Me.PrecocompraTextBox.Text = "0,00"
        Me.PrecocompraTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataLabel
        '
        Me.DataLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.DataLabel.AutoSize = True
        Me.DataLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataLabel.ForeColor = System.Drawing.Color.Blue
        Me.DataLabel.Location = New System.Drawing.Point(230, 284)
        Me.DataLabel.Name = "DataLabel"
        Me.DataLabel.Size = New System.Drawing.Size(74, 16)
        Me.DataLabel.TabIndex = 80
        Me.DataLabel.Text = "Data Atual"
        '
        'PrecoVendaLabel
        '
        Me.PrecoVendaLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PrecoVendaLabel.AutoSize = True
        Me.PrecoVendaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrecoVendaLabel.ForeColor = System.Drawing.Color.Blue
        Me.PrecoVendaLabel.Location = New System.Drawing.Point(372, 304)
        Me.PrecoVendaLabel.Name = "PrecoVendaLabel"
        Me.PrecoVendaLabel.Size = New System.Drawing.Size(48, 16)
        Me.PrecoVendaLabel.TabIndex = 79
        Me.PrecoVendaLabel.Text = "Venda"
        '
        'MargemLabel
        '
        Me.MargemLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.MargemLabel.AutoSize = True
        Me.MargemLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MargemLabel.ForeColor = System.Drawing.Color.Black
        Me.MargemLabel.Location = New System.Drawing.Point(275, 305)
        Me.MargemLabel.Name = "MargemLabel"
        Me.MargemLabel.Size = New System.Drawing.Size(60, 16)
        Me.MargemLabel.TabIndex = 78
        Me.MargemLabel.Text = "Margem"
        '
        'EmbalagemLabel
        '
        Me.EmbalagemLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.EmbalagemLabel.AutoSize = True
        Me.EmbalagemLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EmbalagemLabel.Location = New System.Drawing.Point(174, 305)
        Me.EmbalagemLabel.Name = "EmbalagemLabel"
        Me.EmbalagemLabel.Size = New System.Drawing.Size(84, 16)
        Me.EmbalagemLabel.TabIndex = 77
        Me.EmbalagemLabel.Text = "Embalagem"
        '
        'PrecocompraLabel
        '
        Me.PrecocompraLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PrecocompraLabel.AutoSize = True
        Me.PrecocompraLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrecocompraLabel.ForeColor = System.Drawing.Color.Blue
        Me.PrecocompraLabel.Location = New System.Drawing.Point(12, 305)
        Me.PrecocompraLabel.Name = "PrecocompraLabel"
        Me.PrecocompraLabel.Size = New System.Drawing.Size(58, 16)
        Me.PrecocompraLabel.TabIndex = 76
        Me.PrecocompraLabel.Text = "Compra"
        '
        'DescricaoTextBox
        '
        Me.DescricaoTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescricaoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescricaoTextBox.Location = New System.Drawing.Point(338, 38)
        Me.DescricaoTextBox.MaxLength = 30
        Me.DescricaoTextBox.Name = "DescricaoTextBox"
        Me.DescricaoTextBox.Size = New System.Drawing.Size(424, 22)
        Me.DescricaoTextBox.TabIndex = 1
        '
        'CodigoTextBox
        '
        Me.CodigoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CodigoTextBox.Location = New System.Drawing.Point(105, 37)
        Me.CodigoTextBox.MaxLength = 14
        Me.CodigoTextBox.Name = "CodigoTextBox"
        Me.CodigoTextBox.Size = New System.Drawing.Size(147, 22)
        Me.CodigoTextBox.TabIndex = 0
        Me.CodigoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'DescricaoLabel
        '
        Me.DescricaoLabel.AutoSize = True
        Me.DescricaoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescricaoLabel.Location = New System.Drawing.Point(264, 41)
        Me.DescricaoLabel.Name = "DescricaoLabel"
        Me.DescricaoLabel.Size = New System.Drawing.Size(70, 16)
        Me.DescricaoLabel.TabIndex = 75
        Me.DescricaoLabel.Text = "Descrição"
        '
        'CodigoLabel
        '
        Me.CodigoLabel.AutoSize = True
        Me.CodigoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CodigoLabel.Location = New System.Drawing.Point(12, 40)
        Me.CodigoLabel.Name = "CodigoLabel"
        Me.CodigoLabel.Size = New System.Drawing.Size(53, 16)
        Me.CodigoLabel.TabIndex = 74
        Me.CodigoLabel.Text = "Código"
        '
        'Label9
        '
        Me.Label9.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label9.Location = New System.Drawing.Point(9, 462)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(760, 2)
        Me.Label9.TabIndex = 73
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.Location = New System.Drawing.Point(10, 428)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(759, 2)
        Me.Label8.TabIndex = 72
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(7, 391)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(759, 2)
        Me.Label7.TabIndex = 71
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(8, 356)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(759, 2)
        Me.Label6.TabIndex = 70
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(8, 239)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(759, 2)
        Me.Label5.TabIndex = 69
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(768, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 506)
        Me.Label4.TabIndex = 68
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(7, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(2, 505)
        Me.Label3.TabIndex = 67
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(9, 511)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(762, 2)
        Me.Label2.TabIndex = 66
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(7, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(764, 2)
        Me.Label1.TabIndex = 65
        '
        'FiscalTabPage
        '
        Me.FiscalTabPage.BackColor = System.Drawing.SystemColors.Control
        Me.FiscalTabPage.Controls.Add(Me.CestTextBox)
        Me.FiscalTabPage.Controls.Add(Me.Label35)
        Me.FiscalTabPage.Controls.Add(Me.ProdFiscalLabel)
        Me.FiscalTabPage.Controls.Add(Me.InfoLabel)
        Me.FiscalTabPage.Controls.Add(Me.Label39)
        Me.FiscalTabPage.Controls.Add(Me.Label40)
        Me.FiscalTabPage.Controls.Add(Me.Label41)
        Me.FiscalTabPage.Controls.Add(Me.InterTextBox)
        Me.FiscalTabPage.Controls.Add(Me.Label42)
        Me.FiscalTabPage.Controls.Add(Me.EstadualTextBox)
        Me.FiscalTabPage.Controls.Add(Me.PisTextBox)
        Me.FiscalTabPage.Controls.Add(Me.CofinsTextBox)
        Me.FiscalTabPage.Controls.Add(Me.SitTextBox)
        Me.FiscalTabPage.Controls.Add(Me.MvaTextBox)
        Me.FiscalTabPage.Controls.Add(Me.TribTextBox)
        Me.FiscalTabPage.Controls.Add(Me.CfopTextBox)
        Me.FiscalTabPage.Controls.Add(Me.Label38)
        Me.FiscalTabPage.Controls.Add(Me.OrigemTextBox)
        Me.FiscalTabPage.Controls.Add(Me.OperacaoComboBox)
        Me.FiscalTabPage.Controls.Add(Me.Label37)
        Me.FiscalTabPage.Controls.Add(Me.Label36)
        Me.FiscalTabPage.Controls.Add(Me.PerPisTextBox)
        Me.FiscalTabPage.Controls.Add(Me.Label29)
        Me.FiscalTabPage.Controls.Add(Me.PerCofinsTextBox)
        Me.FiscalTabPage.Controls.Add(Me.F10ProdButton)
        Me.FiscalTabPage.Controls.Add(Me.Label28)
        Me.FiscalTabPage.Controls.Add(Me.Label27)
        Me.FiscalTabPage.Controls.Add(Me.Label26)
        Me.FiscalTabPage.Controls.Add(Me.Label25)
        Me.FiscalTabPage.Controls.Add(Me.Label24)
        Me.FiscalTabPage.Controls.Add(Me.Label23)
        Me.FiscalTabPage.Controls.Add(Me.SituacaoTextBox)
        Me.FiscalTabPage.Controls.Add(Me.Label22)
        Me.FiscalTabPage.Controls.Add(Me.Label21)
        Me.FiscalTabPage.Controls.Add(Me.Label20)
        Me.FiscalTabPage.Controls.Add(Me.Label19)
        Me.FiscalTabPage.Controls.Add(Me.Label18)
        Me.FiscalTabPage.Controls.Add(Me.ClassificacaoTextBox)
        Me.FiscalTabPage.Controls.Add(Me.Label15)
        Me.FiscalTabPage.Controls.Add(Me.IpiTextBox)
        Me.FiscalTabPage.Controls.Add(Me.IpiLabel)
        Me.FiscalTabPage.Controls.Add(Me.ClassificacaoLabel)
        Me.FiscalTabPage.Controls.Add(Me.SituaçãoLabel)
        Me.FiscalTabPage.Controls.Add(Me.Label13)
        Me.FiscalTabPage.Controls.Add(Me.TributacaoTextBox)
        Me.FiscalTabPage.Controls.Add(Me.TributaçãoLabel)
        Me.FiscalTabPage.Location = New System.Drawing.Point(4, 28)
        Me.FiscalTabPage.Name = "FiscalTabPage"
        Me.FiscalTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.FiscalTabPage.Size = New System.Drawing.Size(778, 521)
        Me.FiscalTabPage.TabIndex = 1
        Me.FiscalTabPage.Text = "Dados Fiscais"
        '
        'CestTextBox
        '
        Me.CestTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CestTextBox.Location = New System.Drawing.Point(183, 61)
        Me.CestTextBox.MaxLength = 10
        Me.CestTextBox.Name = "CestTextBox"
        Me.CestTextBox.Size = New System.Drawing.Size(77, 22)
        Me.CestTextBox.TabIndex = 1
        Me.CestTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.Location = New System.Drawing.Point(142, 64)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(35, 16)
        Me.Label35.TabIndex = 45
        Me.Label35.Text = "Cest"
        '
        'ProdFiscalLabel
        '
        Me.ProdFiscalLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProdFiscalLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ProdFiscalLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ProdFiscalLabel.Location = New System.Drawing.Point(13, 19)
        Me.ProdFiscalLabel.Name = "ProdFiscalLabel"
        Me.ProdFiscalLabel.Size = New System.Drawing.Size(748, 28)
        Me.ProdFiscalLabel.TabIndex = 44
        Me.ProdFiscalLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'InfoLabel
        '
        Me.InfoLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InfoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.InfoLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InfoLabel.ForeColor = System.Drawing.Color.Red
        Me.InfoLabel.Location = New System.Drawing.Point(13, 425)
        Me.InfoLabel.Name = "InfoLabel"
        Me.InfoLabel.Size = New System.Drawing.Size(747, 19)
        Me.InfoLabel.TabIndex = 43
        Me.InfoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label39
        '
        Me.Label39.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label39.AutoSize = True
        Me.Label39.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.Location = New System.Drawing.Point(662, 175)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(95, 16)
        Me.Label39.TabIndex = 42
        Me.Label39.Text = "Inter Estadual"
        '
        'Label40
        '
        Me.Label40.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label40.AutoSize = True
        Me.Label40.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.Location = New System.Drawing.Point(591, 175)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(62, 16)
        Me.Label40.TabIndex = 41
        Me.Label40.Text = "Estadual"
        '
        'Label41
        '
        Me.Label41.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label41.AutoSize = True
        Me.Label41.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.Location = New System.Drawing.Point(736, 196)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(18, 16)
        Me.Label41.TabIndex = 40
        Me.Label41.Text = "%"
        '
        'InterTextBox
        '
        Me.InterTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.InterTextBox.Enabled = False
        Me.InterTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InterTextBox.Location = New System.Drawing.Point(679, 194)
        Me.InterTextBox.MaxLength = 5
        Me.InterTextBox.Name = "InterTextBox"
        Me.InterTextBox.Size = New System.Drawing.Size(53, 22)
        Me.InterTextBox.TabIndex = 10
        Me.InterTextBox.Text = "0,00"
        Me.InterTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label42
        '
        Me.Label42.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label42.AutoSize = True
        Me.Label42.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label42.Location = New System.Drawing.Point(649, 198)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(18, 16)
        Me.Label42.TabIndex = 7
        Me.Label42.Text = "%"
        '
        'EstadualTextBox
        '
        Me.EstadualTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.EstadualTextBox.Enabled = False
        Me.EstadualTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EstadualTextBox.Location = New System.Drawing.Point(590, 195)
        Me.EstadualTextBox.MaxLength = 5
        Me.EstadualTextBox.Name = "EstadualTextBox"
        Me.EstadualTextBox.Size = New System.Drawing.Size(53, 22)
        Me.EstadualTextBox.TabIndex = 9
        Me.EstadualTextBox.Text = "0,00"
        Me.EstadualTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'PisTextBox
        '
        Me.PisTextBox.Enabled = False
        Me.PisTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PisTextBox.Location = New System.Drawing.Point(452, 361)
        Me.PisTextBox.MaxLength = 14
        Me.PisTextBox.Name = "PisTextBox"
        Me.PisTextBox.Size = New System.Drawing.Size(58, 22)
        Me.PisTextBox.TabIndex = 16
        Me.PisTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CofinsTextBox
        '
        Me.CofinsTextBox.Enabled = False
        Me.CofinsTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CofinsTextBox.Location = New System.Drawing.Point(130, 364)
        Me.CofinsTextBox.MaxLength = 14
        Me.CofinsTextBox.Name = "CofinsTextBox"
        Me.CofinsTextBox.Size = New System.Drawing.Size(58, 22)
        Me.CofinsTextBox.TabIndex = 14
        Me.CofinsTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'SitTextBox
        '
        Me.SitTextBox.Enabled = False
        Me.SitTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SitTextBox.Location = New System.Drawing.Point(130, 282)
        Me.SitTextBox.MaxLength = 14
        Me.SitTextBox.Name = "SitTextBox"
        Me.SitTextBox.Size = New System.Drawing.Size(313, 22)
        Me.SitTextBox.TabIndex = 11
        '
        'MvaTextBox
        '
        Me.MvaTextBox.Enabled = False
        Me.MvaTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MvaTextBox.Location = New System.Drawing.Point(482, 195)
        Me.MvaTextBox.MaxLength = 14
        Me.MvaTextBox.Name = "MvaTextBox"
        Me.MvaTextBox.Size = New System.Drawing.Size(101, 22)
        Me.MvaTextBox.TabIndex = 8
        Me.MvaTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TribTextBox
        '
        Me.TribTextBox.Enabled = False
        Me.TribTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TribTextBox.Location = New System.Drawing.Point(130, 198)
        Me.TribTextBox.MaxLength = 14
        Me.TribTextBox.Name = "TribTextBox"
        Me.TribTextBox.Size = New System.Drawing.Size(218, 22)
        Me.TribTextBox.TabIndex = 5
        '
        'CfopTextBox
        '
        Me.CfopTextBox.Enabled = False
        Me.CfopTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CfopTextBox.Location = New System.Drawing.Point(621, 129)
        Me.CfopTextBox.MaxLength = 14
        Me.CfopTextBox.Name = "CfopTextBox"
        Me.CfopTextBox.Size = New System.Drawing.Size(131, 22)
        Me.CfopTextBox.TabIndex = 4
        Me.CfopTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label38
        '
        Me.Label38.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label38.AutoSize = True
        Me.Label38.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.Location = New System.Drawing.Point(572, 132)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(37, 16)
        Me.Label38.TabIndex = 39
        Me.Label38.Text = "Cfop"
        '
        'OrigemTextBox
        '
        Me.OrigemTextBox.Enabled = False
        Me.OrigemTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OrigemTextBox.Location = New System.Drawing.Point(130, 129)
        Me.OrigemTextBox.MaxLength = 14
        Me.OrigemTextBox.Name = "OrigemTextBox"
        Me.OrigemTextBox.Size = New System.Drawing.Size(428, 22)
        Me.OrigemTextBox.TabIndex = 3
        Me.OrigemTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'OperacaoComboBox
        '
        Me.OperacaoComboBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OperacaoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OperacaoComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OperacaoComboBox.FormattingEnabled = True
        Me.OperacaoComboBox.Location = New System.Drawing.Point(521, 61)
        Me.OperacaoComboBox.Name = "OperacaoComboBox"
        Me.OperacaoComboBox.Size = New System.Drawing.Size(238, 24)
        Me.OperacaoComboBox.TabIndex = 2
        '
        'Label37
        '
        Me.Label37.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label37.AutoSize = True
        Me.Label37.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.Location = New System.Drawing.Point(392, 65)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(123, 16)
        Me.Label37.TabIndex = 38
        Me.Label37.Text = "Operações Fiscais"
        '
        'Label36
        '
        Me.Label36.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label36.AutoSize = True
        Me.Label36.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.Location = New System.Drawing.Point(584, 361)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(18, 16)
        Me.Label36.TabIndex = 37
        Me.Label36.Text = "%"
        '
        'PerPisTextBox
        '
        Me.PerPisTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PerPisTextBox.Enabled = False
        Me.PerPisTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PerPisTextBox.Location = New System.Drawing.Point(525, 361)
        Me.PerPisTextBox.MaxLength = 5
        Me.PerPisTextBox.Name = "PerPisTextBox"
        Me.PerPisTextBox.Size = New System.Drawing.Size(53, 22)
        Me.PerPisTextBox.TabIndex = 17
        Me.PerPisTextBox.Text = "0,00"
        Me.PerPisTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label29
        '
        Me.Label29.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Location = New System.Drawing.Point(253, 364)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(18, 16)
        Me.Label29.TabIndex = 36
        Me.Label29.Text = "%"
        '
        'PerCofinsTextBox
        '
        Me.PerCofinsTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PerCofinsTextBox.Enabled = False
        Me.PerCofinsTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PerCofinsTextBox.Location = New System.Drawing.Point(194, 364)
        Me.PerCofinsTextBox.MaxLength = 5
        Me.PerCofinsTextBox.Name = "PerCofinsTextBox"
        Me.PerCofinsTextBox.Size = New System.Drawing.Size(53, 22)
        Me.PerCofinsTextBox.TabIndex = 15
        Me.PerCofinsTextBox.Text = "0,00"
        Me.PerCofinsTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'F10ProdButton
        '
        Me.F10ProdButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F10ProdButton.Location = New System.Drawing.Point(324, 466)
        Me.F10ProdButton.Name = "F10ProdButton"
        Me.F10ProdButton.Size = New System.Drawing.Size(98, 31)
        Me.F10ProdButton.TabIndex = 18
        Me.F10ProdButton.Text = "F10 - Produto"
        Me.F10ProdButton.UseVisualStyleBackColor = True
        '
        'Label28
        '
        Me.Label28.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label28.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label28.Location = New System.Drawing.Point(7, 91)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(761, 2)
        Me.Label28.TabIndex = 35
        '
        'Label27
        '
        Me.Label27.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label27.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label27.Location = New System.Drawing.Point(8, 449)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(761, 2)
        Me.Label27.TabIndex = 34
        '
        'Label26
        '
        Me.Label26.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(57, 132)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(55, 16)
        Me.Label26.TabIndex = 33
        Me.Label26.Text = "Origem"
        '
        'Label25
        '
        Me.Label25.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(55, 364)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(57, 16)
        Me.Label25.TabIndex = 32
        Me.Label25.Text = "COFINS"
        '
        'Label24
        '
        Me.Label24.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(400, 361)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(30, 16)
        Me.Label24.TabIndex = 31
        Me.Label24.Text = "PIS"
        '
        'Label23
        '
        Me.Label23.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(506, 285)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(18, 16)
        Me.Label23.TabIndex = 30
        Me.Label23.Text = "%"
        '
        'SituacaoTextBox
        '
        Me.SituacaoTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.SituacaoTextBox.Enabled = False
        Me.SituacaoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SituacaoTextBox.Location = New System.Drawing.Point(450, 282)
        Me.SituacaoTextBox.MaxLength = 5
        Me.SituacaoTextBox.Name = "SituacaoTextBox"
        Me.SituacaoTextBox.Size = New System.Drawing.Size(53, 22)
        Me.SituacaoTextBox.TabIndex = 12
        Me.SituacaoTextBox.Text = "0,00"
        Me.SituacaoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label22
        '
        Me.Label22.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label22.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label22.Location = New System.Drawing.Point(767, 7)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(2, 507)
        Me.Label22.TabIndex = 29
        '
        'Label21
        '
        Me.Label21.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label21.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label21.Location = New System.Drawing.Point(7, 7)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(2, 507)
        Me.Label21.TabIndex = 28
        '
        'Label20
        '
        Me.Label20.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label20.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label20.Location = New System.Drawing.Point(7, 512)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(761, 2)
        Me.Label20.TabIndex = 27
        '
        'Label19
        '
        Me.Label19.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label19.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label19.Location = New System.Drawing.Point(9, 7)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(761, 2)
        Me.Label19.TabIndex = 26
        '
        'Label18
        '
        Me.Label18.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(441, 199)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(34, 16)
        Me.Label18.TabIndex = 25
        Me.Label18.Text = "Mva"
        '
        'ClassificacaoTextBox
        '
        Me.ClassificacaoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ClassificacaoTextBox.Location = New System.Drawing.Point(58, 61)
        Me.ClassificacaoTextBox.MaxLength = 14
        Me.ClassificacaoTextBox.Name = "ClassificacaoTextBox"
        Me.ClassificacaoTextBox.Size = New System.Drawing.Size(77, 22)
        Me.ClassificacaoTextBox.TabIndex = 0
        Me.ClassificacaoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label15
        '
        Me.Label15.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(731, 283)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(18, 16)
        Me.Label15.TabIndex = 24
        Me.Label15.Text = "%"
        '
        'IpiTextBox
        '
        Me.IpiTextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.IpiTextBox.Enabled = False
        Me.IpiTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IpiTextBox.Location = New System.Drawing.Point(675, 281)
        Me.IpiTextBox.MaxLength = 5
        Me.IpiTextBox.Name = "IpiTextBox"
        Me.IpiTextBox.Size = New System.Drawing.Size(50, 22)
        Me.IpiTextBox.TabIndex = 13
        Me.IpiTextBox.Text = "0,00"
        Me.IpiTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'IpiLabel
        '
        Me.IpiLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.IpiLabel.AutoSize = True
        Me.IpiLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IpiLabel.Location = New System.Drawing.Point(626, 285)
        Me.IpiLabel.Name = "IpiLabel"
        Me.IpiLabel.Size = New System.Drawing.Size(31, 16)
        Me.IpiLabel.TabIndex = 23
        Me.IpiLabel.Text = "I.P.I"
        '
        'ClassificacaoLabel
        '
        Me.ClassificacaoLabel.AutoSize = True
        Me.ClassificacaoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ClassificacaoLabel.Location = New System.Drawing.Point(16, 63)
        Me.ClassificacaoLabel.Name = "ClassificacaoLabel"
        Me.ClassificacaoLabel.Size = New System.Drawing.Size(36, 16)
        Me.ClassificacaoLabel.TabIndex = 22
        Me.ClassificacaoLabel.Text = "Ncm"
        '
        'SituaçãoLabel
        '
        Me.SituaçãoLabel.AllowDrop = True
        Me.SituaçãoLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.SituaçãoLabel.AutoSize = True
        Me.SituaçãoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SituaçãoLabel.Location = New System.Drawing.Point(48, 285)
        Me.SituaçãoLabel.Name = "SituaçãoLabel"
        Me.SituaçãoLabel.Size = New System.Drawing.Size(64, 16)
        Me.SituaçãoLabel.TabIndex = 21
        Me.SituaçãoLabel.Text = "Situação"
        '
        'Label13
        '
        Me.Label13.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(415, 201)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(18, 16)
        Me.Label13.TabIndex = 20
        Me.Label13.Text = "%"
        '
        'TributacaoTextBox
        '
        Me.TributacaoTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.TributacaoTextBox.Enabled = False
        Me.TributacaoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TributacaoTextBox.Location = New System.Drawing.Point(359, 198)
        Me.TributacaoTextBox.MaxLength = 5
        Me.TributacaoTextBox.Name = "TributacaoTextBox"
        Me.TributacaoTextBox.Size = New System.Drawing.Size(53, 22)
        Me.TributacaoTextBox.TabIndex = 6
        Me.TributacaoTextBox.Text = "0,00"
        Me.TributacaoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TributaçãoLabel
        '
        Me.TributaçãoLabel.AllowDrop = True
        Me.TributaçãoLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.TributaçãoLabel.AutoSize = True
        Me.TributaçãoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TributaçãoLabel.Location = New System.Drawing.Point(37, 204)
        Me.TributaçãoLabel.Name = "TributaçãoLabel"
        Me.TributaçãoLabel.Size = New System.Drawing.Size(75, 16)
        Me.TributaçãoLabel.TabIndex = 19
        Me.TributaçãoLabel.Text = "Tributação"
        '
        'InfoTabPage
        '
        Me.InfoTabPage.BackColor = System.Drawing.SystemColors.Control
        Me.InfoTabPage.Controls.Add(Me.F10InfoButton)
        Me.InfoTabPage.Controls.Add(Me.ObservacaoTextBox)
        Me.InfoTabPage.Controls.Add(Me.Label34)
        Me.InfoTabPage.Controls.Add(Me.Label33)
        Me.InfoTabPage.Controls.Add(Me.Label32)
        Me.InfoTabPage.Controls.Add(Me.Label31)
        Me.InfoTabPage.Controls.Add(Me.Label30)
        Me.InfoTabPage.Location = New System.Drawing.Point(4, 28)
        Me.InfoTabPage.Name = "InfoTabPage"
        Me.InfoTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.InfoTabPage.Size = New System.Drawing.Size(778, 521)
        Me.InfoTabPage.TabIndex = 2
        Me.InfoTabPage.Text = "Informações"
        '
        'F10InfoButton
        '
        Me.F10InfoButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F10InfoButton.Location = New System.Drawing.Point(303, 463)
        Me.F10InfoButton.Name = "F10InfoButton"
        Me.F10InfoButton.Size = New System.Drawing.Size(98, 31)
        Me.F10InfoButton.TabIndex = 6
        Me.F10InfoButton.Text = "F10 - Produto"
        Me.F10InfoButton.UseVisualStyleBackColor = True
        '
        'ObservacaoTextBox
        '
        Me.ObservacaoTextBox.Location = New System.Drawing.Point(16, 13)
        Me.ObservacaoTextBox.Multiline = True
        Me.ObservacaoTextBox.Name = "ObservacaoTextBox"
        Me.ObservacaoTextBox.Size = New System.Drawing.Size(745, 421)
        Me.ObservacaoTextBox.TabIndex = 5
        '
        'Label34
        '
        Me.Label34.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label34.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label34.Location = New System.Drawing.Point(767, 8)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(2, 503)
        Me.Label34.TabIndex = 4
        '
        'Label33
        '
        Me.Label33.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label33.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label33.Location = New System.Drawing.Point(8, 8)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(2, 503)
        Me.Label33.TabIndex = 3
        '
        'Label32
        '
        Me.Label32.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label32.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label32.Location = New System.Drawing.Point(8, 8)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(761, 2)
        Me.Label32.TabIndex = 2
        '
        'Label31
        '
        Me.Label31.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label31.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label31.Location = New System.Drawing.Point(8, 442)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(761, 2)
        Me.Label31.TabIndex = 1
        '
        'Label30
        '
        Me.Label30.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label30.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label30.Location = New System.Drawing.Point(8, 509)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(761, 2)
        Me.Label30.TabIndex = 0
        '
        'AlteraTimer
        '
        Me.AlteraTimer.Interval = 10000
        '
        'FidelidadeCheckBox
        '
        Me.FidelidadeCheckBox.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.FidelidadeCheckBox.AutoSize = True
        Me.FidelidadeCheckBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FidelidadeCheckBox.Location = New System.Drawing.Point(538, 332)
        Me.FidelidadeCheckBox.Name = "FidelidadeCheckBox"
        Me.FidelidadeCheckBox.Size = New System.Drawing.Size(83, 19)
        Me.FidelidadeCheckBox.TabIndex = 32
        Me.FidelidadeCheckBox.Text = "Fidelidade"
        Me.FidelidadeCheckBox.UseVisualStyleBackColor = True
        '
        'FormPro001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(793, 566)
        Me.Controls.Add(Me.ProdutoTabControl)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "FormPro001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sistema Welsarel - Módulo Produto"
        Me.ProdutoTabControl.ResumeLayout(False)
        Me.ProdutoTabPage.ResumeLayout(False)
        Me.ProdutoTabPage.PerformLayout()
        Me.FiscalTabPage.ResumeLayout(False)
        Me.FiscalTabPage.PerformLayout()
        Me.InfoTabPage.ResumeLayout(False)
        Me.InfoTabPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
