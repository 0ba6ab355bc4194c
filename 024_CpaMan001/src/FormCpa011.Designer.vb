Partial Class FormCpa011
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim Label103 As System.Windows.Forms.Label
        Dim Label104 As System.Windows.Forms.Label
        Dim Label105 As System.Windows.Forms.Label
        Dim Label109 As System.Windows.Forms.Label
        Dim Label111 As System.Windows.Forms.Label
        Dim Label112 As System.Windows.Forms.Label
        Dim Label113 As System.Windows.Forms.Label
        Dim Label101 As System.Windows.Forms.Label
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCpa011))
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.CpaTabControl = New System.Windows.Forms.TabControl()
        Me.PedidoTabPage = New System.Windows.Forms.TabPage()
        Me.F6Button = New System.Windows.Forms.Button()
        Me.F5Button = New System.Windows.Forms.Button()
        Me.CompraDemLabel = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.F7Button = New System.Windows.Forms.Button()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.TotalLabel = New System.Windows.Forms.Label()
        Me.EstoqueLabel = New System.Windows.Forms.Label()
        Me.VendaLabel = New System.Windows.Forms.Label()
        Me.dtVendaLabel = New System.Windows.Forms.Label()
        Me.QtdLabel = New System.Windows.Forms.Label()
        Me.QtdGridLabel = New System.Windows.Forms.Label()
        Me.PedidoLabel = New System.Windows.Forms.Label()
        Me.CompraLabel = New System.Windows.Forms.Label()
        Me.dtCompraLabel = New System.Windows.Forms.Label()
        Me.RankVLabel = New System.Windows.Forms.Label()
        Me.RankQLabel = New System.Windows.Forms.Label()
        Me.AbcVLabel = New System.Windows.Forms.Label()
        Me.AbcQLabel = New System.Windows.Forms.Label()
        Me.Atributo2Label = New System.Windows.Forms.Label()
        Me.Atributo1Label = New System.Windows.Forms.Label()
        Me.MargemLabel = New System.Windows.Forms.Label()
        Me.TributacaoLabel = New System.Windows.Forms.Label()
        Me.FabricanteLabel = New System.Windows.Forms.Label()
        Me.LinhaLabel = New System.Windows.Forms.Label()
        Me.SugestaoLabel = New System.Windows.Forms.Label()
        Me.EmbalagemLabel = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ProdutoTextBox = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.F2Button = New System.Windows.Forms.Button()
        Me.F8Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ProdutosDataGridView = New System.Windows.Forms.DataGridView()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.NotaTabPage = New System.Windows.Forms.TabPage()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.VlrProdLabel = New System.Windows.Forms.Label()
        Me.QtdProdLabel = New System.Windows.Forms.Label()
        Me.VencimentoCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.QtdeLabel = New System.Windows.Forms.Label()
        Me.ItensLabel = New System.Windows.Forms.Label()
        Me.VlrTotalLabel = New System.Windows.Forms.Label()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.Label100 = New System.Windows.Forms.Label()
        Me.Label102 = New System.Windows.Forms.Label()
        Me.ModeloFreteTextBox = New System.Windows.Forms.TextBox()
        Me.FreteNotaTextBox = New System.Windows.Forms.TextBox()
        Me.VlrIPITextBox = New System.Windows.Forms.TextBox()
        Me.VlrOutrosTextBox = New System.Windows.Forms.TextBox()
        Me.VlrLiquidoTextBox = New System.Windows.Forms.TextBox()
        Me.VlrRepasseTextBox = New System.Windows.Forms.TextBox()
        Me.VlrBrutoTextBox = New System.Windows.Forms.TextBox()
        Me.VlrSubsTextBox = New System.Windows.Forms.TextBox()
        Me.DescGeralTextBox = New System.Windows.Forms.TextBox()
        Me.RetidoTextBox = New System.Windows.Forms.TextBox()
        Me.NotaTextBox = New System.Windows.Forms.TextBox()
        Me.ModeloTextBox = New System.Windows.Forms.TextBox()
        Me.SerieTextBox = New System.Windows.Forms.TextBox()
        Me.InscricaoTextBox = New System.Windows.Forms.TextBox()
        Me.CnpjTextBox = New System.Windows.Forms.TextBox()
        Me.FabricanteTextBox = New System.Windows.Forms.TextBox()
        Me.SubstituicaoTextBox = New System.Windows.Forms.TextBox()
        Me.IPITextBox = New System.Windows.Forms.TextBox()
        Me.IsentoTextBox = New System.Windows.Forms.TextBox()
        Me.PercTextBox = New System.Windows.Forms.TextBox()
        Me.OutrosTextBox = New System.Windows.Forms.TextBox()
        Me.BaseTextBox = New System.Windows.Forms.TextBox()
        Me.RecebidoTextBox = New System.Windows.Forms.TextBox()
        Me.DscProdutoTextBox = New System.Windows.Forms.TextBox()
        Me.SubstituidoTextBox = New System.Windows.Forms.TextBox()
        Me.Label106 = New System.Windows.Forms.Label()
        Me.Label107 = New System.Windows.Forms.Label()
        Me.Label110 = New System.Windows.Forms.Label()
        Me.Label119 = New System.Windows.Forms.Label()
        Me.Label115 = New System.Windows.Forms.Label()
        Me.Label116 = New System.Windows.Forms.Label()
        Me.Label118 = New System.Windows.Forms.Label()
        Me.Label108 = New System.Windows.Forms.Label()
        Me.Label114 = New System.Windows.Forms.Label()
        Me.Label117 = New System.Windows.Forms.Label()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.F12ConfirmaButton = New System.Windows.Forms.Button()
        Me.ProdutoNotaDataGridView = New System.Windows.Forms.DataGridView()
        Me.EmissaoMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.DataMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.F8AlteraButton = New System.Windows.Forms.Button()
        Me.EstLabel = New System.Windows.Forms.Label()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.PercLabel = New System.Windows.Forms.Label()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.Label81 = New System.Windows.Forms.Label()
        Me.Label82 = New System.Windows.Forms.Label()
        Me.Label84 = New System.Windows.Forms.Label()
        Me.Label85 = New System.Windows.Forms.Label()
        Me.Label88 = New System.Windows.Forms.Label()
        Me.UFComboBox = New System.Windows.Forms.ComboBox()
        Me.Label92 = New System.Windows.Forms.Label()
        Me.Label93 = New System.Windows.Forms.Label()
        Me.Label94 = New System.Windows.Forms.Label()
        Me.Label95 = New System.Windows.Forms.Label()
        Me.Label96 = New System.Windows.Forms.Label()
        Me.Label97 = New System.Windows.Forms.Label()
        Me.F2AlternaButton = New System.Windows.Forms.Button()
        Me.F7DadosButton = New System.Windows.Forms.Button()
        Me.F9SairButton = New System.Windows.Forms.Button()
        Me.Label98 = New System.Windows.Forms.Label()
        Me.EmbLabel = New System.Windows.Forms.Label()
        Me.VlrDescTextBox = New System.Windows.Forms.TextBox()
        Label103 = New System.Windows.Forms.Label()
        Label104 = New System.Windows.Forms.Label()
        Label105 = New System.Windows.Forms.Label()
        Label109 = New System.Windows.Forms.Label()
        Label111 = New System.Windows.Forms.Label()
        Label112 = New System.Windows.Forms.Label()
        Label113 = New System.Windows.Forms.Label()
        Label101 = New System.Windows.Forms.Label()
        Me.CpaTabControl.SuspendLayout()
        Me.PedidoTabPage.SuspendLayout()
        CType(Me.ProdutosDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NotaTabPage.SuspendLayout()
        CType(Me.ProdutoNotaDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label103
        '
        Label103.BackColor = System.Drawing.Color.Transparent
        Label103.CausesValidation = False
        Label103.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label103.Location = New System.Drawing.Point(415, 137)
        Label103.Name = "Label103"
        Label103.Size = New System.Drawing.Size(13, 21)
        Label103.TabIndex = 645
        Label103.Text = "+"
        Label103.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Label103.UseMnemonic = False
        '
        'Label104
        '
        Label104.BackColor = System.Drawing.Color.Transparent
        Label104.CausesValidation = False
        Label104.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label104.Location = New System.Drawing.Point(314, 137)
        Label104.Name = "Label104"
        Label104.Size = New System.Drawing.Size(10, 21)
        Label104.TabIndex = 644
        Label104.Text = "+"
        Label104.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Label104.UseMnemonic = False
        '
        'Label105
        '
        Label105.BackColor = System.Drawing.Color.Transparent
        Label105.CausesValidation = False
        Label105.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label105.Location = New System.Drawing.Point(207, 136)
        Label105.Name = "Label105"
        Label105.Size = New System.Drawing.Size(11, 21)
        Label105.TabIndex = 643
        Label105.Text = "+"
        Label105.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Label105.UseMnemonic = False
        '
        'Label109
        '
        Label109.BackColor = System.Drawing.Color.Transparent
        Label109.CausesValidation = False
        Label109.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label109.Location = New System.Drawing.Point(239, 82)
        Label109.Name = "Label109"
        Label109.Size = New System.Drawing.Size(11, 21)
        Label109.TabIndex = 637
        Label109.Text = "-"
        Label109.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Label109.UseMnemonic = False
        '
        'Label111
        '
        Label111.BackColor = System.Drawing.Color.Transparent
        Label111.CausesValidation = False
        Label111.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label111.Location = New System.Drawing.Point(359, 85)
        Label111.Name = "Label111"
        Label111.Size = New System.Drawing.Size(12, 21)
        Label111.TabIndex = 638
        Label111.Text = "="
        Label111.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Label111.UseMnemonic = False
        '
        'Label112
        '
        Label112.BackColor = System.Drawing.Color.Transparent
        Label112.CausesValidation = False
        Label112.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label112.Location = New System.Drawing.Point(487, 83)
        Label112.Name = "Label112"
        Label112.Size = New System.Drawing.Size(11, 21)
        Label112.TabIndex = 632
        Label112.Text = "-"
        Label112.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Label112.UseMnemonic = False
        '
        'Label113
        '
        Label113.BackColor = System.Drawing.Color.Transparent
        Label113.CausesValidation = False
        Label113.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label113.Location = New System.Drawing.Point(119, 83)
        Label113.Name = "Label113"
        Label113.Size = New System.Drawing.Size(9, 21)
        Label113.TabIndex = 631
        Label113.Text = "-"
        Label113.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Label113.UseMnemonic = False
        '
        'Label101
        '
        Label101.BackColor = System.Drawing.Color.Transparent
        Label101.CausesValidation = False
        Label101.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label101.Location = New System.Drawing.Point(103, 136)
        Label101.Name = "Label101"
        Label101.Size = New System.Drawing.Size(11, 21)
        Label101.TabIndex = 647
        Label101.Text = "+"
        Label101.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Label101.UseMnemonic = False
        '
        'CpaTabControl
        '
        Me.CpaTabControl.Controls.Add(Me.PedidoTabPage)
        Me.CpaTabControl.Controls.Add(Me.NotaTabPage)
        Me.CpaTabControl.Location = New System.Drawing.Point(1, 3)
        Me.CpaTabControl.Name = "CpaTabControl"
        Me.CpaTabControl.SelectedIndex = 0
        Me.CpaTabControl.Size = New System.Drawing.Size(782, 559)
        Me.CpaTabControl.TabIndex = 0
        '
        'PedidoTabPage
        '
        Me.PedidoTabPage.BackColor = System.Drawing.SystemColors.Control
        Me.PedidoTabPage.Controls.Add(Me.F6Button)
        Me.PedidoTabPage.Controls.Add(Me.F5Button)
        Me.PedidoTabPage.Controls.Add(Me.CompraDemLabel)
        Me.PedidoTabPage.Controls.Add(Me.Label50)
        Me.PedidoTabPage.Controls.Add(Me.Label49)
        Me.PedidoTabPage.Controls.Add(Me.Label48)
        Me.PedidoTabPage.Controls.Add(Me.Label47)
        Me.PedidoTabPage.Controls.Add(Me.F7Button)
        Me.PedidoTabPage.Controls.Add(Me.Label46)
        Me.PedidoTabPage.Controls.Add(Me.Label45)
        Me.PedidoTabPage.Controls.Add(Me.Label44)
        Me.PedidoTabPage.Controls.Add(Me.Label43)
        Me.PedidoTabPage.Controls.Add(Me.Label42)
        Me.PedidoTabPage.Controls.Add(Me.Label41)
        Me.PedidoTabPage.Controls.Add(Me.Label40)
        Me.PedidoTabPage.Controls.Add(Me.Label39)
        Me.PedidoTabPage.Controls.Add(Me.Label38)
        Me.PedidoTabPage.Controls.Add(Me.Label37)
        Me.PedidoTabPage.Controls.Add(Me.Label36)
        Me.PedidoTabPage.Controls.Add(Me.Label35)
        Me.PedidoTabPage.Controls.Add(Me.Label34)
        Me.PedidoTabPage.Controls.Add(Me.Label33)
        Me.PedidoTabPage.Controls.Add(Me.Label32)
        Me.PedidoTabPage.Controls.Add(Me.TotalLabel)
        Me.PedidoTabPage.Controls.Add(Me.EstoqueLabel)
        Me.PedidoTabPage.Controls.Add(Me.VendaLabel)
        Me.PedidoTabPage.Controls.Add(Me.dtVendaLabel)
        Me.PedidoTabPage.Controls.Add(Me.QtdLabel)
        Me.PedidoTabPage.Controls.Add(Me.QtdGridLabel)
        Me.PedidoTabPage.Controls.Add(Me.PedidoLabel)
        Me.PedidoTabPage.Controls.Add(Me.CompraLabel)
        Me.PedidoTabPage.Controls.Add(Me.dtCompraLabel)
        Me.PedidoTabPage.Controls.Add(Me.RankVLabel)
        Me.PedidoTabPage.Controls.Add(Me.RankQLabel)
        Me.PedidoTabPage.Controls.Add(Me.AbcVLabel)
        Me.PedidoTabPage.Controls.Add(Me.AbcQLabel)
        Me.PedidoTabPage.Controls.Add(Me.Atributo2Label)
        Me.PedidoTabPage.Controls.Add(Me.Atributo1Label)
        Me.PedidoTabPage.Controls.Add(Me.MargemLabel)
        Me.PedidoTabPage.Controls.Add(Me.TributacaoLabel)
        Me.PedidoTabPage.Controls.Add(Me.FabricanteLabel)
        Me.PedidoTabPage.Controls.Add(Me.LinhaLabel)
        Me.PedidoTabPage.Controls.Add(Me.SugestaoLabel)
        Me.PedidoTabPage.Controls.Add(Me.EmbalagemLabel)
        Me.PedidoTabPage.Controls.Add(Me.Label11)
        Me.PedidoTabPage.Controls.Add(Me.Label10)
        Me.PedidoTabPage.Controls.Add(Me.Label9)
        Me.PedidoTabPage.Controls.Add(Me.ProdutoTextBox)
        Me.PedidoTabPage.Controls.Add(Me.Label6)
        Me.PedidoTabPage.Controls.Add(Me.StatusLabel)
        Me.PedidoTabPage.Controls.Add(Me.F2Button)
        Me.PedidoTabPage.Controls.Add(Me.F8Button)
        Me.PedidoTabPage.Controls.Add(Me.F9Button)
        Me.PedidoTabPage.Controls.Add(Me.F12Button)
        Me.PedidoTabPage.Controls.Add(Me.Label4)
        Me.PedidoTabPage.Controls.Add(Me.ProdutosDataGridView)
        Me.PedidoTabPage.Controls.Add(Me.Label3)
        Me.PedidoTabPage.Controls.Add(Me.Label2)
        Me.PedidoTabPage.Controls.Add(Me.Label7)
        Me.PedidoTabPage.Controls.Add(Me.Label1)
        Me.PedidoTabPage.Controls.Add(Me.Label8)
        Me.PedidoTabPage.Location = New System.Drawing.Point(4, 28)
        Me.PedidoTabPage.Name = "PedidoTabPage"
        Me.PedidoTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.PedidoTabPage.Size = New System.Drawing.Size(774, 527)
        Me.PedidoTabPage.TabIndex = 0
        Me.PedidoTabPage.Text = "Pedido"
        '
        'F6Button
        '
        Me.F6Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F6Button.Image = CType(resources.GetObject("F6Button.Image"), System.Drawing.Image)
        Me.F6Button.Location = New System.Drawing.Point(198, 233)
        Me.F6Button.Name = "F6Button"
        Me.F6Button.Size = New System.Drawing.Size(65, 30)
        Me.F6Button.TabIndex = 4
        Me.F6Button.Text = "F6"
        Me.F6Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F6Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F6Button.UseVisualStyleBackColor = True
        '
        'F5Button
        '
        Me.F5Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F5Button.Image = CType(resources.GetObject("F5Button.Image"), System.Drawing.Image)
        Me.F5Button.Location = New System.Drawing.Point(129, 233)
        Me.F5Button.Name = "F5Button"
        Me.F5Button.Size = New System.Drawing.Size(65, 30)
        Me.F5Button.TabIndex = 3
        Me.F5Button.Text = "F5"
        Me.F5Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F5Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F5Button.UseVisualStyleBackColor = True
        '
        'CompraDemLabel
        '
        Me.CompraDemLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CompraDemLabel.Location = New System.Drawing.Point(491, 196)
        Me.CompraDemLabel.Name = "CompraDemLabel"
        Me.CompraDemLabel.Size = New System.Drawing.Size(67, 19)
        Me.CompraDemLabel.TabIndex = 131
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(481, 64)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(79, 19)
        Me.Label50.TabIndex = 130
        Me.Label50.Text = "Atributos"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(396, 64)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(70, 19)
        Me.Label49.TabIndex = 129
        Me.Label49.Text = "Margem"
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(295, 64)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(90, 19)
        Me.Label48.TabIndex = 128
        Me.Label48.Text = "Tributação"
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(17, 64)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(90, 19)
        Me.Label47.TabIndex = 127
        Me.Label47.Text = "Fabricante"
        '
        'F7Button
        '
        Me.F7Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.F7Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F7Button.Image = CType(resources.GetObject("F7Button.Image"), System.Drawing.Image)
        Me.F7Button.Location = New System.Drawing.Point(269, 233)
        Me.F7Button.Name = "F7Button"
        Me.F7Button.Size = New System.Drawing.Size(65, 30)
        Me.F7Button.TabIndex = 5
        Me.F7Button.Text = "F7"
        Me.F7Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F7Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F7Button.UseVisualStyleBackColor = True
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(624, 141)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(14, 19)
        Me.Label46.TabIndex = 126
        Me.Label46.Text = "-"
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(527, 116)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(135, 19)
        Me.Label45.TabIndex = 125
        Me.Label45.Text = "Total de Produto"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(561, 169)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(46, 19)
        Me.Label44.TabIndex = 124
        Me.Label44.Text = "Total"
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(142, 196)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(48, 19)
        Me.Label43.TabIndex = 123
        Me.Label43.Text = "Valor"
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(142, 142)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(49, 19)
        Me.Label42.TabIndex = 122
        Me.Label42.Text = "Qtde."
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(437, 169)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(111, 19)
        Me.Label41.TabIndex = 121
        Me.Label41.Text = "Dias Estoque"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(440, 116)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(63, 19)
        Me.Label40.TabIndex = 120
        Me.Label40.Text = "Pedido"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(305, 169)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(100, 19)
        Me.Label39.TabIndex = 119
        Me.Label39.Text = "Valor Venda"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(308, 116)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(113, 19)
        Me.Label38.TabIndex = 118
        Me.Label38.Text = "Valor Compra"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(184, 169)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(109, 19)
        Me.Label37.TabIndex = 117
        Me.Label37.Text = "Ultima Venda"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(171, 116)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(122, 19)
        Me.Label36.TabIndex = 116
        Me.Label36.Text = "Ultima Compra"
        '
        'Label35
        '
        Me.Label35.Location = New System.Drawing.Point(13, 169)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(44, 19)
        Me.Label35.TabIndex = 115
        Me.Label35.Text = "ABC"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(60, 169)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(73, 19)
        Me.Label34.TabIndex = 114
        Me.Label34.Text = "Ranking"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(60, 116)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(73, 19)
        Me.Label33.TabIndex = 113
        Me.Label33.Text = "Ranking"
        '
        'Label32
        '
        Me.Label32.Location = New System.Drawing.Point(12, 116)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(44, 19)
        Me.Label32.TabIndex = 112
        Me.Label32.Text = "ABC"
        '
        'TotalLabel
        '
        Me.TotalLabel.BackColor = System.Drawing.Color.White
        Me.TotalLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TotalLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.TotalLabel.Location = New System.Drawing.Point(565, 196)
        Me.TotalLabel.Name = "TotalLabel"
        Me.TotalLabel.Size = New System.Drawing.Size(189, 19)
        Me.TotalLabel.TabIndex = 111
        Me.TotalLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'EstoqueLabel
        '
        Me.EstoqueLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.EstoqueLabel.Location = New System.Drawing.Point(418, 196)
        Me.EstoqueLabel.Name = "EstoqueLabel"
        Me.EstoqueLabel.Size = New System.Drawing.Size(67, 19)
        Me.EstoqueLabel.TabIndex = 110
        '
        'VendaLabel
        '
        Me.VendaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VendaLabel.Location = New System.Drawing.Point(309, 196)
        Me.VendaLabel.Name = "VendaLabel"
        Me.VendaLabel.Size = New System.Drawing.Size(102, 19)
        Me.VendaLabel.TabIndex = 109
        '
        'dtVendaLabel
        '
        Me.dtVendaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dtVendaLabel.Location = New System.Drawing.Point(201, 196)
        Me.dtVendaLabel.Name = "dtVendaLabel"
        Me.dtVendaLabel.Size = New System.Drawing.Size(93, 19)
        Me.dtVendaLabel.TabIndex = 108
        '
        'QtdLabel
        '
        Me.QtdLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.QtdLabel.Location = New System.Drawing.Point(644, 142)
        Me.QtdLabel.Name = "QtdLabel"
        Me.QtdLabel.Size = New System.Drawing.Size(103, 19)
        Me.QtdLabel.TabIndex = 107
        Me.QtdLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'QtdGridLabel
        '
        Me.QtdGridLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.QtdGridLabel.Location = New System.Drawing.Point(526, 142)
        Me.QtdGridLabel.Name = "QtdGridLabel"
        Me.QtdGridLabel.Size = New System.Drawing.Size(93, 19)
        Me.QtdGridLabel.TabIndex = 106
        Me.QtdGridLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PedidoLabel
        '
        Me.PedidoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PedidoLabel.Location = New System.Drawing.Point(434, 142)
        Me.PedidoLabel.Name = "PedidoLabel"
        Me.PedidoLabel.Size = New System.Drawing.Size(82, 19)
        Me.PedidoLabel.TabIndex = 105
        '
        'CompraLabel
        '
        Me.CompraLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CompraLabel.Location = New System.Drawing.Point(312, 142)
        Me.CompraLabel.Name = "CompraLabel"
        Me.CompraLabel.Size = New System.Drawing.Size(102, 19)
        Me.CompraLabel.TabIndex = 104
        '
        'dtCompraLabel
        '
        Me.dtCompraLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dtCompraLabel.Location = New System.Drawing.Point(201, 142)
        Me.dtCompraLabel.Name = "dtCompraLabel"
        Me.dtCompraLabel.Size = New System.Drawing.Size(93, 19)
        Me.dtCompraLabel.TabIndex = 103
        '
        'RankVLabel
        '
        Me.RankVLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.RankVLabel.Location = New System.Drawing.Point(61, 196)
        Me.RankVLabel.Name = "RankVLabel"
        Me.RankVLabel.Size = New System.Drawing.Size(72, 19)
        Me.RankVLabel.TabIndex = 102
        '
        'RankQLabel
        '
        Me.RankQLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.RankQLabel.Location = New System.Drawing.Point(61, 142)
        Me.RankQLabel.Name = "RankQLabel"
        Me.RankQLabel.Size = New System.Drawing.Size(72, 19)
        Me.RankQLabel.TabIndex = 101
        '
        'AbcVLabel
        '
        Me.AbcVLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.AbcVLabel.Location = New System.Drawing.Point(17, 196)
        Me.AbcVLabel.Name = "AbcVLabel"
        Me.AbcVLabel.Size = New System.Drawing.Size(30, 19)
        Me.AbcVLabel.TabIndex = 100
        '
        'AbcQLabel
        '
        Me.AbcQLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.AbcQLabel.Location = New System.Drawing.Point(17, 142)
        Me.AbcQLabel.Name = "AbcQLabel"
        Me.AbcQLabel.Size = New System.Drawing.Size(30, 19)
        Me.AbcQLabel.TabIndex = 99
        '
        'Atributo2Label
        '
        Me.Atributo2Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Atributo2Label.Location = New System.Drawing.Point(621, 90)
        Me.Atributo2Label.Name = "Atributo2Label"
        Me.Atributo2Label.Size = New System.Drawing.Size(130, 19)
        Me.Atributo2Label.TabIndex = 98
        '
        'Atributo1Label
        '
        Me.Atributo1Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Atributo1Label.Location = New System.Drawing.Point(485, 90)
        Me.Atributo1Label.Name = "Atributo1Label"
        Me.Atributo1Label.Size = New System.Drawing.Size(130, 19)
        Me.Atributo1Label.TabIndex = 97
        '
        'MargemLabel
        '
        Me.MargemLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.MargemLabel.Location = New System.Drawing.Point(400, 90)
        Me.MargemLabel.Name = "MargemLabel"
        Me.MargemLabel.Size = New System.Drawing.Size(72, 19)
        Me.MargemLabel.TabIndex = 96
        '
        'TributacaoLabel
        '
        Me.TributacaoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TributacaoLabel.Location = New System.Drawing.Point(316, 90)
        Me.TributacaoLabel.Name = "TributacaoLabel"
        Me.TributacaoLabel.Size = New System.Drawing.Size(58, 19)
        Me.TributacaoLabel.TabIndex = 95
        '
        'FabricanteLabel
        '
        Me.FabricanteLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FabricanteLabel.Location = New System.Drawing.Point(17, 90)
        Me.FabricanteLabel.Name = "FabricanteLabel"
        Me.FabricanteLabel.Size = New System.Drawing.Size(276, 19)
        Me.FabricanteLabel.TabIndex = 94
        '
        'LinhaLabel
        '
        Me.LinhaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LinhaLabel.Location = New System.Drawing.Point(597, 32)
        Me.LinhaLabel.Name = "LinhaLabel"
        Me.LinhaLabel.Size = New System.Drawing.Size(164, 19)
        Me.LinhaLabel.TabIndex = 93
        '
        'SugestaoLabel
        '
        Me.SugestaoLabel.BackColor = System.Drawing.Color.White
        Me.SugestaoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SugestaoLabel.Location = New System.Drawing.Point(523, 32)
        Me.SugestaoLabel.Name = "SugestaoLabel"
        Me.SugestaoLabel.Size = New System.Drawing.Size(57, 19)
        Me.SugestaoLabel.TabIndex = 92
        '
        'EmbalagemLabel
        '
        Me.EmbalagemLabel.BackColor = System.Drawing.Color.White
        Me.EmbalagemLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.EmbalagemLabel.Location = New System.Drawing.Point(427, 32)
        Me.EmbalagemLabel.Name = "EmbalagemLabel"
        Me.EmbalagemLabel.Size = New System.Drawing.Size(72, 19)
        Me.EmbalagemLabel.TabIndex = 1
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(593, 10)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(52, 19)
        Me.Label11.TabIndex = 90
        Me.Label11.Text = "Linha"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(512, 10)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(82, 19)
        Me.Label10.TabIndex = 89
        Me.Label10.Text = "Sugestão"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(412, 10)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(99, 19)
        Me.Label9.TabIndex = 88
        Me.Label9.Text = "Embalagem"
        '
        'ProdutoTextBox
        '
        Me.ProdutoTextBox.Location = New System.Drawing.Point(17, 32)
        Me.ProdutoTextBox.Name = "ProdutoTextBox"
        Me.ProdutoTextBox.Size = New System.Drawing.Size(396, 26)
        Me.ProdutoTextBox.TabIndex = 0
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(13, 9)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(75, 20)
        Me.Label6.TabIndex = 87
        Me.Label6.Text = "Produto"
        '
        'StatusLabel
        '
        Me.StatusLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.StatusLabel.ForeColor = System.Drawing.Color.Red
        Me.StatusLabel.Location = New System.Drawing.Point(553, 234)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(205, 29)
        Me.StatusLabel.TabIndex = 86
        Me.StatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'F2Button
        '
        Me.F2Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.F2Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F2Button.Image = CType(resources.GetObject("F2Button.Image"), System.Drawing.Image)
        Me.F2Button.Location = New System.Drawing.Point(13, 233)
        Me.F2Button.Name = "F2Button"
        Me.F2Button.Size = New System.Drawing.Size(101, 30)
        Me.F2Button.TabIndex = 2
        Me.F2Button.Text = "F2 Histórico"
        Me.F2Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F2Button.UseVisualStyleBackColor = True
        '
        'F8Button
        '
        Me.F8Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.F8Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F8Button.Image = CType(resources.GetObject("F8Button.Image"), System.Drawing.Image)
        Me.F8Button.Location = New System.Drawing.Point(340, 233)
        Me.F8Button.Name = "F8Button"
        Me.F8Button.Size = New System.Drawing.Size(65, 30)
        Me.F8Button.TabIndex = 6
        Me.F8Button.Text = "F8"
        Me.F8Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F8Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F8Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.Location = New System.Drawing.Point(411, 233)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(65, 30)
        Me.F9Button.TabIndex = 7
        Me.F9Button.Text = "F9"
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F12Button
        '
        Me.F12Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.Location = New System.Drawing.Point(482, 233)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(65, 30)
        Me.F12Button.TabIndex = 8
        Me.F12Button.Text = "F12"
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(6, 269)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(762, 2)
        Me.Label4.TabIndex = 85
        '
        'ProdutosDataGridView
        '
        Me.ProdutosDataGridView.AllowUserToAddRows = False
        Me.ProdutosDataGridView.AllowUserToDeleteRows = False
        Me.ProdutosDataGridView.AllowUserToOrderColumns = True
        Me.ProdutosDataGridView.AllowUserToResizeRows = False
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProdutosDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle7
        Me.ProdutosDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.ProdutosDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.ProdutosDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ProdutosDataGridView.Location = New System.Drawing.Point(10, 275)
        Me.ProdutosDataGridView.MultiSelect = False
        Me.ProdutosDataGridView.Name = "ProdutosDataGridView"
        Me.ProdutosDataGridView.ReadOnly = True
        Me.ProdutosDataGridView.RowHeadersVisible = False
        Me.ProdutosDataGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProdutosDataGridView.RowsDefaultCellStyle = DataGridViewCellStyle8
        Me.ProdutosDataGridView.ShowCellErrors = False
        Me.ProdutosDataGridView.ShowCellToolTips = False
        Me.ProdutosDataGridView.ShowEditingIcon = False
        Me.ProdutosDataGridView.ShowRowErrors = False
        Me.ProdutosDataGridView.Size = New System.Drawing.Size(751, 239)
        Me.ProdutosDataGridView.TabIndex = 9
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(6, 227)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(762, 2)
        Me.Label3.TabIndex = 84
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(6, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(762, 2)
        Me.Label2.TabIndex = 83
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(6, 520)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(764, 2)
        Me.Label7.TabIndex = 82
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(768, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(2, 516)
        Me.Label1.TabIndex = 81
        '
        'Label8
        '
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.Location = New System.Drawing.Point(7, 5)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(2, 517)
        Me.Label8.TabIndex = 80
        '
        'NotaTabPage
        '
        Me.NotaTabPage.BackColor = System.Drawing.SystemColors.Control
        Me.NotaTabPage.Controls.Add(Me.Label16)
        Me.NotaTabPage.Controls.Add(Me.Label15)
        Me.NotaTabPage.Controls.Add(Me.Label12)
        Me.NotaTabPage.Controls.Add(Me.Label5)
        Me.NotaTabPage.Controls.Add(Me.VlrProdLabel)
        Me.NotaTabPage.Controls.Add(Me.QtdProdLabel)
        Me.NotaTabPage.Controls.Add(Me.VencimentoCheckBox)
        Me.NotaTabPage.Controls.Add(Me.Label14)
        Me.NotaTabPage.Controls.Add(Me.Label13)
        Me.NotaTabPage.Controls.Add(Me.QtdeLabel)
        Me.NotaTabPage.Controls.Add(Me.ItensLabel)
        Me.NotaTabPage.Controls.Add(Me.VlrTotalLabel)
        Me.NotaTabPage.Controls.Add(Me.Label66)
        Me.NotaTabPage.Controls.Add(Me.Label100)
        Me.NotaTabPage.Controls.Add(Me.Label102)
        Me.NotaTabPage.Controls.Add(Me.ModeloFreteTextBox)
        Me.NotaTabPage.Controls.Add(Me.FreteNotaTextBox)
        Me.NotaTabPage.Controls.Add(Me.VlrIPITextBox)
        Me.NotaTabPage.Controls.Add(Me.VlrOutrosTextBox)
        Me.NotaTabPage.Controls.Add(Me.VlrLiquidoTextBox)
        Me.NotaTabPage.Controls.Add(Me.VlrRepasseTextBox)
        Me.NotaTabPage.Controls.Add(Me.VlrBrutoTextBox)
        Me.NotaTabPage.Controls.Add(Me.VlrSubsTextBox)
        Me.NotaTabPage.Controls.Add(Me.DescGeralTextBox)
        Me.NotaTabPage.Controls.Add(Me.RetidoTextBox)
        Me.NotaTabPage.Controls.Add(Me.NotaTextBox)
        Me.NotaTabPage.Controls.Add(Me.ModeloTextBox)
        Me.NotaTabPage.Controls.Add(Me.SerieTextBox)
        Me.NotaTabPage.Controls.Add(Me.InscricaoTextBox)
        Me.NotaTabPage.Controls.Add(Me.CnpjTextBox)
        Me.NotaTabPage.Controls.Add(Me.FabricanteTextBox)
        Me.NotaTabPage.Controls.Add(Me.SubstituicaoTextBox)
        Me.NotaTabPage.Controls.Add(Me.IPITextBox)
        Me.NotaTabPage.Controls.Add(Me.IsentoTextBox)
        Me.NotaTabPage.Controls.Add(Me.PercTextBox)
        Me.NotaTabPage.Controls.Add(Me.OutrosTextBox)
        Me.NotaTabPage.Controls.Add(Me.BaseTextBox)
        Me.NotaTabPage.Controls.Add(Me.RecebidoTextBox)
        Me.NotaTabPage.Controls.Add(Me.DscProdutoTextBox)
        Me.NotaTabPage.Controls.Add(Me.SubstituidoTextBox)
        Me.NotaTabPage.Controls.Add(Label103)
        Me.NotaTabPage.Controls.Add(Label104)
        Me.NotaTabPage.Controls.Add(Label105)
        Me.NotaTabPage.Controls.Add(Me.Label106)
        Me.NotaTabPage.Controls.Add(Me.Label107)
        Me.NotaTabPage.Controls.Add(Me.Label110)
        Me.NotaTabPage.Controls.Add(Me.Label119)
        Me.NotaTabPage.Controls.Add(Label109)
        Me.NotaTabPage.Controls.Add(Label111)
        Me.NotaTabPage.Controls.Add(Me.Label115)
        Me.NotaTabPage.Controls.Add(Me.Label116)
        Me.NotaTabPage.Controls.Add(Me.Label118)
        Me.NotaTabPage.Controls.Add(Me.Label108)
        Me.NotaTabPage.Controls.Add(Label112)
        Me.NotaTabPage.Controls.Add(Label113)
        Me.NotaTabPage.Controls.Add(Me.Label114)
        Me.NotaTabPage.Controls.Add(Me.Label117)
        Me.NotaTabPage.Controls.Add(Me.Label62)
        Me.NotaTabPage.Controls.Add(Me.F12ConfirmaButton)
        Me.NotaTabPage.Controls.Add(Me.ProdutoNotaDataGridView)
        Me.NotaTabPage.Controls.Add(Me.EmissaoMaskedTextBox)
        Me.NotaTabPage.Controls.Add(Me.Label63)
        Me.NotaTabPage.Controls.Add(Me.DataMaskedTextBox)
        Me.NotaTabPage.Controls.Add(Me.Label64)
        Me.NotaTabPage.Controls.Add(Me.F8AlteraButton)
        Me.NotaTabPage.Controls.Add(Me.EstLabel)
        Me.NotaTabPage.Controls.Add(Me.Label68)
        Me.NotaTabPage.Controls.Add(Me.Label69)
        Me.NotaTabPage.Controls.Add(Me.Label70)
        Me.NotaTabPage.Controls.Add(Me.Label71)
        Me.NotaTabPage.Controls.Add(Me.Label73)
        Me.NotaTabPage.Controls.Add(Me.PercLabel)
        Me.NotaTabPage.Controls.Add(Me.Label75)
        Me.NotaTabPage.Controls.Add(Me.Label76)
        Me.NotaTabPage.Controls.Add(Me.Label77)
        Me.NotaTabPage.Controls.Add(Me.Label81)
        Me.NotaTabPage.Controls.Add(Me.Label82)
        Me.NotaTabPage.Controls.Add(Me.Label84)
        Me.NotaTabPage.Controls.Add(Me.Label85)
        Me.NotaTabPage.Controls.Add(Me.Label88)
        Me.NotaTabPage.Controls.Add(Me.UFComboBox)
        Me.NotaTabPage.Controls.Add(Me.Label92)
        Me.NotaTabPage.Controls.Add(Me.Label93)
        Me.NotaTabPage.Controls.Add(Me.Label94)
        Me.NotaTabPage.Controls.Add(Me.Label95)
        Me.NotaTabPage.Controls.Add(Me.Label96)
        Me.NotaTabPage.Controls.Add(Me.Label97)
        Me.NotaTabPage.Controls.Add(Me.F2AlternaButton)
        Me.NotaTabPage.Controls.Add(Me.F7DadosButton)
        Me.NotaTabPage.Controls.Add(Me.F9SairButton)
        Me.NotaTabPage.Controls.Add(Me.Label98)
        Me.NotaTabPage.Controls.Add(Me.EmbLabel)
        Me.NotaTabPage.Controls.Add(Label101)
        Me.NotaTabPage.Controls.Add(Me.VlrDescTextBox)
        Me.NotaTabPage.Location = New System.Drawing.Point(4, 28)
        Me.NotaTabPage.Name = "NotaTabPage"
        Me.NotaTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.NotaTabPage.Size = New System.Drawing.Size(774, 527)
        Me.NotaTabPage.TabIndex = 1
        Me.NotaTabPage.Text = "Nota"
        '
        'Label16
        '
        Me.Label16.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label16.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label16.Location = New System.Drawing.Point(766, 5)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(2, 516)
        Me.Label16.TabIndex = 658
        '
        'Label15
        '
        Me.Label15.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label15.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label15.Location = New System.Drawing.Point(4, 6)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(2, 516)
        Me.Label15.TabIndex = 657
        '
        'Label12
        '
        Me.Label12.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label12.Location = New System.Drawing.Point(6, 520)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(761, 2)
        Me.Label12.TabIndex = 656
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(6, 6)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(761, 2)
        Me.Label5.TabIndex = 655
        '
        'VlrProdLabel
        '
        Me.VlrProdLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.VlrProdLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VlrProdLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VlrProdLabel.Location = New System.Drawing.Point(78, 232)
        Me.VlrProdLabel.Name = "VlrProdLabel"
        Me.VlrProdLabel.Size = New System.Drawing.Size(98, 23)
        Me.VlrProdLabel.TabIndex = 605
        Me.VlrProdLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'QtdProdLabel
        '
        Me.QtdProdLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.QtdProdLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.QtdProdLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QtdProdLabel.Location = New System.Drawing.Point(662, 203)
        Me.QtdProdLabel.Name = "QtdProdLabel"
        Me.QtdProdLabel.Size = New System.Drawing.Size(89, 23)
        Me.QtdProdLabel.TabIndex = 604
        Me.QtdProdLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VencimentoCheckBox
        '
        Me.VencimentoCheckBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.VencimentoCheckBox.AutoSize = True
        Me.VencimentoCheckBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VencimentoCheckBox.Location = New System.Drawing.Point(660, 234)
        Me.VencimentoCheckBox.Name = "VencimentoCheckBox"
        Me.VencimentoCheckBox.Size = New System.Drawing.Size(102, 20)
        Me.VencimentoCheckBox.TabIndex = 577
        Me.VencimentoCheckBox.Text = "Vencimento"
        Me.VencimentoCheckBox.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(707, 149)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(38, 16)
        Me.Label14.TabIndex = 654
        Me.Label14.Text = "Qtde"
        '
        'Label13
        '
        Me.Label13.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(653, 149)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(38, 16)
        Me.Label13.TabIndex = 653
        Me.Label13.Text = "Itens"
        '
        'QtdeLabel
        '
        Me.QtdeLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.QtdeLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.QtdeLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QtdeLabel.Location = New System.Drawing.Point(705, 167)
        Me.QtdeLabel.Name = "QtdeLabel"
        Me.QtdeLabel.Size = New System.Drawing.Size(55, 22)
        Me.QtdeLabel.TabIndex = 652
        Me.QtdeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ItensLabel
        '
        Me.ItensLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ItensLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ItensLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ItensLabel.Location = New System.Drawing.Point(646, 167)
        Me.ItensLabel.Name = "ItensLabel"
        Me.ItensLabel.Size = New System.Drawing.Size(55, 22)
        Me.ItensLabel.TabIndex = 651
        Me.ItensLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VlrTotalLabel
        '
        Me.VlrTotalLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VlrTotalLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VlrTotalLabel.ForeColor = System.Drawing.Color.Red
        Me.VlrTotalLabel.Location = New System.Drawing.Point(630, 118)
        Me.VlrTotalLabel.Name = "VlrTotalLabel"
        Me.VlrTotalLabel.Size = New System.Drawing.Size(130, 23)
        Me.VlrTotalLabel.TabIndex = 650
        Me.VlrTotalLabel.Text = "0,00"
        Me.VlrTotalLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label66
        '
        Me.Label66.AutoSize = True
        Me.Label66.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label66.Location = New System.Drawing.Point(585, 121)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(39, 16)
        Me.Label66.TabIndex = 649
        Me.Label66.Text = "Total"
        '
        'Label100
        '
        Me.Label100.AutoSize = True
        Me.Label100.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label100.Location = New System.Drawing.Point(112, 116)
        Me.Label100.Name = "Label100"
        Me.Label100.Size = New System.Drawing.Size(79, 16)
        Me.Label100.TabIndex = 648
        Me.Label100.Text = "Substituido"
        '
        'Label102
        '
        Me.Label102.AutoSize = True
        Me.Label102.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label102.Location = New System.Drawing.Point(430, 116)
        Me.Label102.Name = "Label102"
        Me.Label102.Size = New System.Drawing.Size(55, 16)
        Me.Label102.TabIndex = 646
        Me.Label102.Text = "Modelo"
        '
        'ModeloFreteTextBox
        '
        Me.ModeloFreteTextBox.Enabled = False
        Me.ModeloFreteTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ModeloFreteTextBox.Location = New System.Drawing.Point(432, 135)
        Me.ModeloFreteTextBox.MaxLength = 4
        Me.ModeloFreteTextBox.Name = "ModeloFreteTextBox"
        Me.ModeloFreteTextBox.Size = New System.Drawing.Size(53, 22)
        Me.ModeloFreteTextBox.TabIndex = 579
        Me.ModeloFreteTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FreteNotaTextBox
        '
        Me.FreteNotaTextBox.Enabled = False
        Me.FreteNotaTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FreteNotaTextBox.Location = New System.Drawing.Point(495, 135)
        Me.FreteNotaTextBox.Name = "FreteNotaTextBox"
        Me.FreteNotaTextBox.Size = New System.Drawing.Size(73, 22)
        Me.FreteNotaTextBox.TabIndex = 580
        Me.FreteNotaTextBox.Text = "0,00"
        Me.FreteNotaTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'VlrIPITextBox
        '
        Me.VlrIPITextBox.Enabled = False
        Me.VlrIPITextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VlrIPITextBox.Location = New System.Drawing.Point(329, 135)
        Me.VlrIPITextBox.Name = "VlrIPITextBox"
        Me.VlrIPITextBox.Size = New System.Drawing.Size(83, 22)
        Me.VlrIPITextBox.TabIndex = 578
        Me.VlrIPITextBox.Text = "0,00"
        Me.VlrIPITextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'VlrOutrosTextBox
        '
        Me.VlrOutrosTextBox.Enabled = False
        Me.VlrOutrosTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VlrOutrosTextBox.Location = New System.Drawing.Point(221, 135)
        Me.VlrOutrosTextBox.Name = "VlrOutrosTextBox"
        Me.VlrOutrosTextBox.Size = New System.Drawing.Size(87, 22)
        Me.VlrOutrosTextBox.TabIndex = 576
        Me.VlrOutrosTextBox.Text = "0,00"
        Me.VlrOutrosTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'VlrLiquidoTextBox
        '
        Me.VlrLiquidoTextBox.Enabled = False
        Me.VlrLiquidoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VlrLiquidoTextBox.Location = New System.Drawing.Point(373, 84)
        Me.VlrLiquidoTextBox.Name = "VlrLiquidoTextBox"
        Me.VlrLiquidoTextBox.Size = New System.Drawing.Size(112, 22)
        Me.VlrLiquidoTextBox.TabIndex = 571
        Me.VlrLiquidoTextBox.Text = "0,00"
        Me.VlrLiquidoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'VlrRepasseTextBox
        '
        Me.VlrRepasseTextBox.Enabled = False
        Me.VlrRepasseTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VlrRepasseTextBox.Location = New System.Drawing.Point(252, 84)
        Me.VlrRepasseTextBox.Name = "VlrRepasseTextBox"
        Me.VlrRepasseTextBox.Size = New System.Drawing.Size(103, 22)
        Me.VlrRepasseTextBox.TabIndex = 570
        Me.VlrRepasseTextBox.Text = "0,00"
        Me.VlrRepasseTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'VlrBrutoTextBox
        '
        Me.VlrBrutoTextBox.Enabled = False
        Me.VlrBrutoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VlrBrutoTextBox.Location = New System.Drawing.Point(12, 84)
        Me.VlrBrutoTextBox.Name = "VlrBrutoTextBox"
        Me.VlrBrutoTextBox.Size = New System.Drawing.Size(103, 22)
        Me.VlrBrutoTextBox.TabIndex = 568
        Me.VlrBrutoTextBox.Text = "0,00"
        Me.VlrBrutoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'VlrSubsTextBox
        '
        Me.VlrSubsTextBox.Enabled = False
        Me.VlrSubsTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VlrSubsTextBox.Location = New System.Drawing.Point(12, 135)
        Me.VlrSubsTextBox.Name = "VlrSubsTextBox"
        Me.VlrSubsTextBox.Size = New System.Drawing.Size(88, 22)
        Me.VlrSubsTextBox.TabIndex = 574
        Me.VlrSubsTextBox.Text = "0,00"
        Me.VlrSubsTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DescGeralTextBox
        '
        Me.DescGeralTextBox.Enabled = False
        Me.DescGeralTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescGeralTextBox.Location = New System.Drawing.Point(501, 83)
        Me.DescGeralTextBox.Name = "DescGeralTextBox"
        Me.DescGeralTextBox.Size = New System.Drawing.Size(103, 22)
        Me.DescGeralTextBox.TabIndex = 572
        Me.DescGeralTextBox.Text = "0,00"
        Me.DescGeralTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RetidoTextBox
        '
        Me.RetidoTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.RetidoTextBox.Enabled = False
        Me.RetidoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RetidoTextBox.Location = New System.Drawing.Point(632, 80)
        Me.RetidoTextBox.Name = "RetidoTextBox"
        Me.RetidoTextBox.Size = New System.Drawing.Size(130, 22)
        Me.RetidoTextBox.TabIndex = 573
        Me.RetidoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'NotaTextBox
        '
        Me.NotaTextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.NotaTextBox.Enabled = False
        Me.NotaTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NotaTextBox.Location = New System.Drawing.Point(561, 167)
        Me.NotaTextBox.MaxLength = 14
        Me.NotaTextBox.Name = "NotaTextBox"
        Me.NotaTextBox.Size = New System.Drawing.Size(80, 22)
        Me.NotaTextBox.TabIndex = 586
        Me.NotaTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ModeloTextBox
        '
        Me.ModeloTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ModeloTextBox.Enabled = False
        Me.ModeloTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ModeloTextBox.Location = New System.Drawing.Point(401, 166)
        Me.ModeloTextBox.MaxLength = 2
        Me.ModeloTextBox.Name = "ModeloTextBox"
        Me.ModeloTextBox.Size = New System.Drawing.Size(34, 22)
        Me.ModeloTextBox.TabIndex = 584
        Me.ModeloTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'SerieTextBox
        '
        Me.SerieTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.SerieTextBox.Enabled = False
        Me.SerieTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SerieTextBox.Location = New System.Drawing.Point(289, 167)
        Me.SerieTextBox.MaxLength = 3
        Me.SerieTextBox.Name = "SerieTextBox"
        Me.SerieTextBox.Size = New System.Drawing.Size(48, 22)
        Me.SerieTextBox.TabIndex = 583
        Me.SerieTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'InscricaoTextBox
        '
        Me.InscricaoTextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.InscricaoTextBox.Enabled = False
        Me.InscricaoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InscricaoTextBox.Location = New System.Drawing.Point(620, 31)
        Me.InscricaoTextBox.MaxLength = 13
        Me.InscricaoTextBox.Name = "InscricaoTextBox"
        Me.InscricaoTextBox.Size = New System.Drawing.Size(142, 22)
        Me.InscricaoTextBox.TabIndex = 567
        Me.InscricaoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CnpjTextBox
        '
        Me.CnpjTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CnpjTextBox.Enabled = False
        Me.CnpjTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CnpjTextBox.Location = New System.Drawing.Point(401, 31)
        Me.CnpjTextBox.MaxLength = 16
        Me.CnpjTextBox.Name = "CnpjTextBox"
        Me.CnpjTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CnpjTextBox.Size = New System.Drawing.Size(208, 22)
        Me.CnpjTextBox.TabIndex = 566
        Me.CnpjTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'FabricanteTextBox
        '
        Me.FabricanteTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.FabricanteTextBox.Enabled = False
        Me.FabricanteTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FabricanteTextBox.Location = New System.Drawing.Point(12, 31)
        Me.FabricanteTextBox.MaxLength = 50
        Me.FabricanteTextBox.Name = "FabricanteTextBox"
        Me.FabricanteTextBox.Size = New System.Drawing.Size(382, 22)
        Me.FabricanteTextBox.TabIndex = 565
        '
        'SubstituicaoTextBox
        '
        Me.SubstituicaoTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.SubstituicaoTextBox.Enabled = False
        Me.SubstituicaoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SubstituicaoTextBox.Location = New System.Drawing.Point(236, 266)
        Me.SubstituicaoTextBox.Name = "SubstituicaoTextBox"
        Me.SubstituicaoTextBox.Size = New System.Drawing.Size(70, 22)
        Me.SubstituicaoTextBox.TabIndex = 599
        Me.SubstituicaoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'IPITextBox
        '
        Me.IPITextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.IPITextBox.Enabled = False
        Me.IPITextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IPITextBox.Location = New System.Drawing.Point(517, 234)
        Me.IPITextBox.Name = "IPITextBox"
        Me.IPITextBox.Size = New System.Drawing.Size(70, 22)
        Me.IPITextBox.TabIndex = 596
        Me.IPITextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'IsentoTextBox
        '
        Me.IsentoTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.IsentoTextBox.Enabled = False
        Me.IsentoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IsentoTextBox.Location = New System.Drawing.Point(66, 266)
        Me.IsentoTextBox.Name = "IsentoTextBox"
        Me.IsentoTextBox.Size = New System.Drawing.Size(70, 22)
        Me.IsentoTextBox.TabIndex = 598
        Me.IsentoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PercTextBox
        '
        Me.PercTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PercTextBox.Enabled = False
        Me.PercTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PercTextBox.Location = New System.Drawing.Point(373, 234)
        Me.PercTextBox.Name = "PercTextBox"
        Me.PercTextBox.Size = New System.Drawing.Size(70, 22)
        Me.PercTextBox.TabIndex = 595
        Me.PercTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OutrosTextBox
        '
        Me.OutrosTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.OutrosTextBox.Enabled = False
        Me.OutrosTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OutrosTextBox.Location = New System.Drawing.Point(371, 264)
        Me.OutrosTextBox.Name = "OutrosTextBox"
        Me.OutrosTextBox.Size = New System.Drawing.Size(70, 22)
        Me.OutrosTextBox.TabIndex = 597
        Me.OutrosTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BaseTextBox
        '
        Me.BaseTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.BaseTextBox.Enabled = False
        Me.BaseTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BaseTextBox.Location = New System.Drawing.Point(271, 236)
        Me.BaseTextBox.Name = "BaseTextBox"
        Me.BaseTextBox.Size = New System.Drawing.Size(70, 22)
        Me.BaseTextBox.TabIndex = 594
        Me.BaseTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RecebidoTextBox
        '
        Me.RecebidoTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.RecebidoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RecebidoTextBox.Location = New System.Drawing.Point(549, 205)
        Me.RecebidoTextBox.Name = "RecebidoTextBox"
        Me.RecebidoTextBox.Size = New System.Drawing.Size(97, 22)
        Me.RecebidoTextBox.TabIndex = 588
        Me.RecebidoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DscProdutoTextBox
        '
        Me.DscProdutoTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DscProdutoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DscProdutoTextBox.Location = New System.Drawing.Point(80, 205)
        Me.DscProdutoTextBox.MaxLength = 50
        Me.DscProdutoTextBox.Name = "DscProdutoTextBox"
        Me.DscProdutoTextBox.Size = New System.Drawing.Size(361, 22)
        Me.DscProdutoTextBox.TabIndex = 587
        '
        'SubstituidoTextBox
        '
        Me.SubstituidoTextBox.Enabled = False
        Me.SubstituidoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SubstituidoTextBox.Location = New System.Drawing.Point(114, 135)
        Me.SubstituidoTextBox.Name = "SubstituidoTextBox"
        Me.SubstituidoTextBox.Size = New System.Drawing.Size(89, 22)
        Me.SubstituidoTextBox.TabIndex = 575
        Me.SubstituidoTextBox.Text = "0,00"
        Me.SubstituidoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label106
        '
        Me.Label106.AutoSize = True
        Me.Label106.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label106.Location = New System.Drawing.Point(492, 116)
        Me.Label106.Name = "Label106"
        Me.Label106.Size = New System.Drawing.Size(41, 16)
        Me.Label106.TabIndex = 642
        Me.Label106.Text = "Frete"
        '
        'Label107
        '
        Me.Label107.AutoSize = True
        Me.Label107.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label107.Location = New System.Drawing.Point(330, 116)
        Me.Label107.Name = "Label107"
        Me.Label107.Size = New System.Drawing.Size(24, 16)
        Me.Label107.TabIndex = 641
        Me.Label107.Text = "Ipi"
        '
        'Label110
        '
        Me.Label110.AutoSize = True
        Me.Label110.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label110.Location = New System.Drawing.Point(219, 116)
        Me.Label110.Name = "Label110"
        Me.Label110.Size = New System.Drawing.Size(49, 16)
        Me.Label110.TabIndex = 640
        Me.Label110.Text = "Outros"
        '
        'Label119
        '
        Me.Label119.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label119.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label119.Location = New System.Drawing.Point(6, 56)
        Me.Label119.Name = "Label119"
        Me.Label119.Size = New System.Drawing.Size(761, 2)
        Me.Label119.TabIndex = 639
        '
        'Label115
        '
        Me.Label115.AutoSize = True
        Me.Label115.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label115.Location = New System.Drawing.Point(370, 66)
        Me.Label115.Name = "Label115"
        Me.Label115.Size = New System.Drawing.Size(118, 16)
        Me.Label115.TabIndex = 636
        Me.Label115.Text = "Produto - Liquido"
        '
        'Label116
        '
        Me.Label116.AutoSize = True
        Me.Label116.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label116.Location = New System.Drawing.Point(249, 66)
        Me.Label116.Name = "Label116"
        Me.Label116.Size = New System.Drawing.Size(61, 16)
        Me.Label116.TabIndex = 635
        Me.Label116.Text = "Repasse"
        '
        'Label118
        '
        Me.Label118.AutoSize = True
        Me.Label118.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label118.Location = New System.Drawing.Point(9, 65)
        Me.Label118.Name = "Label118"
        Me.Label118.Size = New System.Drawing.Size(104, 16)
        Me.Label118.TabIndex = 634
        Me.Label118.Text = "Produto - Bruto"
        '
        'Label108
        '
        Me.Label108.AutoSize = True
        Me.Label108.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label108.Location = New System.Drawing.Point(11, 116)
        Me.Label108.Name = "Label108"
        Me.Label108.Size = New System.Drawing.Size(86, 16)
        Me.Label108.TabIndex = 633
        Me.Label108.Text = "Substituição"
        '
        'Label114
        '
        Me.Label114.AutoSize = True
        Me.Label114.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label114.Location = New System.Drawing.Point(499, 65)
        Me.Label114.Name = "Label114"
        Me.Label114.Size = New System.Drawing.Size(89, 16)
        Me.Label114.TabIndex = 630
        Me.Label114.Text = "Desc. - Geral"
        '
        'Label117
        '
        Me.Label117.AutoSize = True
        Me.Label117.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label117.Location = New System.Drawing.Point(131, 65)
        Me.Label117.Name = "Label117"
        Me.Label117.Size = New System.Drawing.Size(104, 16)
        Me.Label117.TabIndex = 629
        Me.Label117.Text = "Desc. - Produto"
        '
        'Label62
        '
        Me.Label62.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label62.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label62.Location = New System.Drawing.Point(343, 166)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(55, 22)
        Me.Label62.TabIndex = 628
        Me.Label62.Text = "Modelo"
        '
        'F12ConfirmaButton
        '
        Me.F12ConfirmaButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.F12ConfirmaButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12ConfirmaButton.Image = CType(resources.GetObject("F12ConfirmaButton.Image"), System.Drawing.Image)
        Me.F12ConfirmaButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12ConfirmaButton.Location = New System.Drawing.Point(662, 294)
        Me.F12ConfirmaButton.Name = "F12ConfirmaButton"
        Me.F12ConfirmaButton.Size = New System.Drawing.Size(100, 29)
        Me.F12ConfirmaButton.TabIndex = 593
        Me.F12ConfirmaButton.Text = "F12"
        Me.F12ConfirmaButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12ConfirmaButton.UseVisualStyleBackColor = True
        '
        'ProdutoNotaDataGridView
        '
        Me.ProdutoNotaDataGridView.AllowUserToAddRows = False
        Me.ProdutoNotaDataGridView.AllowUserToDeleteRows = False
        Me.ProdutoNotaDataGridView.AllowUserToResizeRows = False
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProdutoNotaDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle9
        Me.ProdutoNotaDataGridView.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProdutoNotaDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.ProdutoNotaDataGridView.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ProdutoNotaDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.ProdutoNotaDataGridView.Location = New System.Drawing.Point(9, 333)
        Me.ProdutoNotaDataGridView.Name = "ProdutoNotaDataGridView"
        Me.ProdutoNotaDataGridView.RowHeadersVisible = False
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProdutoNotaDataGridView.RowsDefaultCellStyle = DataGridViewCellStyle10
        Me.ProdutoNotaDataGridView.Size = New System.Drawing.Size(752, 183)
        Me.ProdutoNotaDataGridView.StandardTab = True
        Me.ProdutoNotaDataGridView.TabIndex = 627
        '
        'EmissaoMaskedTextBox
        '
        Me.EmissaoMaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.EmissaoMaskedTextBox.Enabled = False
        Me.EmissaoMaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EmissaoMaskedTextBox.Location = New System.Drawing.Point(73, 167)
        Me.EmissaoMaskedTextBox.Mask = "00/00/00"
        Me.EmissaoMaskedTextBox.Name = "EmissaoMaskedTextBox"
        Me.EmissaoMaskedTextBox.Size = New System.Drawing.Size(61, 22)
        Me.EmissaoMaskedTextBox.TabIndex = 581
        Me.EmissaoMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label63
        '
        Me.Label63.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label63.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label63.Location = New System.Drawing.Point(8, 167)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(61, 18)
        Me.Label63.TabIndex = 626
        Me.Label63.Text = "Emissão"
        '
        'DataMaskedTextBox
        '
        Me.DataMaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.DataMaskedTextBox.Enabled = False
        Me.DataMaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataMaskedTextBox.Location = New System.Drawing.Point(178, 167)
        Me.DataMaskedTextBox.Mask = "00/00/00"
        Me.DataMaskedTextBox.Name = "DataMaskedTextBox"
        Me.DataMaskedTextBox.Size = New System.Drawing.Size(61, 22)
        Me.DataMaskedTextBox.TabIndex = 582
        Me.DataMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label64
        '
        Me.Label64.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label64.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label64.Location = New System.Drawing.Point(137, 169)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(37, 18)
        Me.Label64.TabIndex = 625
        Me.Label64.Text = "Data"
        '
        'F8AlteraButton
        '
        Me.F8AlteraButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.F8AlteraButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F8AlteraButton.Image = CType(resources.GetObject("F8AlteraButton.Image"), System.Drawing.Image)
        Me.F8AlteraButton.Location = New System.Drawing.Point(452, 295)
        Me.F8AlteraButton.Name = "F8AlteraButton"
        Me.F8AlteraButton.Size = New System.Drawing.Size(100, 29)
        Me.F8AlteraButton.TabIndex = 591
        Me.F8AlteraButton.Text = "F8 Alteração"
        Me.F8AlteraButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F8AlteraButton.UseVisualStyleBackColor = True
        '
        'EstLabel
        '
        Me.EstLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.EstLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.EstLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EstLabel.Location = New System.Drawing.Point(600, 265)
        Me.EstLabel.Name = "EstLabel"
        Me.EstLabel.Size = New System.Drawing.Size(70, 22)
        Me.EstLabel.TabIndex = 615
        Me.EstLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label68
        '
        Me.Label68.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label68.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label68.Location = New System.Drawing.Point(446, 265)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(148, 22)
        Me.Label68.TabIndex = 614
        Me.Label68.Text = "Estoque/Embalagem"
        Me.Label68.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label69
        '
        Me.Label69.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label69.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label69.Location = New System.Drawing.Point(142, 268)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(87, 22)
        Me.Label69.TabIndex = 613
        Me.Label69.Text = "Substituição"
        '
        'Label70
        '
        Me.Label70.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label70.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label70.Location = New System.Drawing.Point(469, 237)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(25, 22)
        Me.Label70.TabIndex = 612
        Me.Label70.Text = "IPI"
        '
        'Label71
        '
        Me.Label71.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label71.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label71.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label71.Location = New System.Drawing.Point(12, 297)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(228, 23)
        Me.Label71.TabIndex = 611
        Me.Label71.Text = "Digitação"
        Me.Label71.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label73
        '
        Me.Label73.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label73.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label73.Location = New System.Drawing.Point(11, 267)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(48, 22)
        Me.Label73.TabIndex = 610
        Me.Label73.Text = "Isento"
        '
        'PercLabel
        '
        Me.PercLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PercLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PercLabel.Location = New System.Drawing.Point(317, 234)
        Me.PercLabel.Name = "PercLabel"
        Me.PercLabel.Size = New System.Drawing.Size(50, 22)
        Me.PercLabel.TabIndex = 609
        Me.PercLabel.Text = "%"
        Me.PercLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label75
        '
        Me.Label75.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label75.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label75.Location = New System.Drawing.Point(312, 267)
        Me.Label75.Name = "Label75"
        Me.Label75.Size = New System.Drawing.Size(52, 22)
        Me.Label75.TabIndex = 608
        Me.Label75.Text = "Outros"
        '
        'Label76
        '
        Me.Label76.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label76.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label76.Location = New System.Drawing.Point(182, 236)
        Me.Label76.Name = "Label76"
        Me.Label76.Size = New System.Drawing.Size(81, 22)
        Me.Label76.TabIndex = 607
        Me.Label76.Text = "Base ICMS"
        '
        'Label77
        '
        Me.Label77.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label77.AutoSize = True
        Me.Label77.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label77.Location = New System.Drawing.Point(16, 235)
        Me.Label77.Name = "Label77"
        Me.Label77.Size = New System.Drawing.Size(41, 16)
        Me.Label77.TabIndex = 606
        Me.Label77.Text = "Valor"
        '
        'Label81
        '
        Me.Label81.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label81.AutoSize = True
        Me.Label81.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label81.Location = New System.Drawing.Point(474, 207)
        Me.Label81.Name = "Label81"
        Me.Label81.Size = New System.Drawing.Size(68, 16)
        Me.Label81.TabIndex = 603
        Me.Label81.Text = "Recebido"
        '
        'Label82
        '
        Me.Label82.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label82.AutoSize = True
        Me.Label82.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label82.Location = New System.Drawing.Point(14, 208)
        Me.Label82.Name = "Label82"
        Me.Label82.Size = New System.Drawing.Size(58, 16)
        Me.Label82.TabIndex = 602
        Me.Label82.Text = "Produto"
        '
        'Label84
        '
        Me.Label84.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label84.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label84.Location = New System.Drawing.Point(7, 327)
        Me.Label84.Name = "Label84"
        Me.Label84.Size = New System.Drawing.Size(761, 2)
        Me.Label84.TabIndex = 601
        '
        'Label85
        '
        Me.Label85.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label85.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label85.Location = New System.Drawing.Point(7, 196)
        Me.Label85.Name = "Label85"
        Me.Label85.Size = New System.Drawing.Size(761, 2)
        Me.Label85.TabIndex = 600
        '
        'Label88
        '
        Me.Label88.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label88.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label88.Location = New System.Drawing.Point(629, 62)
        Me.Label88.Name = "Label88"
        Me.Label88.Size = New System.Drawing.Size(125, 15)
        Me.Label88.TabIndex = 624
        Me.Label88.Text = "Base ICMS Retido"
        '
        'UFComboBox
        '
        Me.UFComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UFComboBox.Enabled = False
        Me.UFComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UFComboBox.FormattingEnabled = True
        Me.UFComboBox.Location = New System.Drawing.Point(472, 166)
        Me.UFComboBox.Name = "UFComboBox"
        Me.UFComboBox.Size = New System.Drawing.Size(40, 24)
        Me.UFComboBox.TabIndex = 585
        '
        'Label92
        '
        Me.Label92.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label92.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label92.Location = New System.Drawing.Point(518, 167)
        Me.Label92.Name = "Label92"
        Me.Label92.Size = New System.Drawing.Size(37, 22)
        Me.Label92.TabIndex = 623
        Me.Label92.Text = "Nota"
        '
        'Label93
        '
        Me.Label93.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label93.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label93.Location = New System.Drawing.Point(441, 169)
        Me.Label93.Name = "Label93"
        Me.Label93.Size = New System.Drawing.Size(25, 18)
        Me.Label93.TabIndex = 622
        Me.Label93.Text = "UF"
        '
        'Label94
        '
        Me.Label94.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label94.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label94.Location = New System.Drawing.Point(242, 167)
        Me.Label94.Name = "Label94"
        Me.Label94.Size = New System.Drawing.Size(42, 22)
        Me.Label94.TabIndex = 621
        Me.Label94.Text = "Serie"
        '
        'Label95
        '
        Me.Label95.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label95.AutoSize = True
        Me.Label95.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label95.Location = New System.Drawing.Point(623, 11)
        Me.Label95.Name = "Label95"
        Me.Label95.Size = New System.Drawing.Size(123, 16)
        Me.Label95.TabIndex = 620
        Me.Label95.Text = "Inscrição Estadual"
        '
        'Label96
        '
        Me.Label96.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label96.AutoSize = True
        Me.Label96.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label96.Location = New System.Drawing.Point(402, 11)
        Me.Label96.Name = "Label96"
        Me.Label96.Size = New System.Drawing.Size(42, 16)
        Me.Label96.TabIndex = 619
        Me.Label96.Text = "CNPJ"
        '
        'Label97
        '
        Me.Label97.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label97.AutoSize = True
        Me.Label97.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label97.Location = New System.Drawing.Point(13, 11)
        Me.Label97.Name = "Label97"
        Me.Label97.Size = New System.Drawing.Size(76, 16)
        Me.Label97.TabIndex = 618
        Me.Label97.Text = "Fabricante"
        '
        'F2AlternaButton
        '
        Me.F2AlternaButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.F2AlternaButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F2AlternaButton.Location = New System.Drawing.Point(241, 295)
        Me.F2AlternaButton.Name = "F2AlternaButton"
        Me.F2AlternaButton.Size = New System.Drawing.Size(100, 28)
        Me.F2AlternaButton.TabIndex = 589
        Me.F2AlternaButton.Text = "F2 Alternativo"
        Me.F2AlternaButton.UseVisualStyleBackColor = True
        '
        'F7DadosButton
        '
        Me.F7DadosButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.F7DadosButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F7DadosButton.Image = CType(resources.GetObject("F7DadosButton.Image"), System.Drawing.Image)
        Me.F7DadosButton.Location = New System.Drawing.Point(347, 293)
        Me.F7DadosButton.Name = "F7DadosButton"
        Me.F7DadosButton.Size = New System.Drawing.Size(100, 30)
        Me.F7DadosButton.TabIndex = 590
        Me.F7DadosButton.Text = "F7 Dados"
        Me.F7DadosButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F7DadosButton.UseVisualStyleBackColor = True
        '
        'F9SairButton
        '
        Me.F9SairButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.F9SairButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9SairButton.Image = CType(resources.GetObject("F9SairButton.Image"), System.Drawing.Image)
        Me.F9SairButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9SairButton.Location = New System.Drawing.Point(558, 293)
        Me.F9SairButton.Name = "F9SairButton"
        Me.F9SairButton.Size = New System.Drawing.Size(100, 30)
        Me.F9SairButton.TabIndex = 592
        Me.F9SairButton.Text = "F9"
        Me.F9SairButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9SairButton.UseVisualStyleBackColor = True
        '
        'Label98
        '
        Me.Label98.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label98.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label98.Location = New System.Drawing.Point(674, 264)
        Me.Label98.Name = "Label98"
        Me.Label98.Size = New System.Drawing.Size(10, 22)
        Me.Label98.TabIndex = 617
        Me.Label98.Text = "/"
        '
        'EmbLabel
        '
        Me.EmbLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.EmbLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.EmbLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EmbLabel.Location = New System.Drawing.Point(689, 264)
        Me.EmbLabel.Name = "EmbLabel"
        Me.EmbLabel.Size = New System.Drawing.Size(70, 22)
        Me.EmbLabel.TabIndex = 616
        Me.EmbLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VlrDescTextBox
        '
        Me.VlrDescTextBox.Enabled = False
        Me.VlrDescTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VlrDescTextBox.Location = New System.Drawing.Point(130, 84)
        Me.VlrDescTextBox.Name = "VlrDescTextBox"
        Me.VlrDescTextBox.Size = New System.Drawing.Size(107, 22)
        Me.VlrDescTextBox.TabIndex = 569
        Me.VlrDescTextBox.Text = "0,00"
        Me.VlrDescTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FormCpa011
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 564)
        Me.Controls.Add(Me.CpaTabControl)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(800, 602)
        Me.Name = "FormCpa011"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.CpaTabControl.ResumeLayout(False)
        Me.PedidoTabPage.ResumeLayout(False)
        Me.PedidoTabPage.PerformLayout()
        CType(Me.ProdutosDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NotaTabPage.ResumeLayout(False)
        Me.NotaTabPage.PerformLayout()
        CType(Me.ProdutoNotaDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
