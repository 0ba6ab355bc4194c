Partial Class FormCpa002
    Inherits System.Windows.Forms.Form

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCpa002))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.VdaOrcLabel = New System.Windows.Forms.Label()
        Me.FocusTimer = New System.Windows.Forms.Timer(Me.components)
        Me.Label14 = New System.Windows.Forms.Label()
        Me.LojaLabel = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CompraDemLabel = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.BackupTimer = New System.Windows.Forms.Timer(Me.components)
        Me.DemMultLabel = New System.Windows.Forms.Label()
        Me.CalcSugLabel = New System.Windows.Forms.Label()
        Me.MinimoLabel = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.InformadaLabel = New System.Windows.Forms.Label()
        Me.Label = New System.Windows.Forms.Label()
        Me.DemDiaLabel = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.EstoqueLabel = New System.Windows.Forms.Label()
        Me.EstoqLabel = New System.Windows.Forms.Label()
        Me.F6Button = New System.Windows.Forms.Button()
        Me.F5Button = New System.Windows.Forms.Button()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.F7Button = New System.Windows.Forms.Button()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.TotalLabel = New System.Windows.Forms.Label()
        Me.DiasEstoqueLabel = New System.Windows.Forms.Label()
        Me.VendaLabel = New System.Windows.Forms.Label()
        Me.dtVendaLabel = New System.Windows.Forms.Label()
        Me.QtdLabel = New System.Windows.Forms.Label()
        Me.QtdGridLabel = New System.Windows.Forms.Label()
        Me.CompraLabel = New System.Windows.Forms.Label()
        Me.dtCompraLabel = New System.Windows.Forms.Label()
        Me.RankVLabel = New System.Windows.Forms.Label()
        Me.RankQLabel = New System.Windows.Forms.Label()
        Me.AbcVLabel = New System.Windows.Forms.Label()
        Me.AbcQLabel = New System.Windows.Forms.Label()
        Me.Atributo1Label = New System.Windows.Forms.Label()
        Me.MargemLabel = New System.Windows.Forms.Label()
        Me.FabricanteLabel = New System.Windows.Forms.Label()
        Me.LinhaLabel = New System.Windows.Forms.Label()
        Me.SugestaoLabel = New System.Windows.Forms.Label()
        Me.EmbalagemLabel = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ProdutoTextBox = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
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
        Me.CodigoLabel = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        CType(Me.ProdutosDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'VdaOrcLabel
        Me.VdaOrcLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VdaOrcLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VdaOrcLabel.Location = New System.Drawing.Point(515, 198)
        Me.VdaOrcLabel.Name = "VdaOrcLabel"
        Me.VdaOrcLabel.Size = New System.Drawing.Size(113, 19)
        Me.VdaOrcLabel.TabIndex = 165
        Me.VdaOrcLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'FocusTimer
        Me.FocusTimer.Interval = 150
        'Label14
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(509, 171)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(122, 16)
        Me.Label14.TabIndex = 164
        Me.Label14.Text = "Venda/Orçamento"
        'LojaLabel
        Me.LojaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LojaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LojaLabel.Location = New System.Drawing.Point(650, 217)
        Me.LojaLabel.Name = "LojaLabel"
        Me.LojaLabel.Size = New System.Drawing.Size(120, 19)
        Me.LojaLabel.TabIndex = 163
        Me.LojaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label15
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(571, 12)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(49, 16)
        Me.Label15.TabIndex = 162
        Me.Label15.Text = "Pende"
        'Label5
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(727, 118)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(38, 16)
        Me.Label5.TabIndex = 161
        Me.Label5.Text = "Itens"
        'CompraDemLabel
        Me.CompraDemLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CompraDemLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CompraDemLabel.Location = New System.Drawing.Point(728, 37)
        Me.CompraDemLabel.Name = "CompraDemLabel"
        Me.CompraDemLabel.Size = New System.Drawing.Size(40, 19)
        Me.CompraDemLabel.TabIndex = 160
        'Label13
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(424, 66)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(41, 16)
        Me.Label13.TabIndex = 159
        Me.Label13.Text = "x Dia"
        'DemMultLabel
        Me.DemMultLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DemMultLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DemMultLabel.Location = New System.Drawing.Point(432, 92)
        Me.DemMultLabel.Name = "DemMultLabel"
        Me.DemMultLabel.Size = New System.Drawing.Size(64, 19)
        Me.DemMultLabel.TabIndex = 158
        Me.DemMultLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'CalcSugLabel
        Me.CalcSugLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CalcSugLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CalcSugLabel.Location = New System.Drawing.Point(632, 36)
        Me.CalcSugLabel.Name = "CalcSugLabel"
        Me.CalcSugLabel.Size = New System.Drawing.Size(39, 19)
        Me.CalcSugLabel.TabIndex = 157
        Me.CalcSugLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'MinimoLabel
        Me.MinimoLabel.BackColor = System.Drawing.Color.White
        Me.MinimoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.MinimoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimoLabel.Location = New System.Drawing.Point(432, 195)
        Me.MinimoLabel.Name = "MinimoLabel"
        Me.MinimoLabel.Size = New System.Drawing.Size(64, 19)
        Me.MinimoLabel.TabIndex = 156
        Me.MinimoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label16
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label16.Location = New System.Drawing.Point(429, 171)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(55, 16)
        Me.Label16.TabIndex = 155
        Me.Label16.Text = "Minimo"
        'InformadaLabel
        Me.InformadaLabel.BackColor = System.Drawing.Color.White
        Me.InformadaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.InformadaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InformadaLabel.Location = New System.Drawing.Point(432, 143)
        Me.InformadaLabel.Name = "InformadaLabel"
        Me.InformadaLabel.Size = New System.Drawing.Size(64, 19)
        Me.InformadaLabel.TabIndex = 154
        Me.InformadaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label
        Me.Label.AutoSize = True
        Me.Label.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label.Location = New System.Drawing.Point(425, 118)
        Me.Label.Name = "Label"
        Me.Label.Size = New System.Drawing.Size(73, 16)
        Me.Label.TabIndex = 153
        Me.Label.Text = "Informada"
        'DemDiaLabel
        Me.DemDiaLabel.BackColor = System.Drawing.Color.White
        Me.DemDiaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DemDiaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DemDiaLabel.Location = New System.Drawing.Point(362, 92)
        Me.DemDiaLabel.Name = "DemDiaLabel"
        Me.DemDiaLabel.Size = New System.Drawing.Size(64, 19)
        Me.DemDiaLabel.TabIndex = 152
        Me.DemDiaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label12
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(359, 66)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(69, 16)
        Me.Label12.TabIndex = 151
        Me.Label12.Text = "Demanda"
        'EstoqueLabel
        Me.EstoqueLabel.BackColor = System.Drawing.Color.White
        Me.EstoqueLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.EstoqueLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EstoqueLabel.Location = New System.Drawing.Point(455, 36)
        Me.EstoqueLabel.Name = "EstoqueLabel"
        Me.EstoqueLabel.Size = New System.Drawing.Size(52, 19)
        Me.EstoqueLabel.TabIndex = 150
        Me.EstoqueLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'EstoqLabel
        Me.EstoqLabel.AutoSize = True
        Me.EstoqLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EstoqLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.EstoqLabel.Location = New System.Drawing.Point(454, 12)
        Me.EstoqLabel.Name = "EstoqLabel"
        Me.EstoqLabel.Size = New System.Drawing.Size(58, 16)
        Me.EstoqLabel.TabIndex = 149
        Me.EstoqLabel.Text = "Estoque"
        'F6Button
        Me.F6Button.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.F6Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F6Button.Image = CType(resources.GetObject("F6Button.Image"), System.Drawing.Image)
        Me.F6Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F6Button.Location = New System.Drawing.Point(233, 247)
        Me.F6Button.Name = "F6Button"
        Me.F6Button.Size = New System.Drawing.Size(101, 30)
        Me.F6Button.TabIndex = 148
        Me.F6Button.Text = "F6"
        Me.F6Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F6Button.UseVisualStyleBackColor = True
        'F5Button
        Me.F5Button.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.F5Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F5Button.Image = CType(resources.GetObject("F5Button.Image"), System.Drawing.Image)
        Me.F5Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F5Button.Location = New System.Drawing.Point(125, 247)
        Me.F5Button.Name = "F5Button"
        Me.F5Button.Size = New System.Drawing.Size(101, 30)
        Me.F5Button.TabIndex = 147
        Me.F5Button.Text = "F5"
        Me.F5Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F5Button.UseVisualStyleBackColor = True
        'Label50
        Me.Label50.AutoSize = True
        Me.Label50.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label50.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label50.Location = New System.Drawing.Point(512, 66)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(58, 16)
        Me.Label50.TabIndex = 146
        Me.Label50.Text = "Atributo"
        'Label49
        Me.Label49.AutoSize = True
        Me.Label49.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label49.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label49.Location = New System.Drawing.Point(286, 66)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(60, 16)
        Me.Label49.TabIndex = 145
        Me.Label49.Text = "Margem"
        'Label47
        Me.Label47.AutoSize = True
        Me.Label47.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label47.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label47.Location = New System.Drawing.Point(17, 66)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(76, 16)
        Me.Label47.TabIndex = 144
        Me.Label47.Text = "Fabricante"
        'F7Button
        Me.F7Button.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.F7Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F7Button.Image = CType(resources.GetObject("F7Button.Image"), System.Drawing.Image)
        Me.F7Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F7Button.Location = New System.Drawing.Point(344, 247)
        Me.F7Button.Name = "F7Button"
        Me.F7Button.Size = New System.Drawing.Size(101, 30)
        Me.F7Button.TabIndex = 97
        Me.F7Button.Text = "F7"
        Me.F7Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F7Button.UseVisualStyleBackColor = True
        'Label46
        Me.Label46.AutoSize = True
        Me.Label46.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label46.Location = New System.Drawing.Point(628, 145)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(12, 16)
        Me.Label46.TabIndex = 143
        Me.Label46.Text = "-"
        'Label45
        Me.Label45.AutoSize = True
        Me.Label45.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label45.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label45.Location = New System.Drawing.Point(555, 118)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(64, 16)
        Me.Label45.TabIndex = 142
        Me.Label45.Text = "Produtos"
        'Label44
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label44.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label44.Location = New System.Drawing.Point(647, 171)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(39, 16)
        Me.Label44.TabIndex = 141
        Me.Label44.Text = "Total"
        'Label43
        Me.Label43.AutoSize = True
        Me.Label43.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label43.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label43.Location = New System.Drawing.Point(132, 198)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(41, 16)
        Me.Label43.TabIndex = 140
        Me.Label43.Text = "Valor"
        'Label42
        Me.Label42.AutoSize = True
        Me.Label42.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label42.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label42.Location = New System.Drawing.Point(132, 144)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(42, 16)
        Me.Label42.TabIndex = 139
        Me.Label42.Text = "Qtde."
        'Label41
        Me.Label41.AutoSize = True
        Me.Label41.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label41.Location = New System.Drawing.Point(681, 13)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(89, 16)
        Me.Label41.TabIndex = 138
        Me.Label41.Text = "Dias Estoque"
        'Label39
        Me.Label39.AutoSize = True
        Me.Label39.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label39.Location = New System.Drawing.Point(295, 171)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(85, 16)
        Me.Label39.TabIndex = 137
        Me.Label39.Text = "Valor Venda"
        'Label38
        Me.Label38.AutoSize = True
        Me.Label38.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label38.Location = New System.Drawing.Point(291, 118)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(95, 16)
        Me.Label38.TabIndex = 136
        Me.Label38.Text = "Valor Compra"
        'Label37
        Me.Label37.AutoSize = True
        Me.Label37.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label37.Location = New System.Drawing.Point(179, 171)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(93, 16)
        Me.Label37.TabIndex = 135
        Me.Label37.Text = "Ultima Venda"
        'Label36
        Me.Label36.AutoSize = True
        Me.Label36.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label36.Location = New System.Drawing.Point(179, 118)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(103, 16)
        Me.Label36.TabIndex = 134
        Me.Label36.Text = "Ultima Compra"
        'Label35
        Me.Label35.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label35.Location = New System.Drawing.Point(13, 171)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(44, 19)
        Me.Label35.TabIndex = 133
        Me.Label35.Text = "ABC"
        'Label34
        Me.Label34.AutoSize = True
        Me.Label34.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label34.Location = New System.Drawing.Point(53, 171)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(60, 16)
        Me.Label34.TabIndex = 132
        Me.Label34.Text = "Ranking"
        'Label33
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label33.Location = New System.Drawing.Point(53, 118)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(60, 16)
        Me.Label33.TabIndex = 131
        Me.Label33.Text = "Ranking"
        'Label32
        Me.Label32.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label32.Location = New System.Drawing.Point(12, 118)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(44, 19)
        Me.Label32.TabIndex = 130
        Me.Label32.Text = "ABC"
        'TotalLabel
        Me.TotalLabel.BackColor = System.Drawing.Color.White
        Me.TotalLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TotalLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TotalLabel.ForeColor = System.Drawing.Color.Black
        Me.TotalLabel.Location = New System.Drawing.Point(650, 196)
        Me.TotalLabel.Name = "TotalLabel"
        Me.TotalLabel.Size = New System.Drawing.Size(120, 19)
        Me.TotalLabel.TabIndex = 129
        Me.TotalLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'DiasEstoqueLabel
        Me.DiasEstoqueLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DiasEstoqueLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DiasEstoqueLabel.Location = New System.Drawing.Point(683, 37)
        Me.DiasEstoqueLabel.Name = "DiasEstoqueLabel"
        Me.DiasEstoqueLabel.Size = New System.Drawing.Size(38, 19)
        Me.DiasEstoqueLabel.TabIndex = 128
        'VendaLabel
        Me.VendaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VendaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VendaLabel.Location = New System.Drawing.Point(294, 198)
        Me.VendaLabel.Name = "VendaLabel"
        Me.VendaLabel.Size = New System.Drawing.Size(102, 19)
        Me.VendaLabel.TabIndex = 127
        Me.VendaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'dtVendaLabel
        Me.dtVendaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dtVendaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtVendaLabel.Location = New System.Drawing.Point(183, 197)
        Me.dtVendaLabel.Name = "dtVendaLabel"
        Me.dtVendaLabel.Size = New System.Drawing.Size(93, 19)
        Me.dtVendaLabel.TabIndex = 126
        'QtdLabel
        Me.QtdLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.QtdLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QtdLabel.Location = New System.Drawing.Point(650, 144)
        Me.QtdLabel.Name = "QtdLabel"
        Me.QtdLabel.Size = New System.Drawing.Size(115, 19)
        Me.QtdLabel.TabIndex = 125
        Me.QtdLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'QtdGridLabel
        Me.QtdGridLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.QtdGridLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QtdGridLabel.Location = New System.Drawing.Point(540, 144)
        Me.QtdGridLabel.Name = "QtdGridLabel"
        Me.QtdGridLabel.Size = New System.Drawing.Size(84, 19)
        Me.QtdGridLabel.TabIndex = 124
        Me.QtdGridLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'CompraLabel
        Me.CompraLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CompraLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CompraLabel.Location = New System.Drawing.Point(295, 144)
        Me.CompraLabel.Name = "CompraLabel"
        Me.CompraLabel.Size = New System.Drawing.Size(102, 19)
        Me.CompraLabel.TabIndex = 123
        Me.CompraLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'dtCompraLabel
        Me.dtCompraLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dtCompraLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtCompraLabel.Location = New System.Drawing.Point(183, 144)
        Me.dtCompraLabel.Name = "dtCompraLabel"
        Me.dtCompraLabel.Size = New System.Drawing.Size(93, 19)
        Me.dtCompraLabel.TabIndex = 122
        'RankVLabel
        Me.RankVLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.RankVLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RankVLabel.Location = New System.Drawing.Point(54, 198)
        Me.RankVLabel.Name = "RankVLabel"
        Me.RankVLabel.Size = New System.Drawing.Size(72, 19)
        Me.RankVLabel.TabIndex = 121
        'RankQLabel
        Me.RankQLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.RankQLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RankQLabel.Location = New System.Drawing.Point(54, 144)
        Me.RankQLabel.Name = "RankQLabel"
        Me.RankQLabel.Size = New System.Drawing.Size(72, 19)
        Me.RankQLabel.TabIndex = 120
        'AbcVLabel
        Me.AbcVLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.AbcVLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AbcVLabel.Location = New System.Drawing.Point(17, 198)
        Me.AbcVLabel.Name = "AbcVLabel"
        Me.AbcVLabel.Size = New System.Drawing.Size(30, 19)
        Me.AbcVLabel.TabIndex = 119
        'AbcQLabel
        Me.AbcQLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.AbcQLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AbcQLabel.Location = New System.Drawing.Point(17, 144)
        Me.AbcQLabel.Name = "AbcQLabel"
        Me.AbcQLabel.Size = New System.Drawing.Size(30, 19)
        Me.AbcQLabel.TabIndex = 118
        'Atributo1Label
        Me.Atributo1Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Atributo1Label.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Atributo1Label.Location = New System.Drawing.Point(512, 92)
        Me.Atributo1Label.Name = "Atributo1Label"
        Me.Atributo1Label.Size = New System.Drawing.Size(116, 19)
        Me.Atributo1Label.TabIndex = 117
        'MargemLabel
        Me.MargemLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.MargemLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MargemLabel.Location = New System.Drawing.Point(287, 92)
        Me.MargemLabel.Name = "MargemLabel"
        Me.MargemLabel.Size = New System.Drawing.Size(59, 19)
        Me.MargemLabel.TabIndex = 116
        Me.MargemLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'FabricanteLabel
        Me.FabricanteLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FabricanteLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FabricanteLabel.Location = New System.Drawing.Point(17, 92)
        Me.FabricanteLabel.Name = "FabricanteLabel"
        Me.FabricanteLabel.Size = New System.Drawing.Size(264, 19)
        Me.FabricanteLabel.TabIndex = 115
        'LinhaLabel
        Me.LinhaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LinhaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinhaLabel.Location = New System.Drawing.Point(637, 92)
        Me.LinhaLabel.Name = "LinhaLabel"
        Me.LinhaLabel.Size = New System.Drawing.Size(131, 19)
        Me.LinhaLabel.TabIndex = 114
        'SugestaoLabel
        Me.SugestaoLabel.BackColor = System.Drawing.Color.White
        Me.SugestaoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SugestaoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SugestaoLabel.Location = New System.Drawing.Point(579, 36)
        Me.SugestaoLabel.Name = "SugestaoLabel"
        Me.SugestaoLabel.Size = New System.Drawing.Size(46, 19)
        Me.SugestaoLabel.TabIndex = 113
        Me.SugestaoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'EmbalagemLabel
        Me.EmbalagemLabel.BackColor = System.Drawing.Color.White
        Me.EmbalagemLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.EmbalagemLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EmbalagemLabel.Location = New System.Drawing.Point(519, 36)
        Me.EmbalagemLabel.Name = "EmbalagemLabel"
        Me.EmbalagemLabel.Size = New System.Drawing.Size(52, 19)
        Me.EmbalagemLabel.TabIndex = 112
        Me.EmbalagemLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label11
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(631, 66)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(44, 16)
        Me.Label11.TabIndex = 111
        Me.Label11.Text = "Linha"
        'Label10
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(626, 12)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(51, 16)
        Me.Label10.TabIndex = 110
        Me.Label10.Text = "Sugest"
        'Label9
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(518, 12)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(36, 16)
        Me.Label9.TabIndex = 109
        Me.Label9.Text = "Emb"
        'ProdutoTextBox
        Me.ProdutoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProdutoTextBox.Location = New System.Drawing.Point(118, 34)
        Me.ProdutoTextBox.Name = "ProdutoTextBox"
        Me.ProdutoTextBox.Size = New System.Drawing.Size(330, 22)
        Me.ProdutoTextBox.TabIndex = 95
        'Label6
        Me.Label6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(119, 12)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(75, 20)
        Me.Label6.TabIndex = 108
        Me.Label6.Text = "Produto"
        'F2Button
        Me.F2Button.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.F2Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F2Button.Image = CType(resources.GetObject("F2Button.Image"), System.Drawing.Image)
        Me.F2Button.Location = New System.Drawing.Point(18, 247)
        Me.F2Button.Name = "F2Button"
        Me.F2Button.Size = New System.Drawing.Size(101, 30)
        Me.F2Button.TabIndex = 96
        Me.F2Button.Text = "F2 Histórico"
        Me.F2Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F2Button.UseVisualStyleBackColor = True
        'F8Button
        Me.F8Button.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.F8Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F8Button.Image = CType(resources.GetObject("F8Button.Image"), System.Drawing.Image)
        Me.F8Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F8Button.Location = New System.Drawing.Point(455, 247)
        Me.F8Button.Name = "F8Button"
        Me.F8Button.Size = New System.Drawing.Size(101, 30)
        Me.F8Button.TabIndex = 98
        Me.F8Button.Text = "F8"
        Me.F8Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F8Button.UseVisualStyleBackColor = True
        'F9Button
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.Location = New System.Drawing.Point(564, 247)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(101, 30)
        Me.F9Button.TabIndex = 99
        Me.F9Button.Text = "F9"
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        'F12Button
        Me.F12Button.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.Location = New System.Drawing.Point(672, 246)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(101, 30)
        Me.F12Button.TabIndex = 100
        Me.F12Button.Text = "F12"
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        'Label4
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(6, 282)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(772, 2)
        Me.Label4.TabIndex = 107
        'ProdutosDataGridView
        Me.ProdutosDataGridView.AllowUserToAddRows = False
        Me.ProdutosDataGridView.AllowUserToDeleteRows = False
        Me.ProdutosDataGridView.AllowUserToResizeRows = False
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProdutosDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.ProdutosDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProdutosDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.ProdutosDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ProdutosDataGridView.Location = New System.Drawing.Point(14, 290)
        Me.ProdutosDataGridView.MultiSelect = False
        Me.ProdutosDataGridView.Name = "ProdutosDataGridView"
        Me.ProdutosDataGridView.RowHeadersVisible = False
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProdutosDataGridView.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.ProdutosDataGridView.Size = New System.Drawing.Size(756, 263)
        Me.ProdutosDataGridView.TabIndex = 101
        'Label3
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(6, 240)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(772, 2)
        Me.Label3.TabIndex = 106
        'Label2
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(6, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(772, 2)
        Me.Label2.TabIndex = 105
        'Label7
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(6, 558)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(772, 2)
        Me.Label7.TabIndex = 104
        'Label1
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(776, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(2, 553)
        Me.Label1.TabIndex = 103
        'Label8
        Me.Label8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.Location = New System.Drawing.Point(7, 6)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(2, 553)
        Me.Label8.TabIndex = 102
        'CodigoLabel
        Me.CodigoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CodigoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CodigoLabel.Location = New System.Drawing.Point(12, 35)
        Me.CodigoLabel.Name = "CodigoLabel"
        Me.CodigoLabel.Size = New System.Drawing.Size(101, 19)
        Me.CodigoLabel.TabIndex = 166
        Me.CodigoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'Label18
        Me.Label18.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label18.Location = New System.Drawing.Point(13, 13)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(75, 20)
        Me.Label18.TabIndex = 167
        Me.Label18.Text = "Codigo"
        'FormCpa002
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 566)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.CodigoLabel)
        Me.Controls.Add(Me.VdaOrcLabel)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.LojaLabel)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.CompraDemLabel)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.DemMultLabel)
        Me.Controls.Add(Me.CalcSugLabel)
        Me.Controls.Add(Me.MinimoLabel)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.InformadaLabel)
        Me.Controls.Add(Me.Label)
        Me.Controls.Add(Me.DemDiaLabel)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.EstoqueLabel)
        Me.Controls.Add(Me.EstoqLabel)
        Me.Controls.Add(Me.F6Button)
        Me.Controls.Add(Me.F5Button)
        Me.Controls.Add(Me.Label50)
        Me.Controls.Add(Me.Label49)
        Me.Controls.Add(Me.Label47)
        Me.Controls.Add(Me.F7Button)
        Me.Controls.Add(Me.Label46)
        Me.Controls.Add(Me.Label45)
        Me.Controls.Add(Me.Label44)
        Me.Controls.Add(Me.Label43)
        Me.Controls.Add(Me.Label42)
        Me.Controls.Add(Me.Label41)
        Me.Controls.Add(Me.Label39)
        Me.Controls.Add(Me.Label38)
        Me.Controls.Add(Me.Label37)
        Me.Controls.Add(Me.Label36)
        Me.Controls.Add(Me.Label35)
        Me.Controls.Add(Me.Label34)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.TotalLabel)
        Me.Controls.Add(Me.DiasEstoqueLabel)
        Me.Controls.Add(Me.VendaLabel)
        Me.Controls.Add(Me.dtVendaLabel)
        Me.Controls.Add(Me.QtdLabel)
        Me.Controls.Add(Me.QtdGridLabel)
        Me.Controls.Add(Me.CompraLabel)
        Me.Controls.Add(Me.dtCompraLabel)
        Me.Controls.Add(Me.RankVLabel)
        Me.Controls.Add(Me.RankQLabel)
        Me.Controls.Add(Me.AbcVLabel)
        Me.Controls.Add(Me.AbcQLabel)
        Me.Controls.Add(Me.Atributo1Label)
        Me.Controls.Add(Me.MargemLabel)
        Me.Controls.Add(Me.FabricanteLabel)
        Me.Controls.Add(Me.LinhaLabel)
        Me.Controls.Add(Me.SugestaoLabel)
        Me.Controls.Add(Me.EmbalagemLabel)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.ProdutoTextBox)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.F2Button)
        Me.Controls.Add(Me.F8Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ProdutosDataGridView)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label8)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MinimumSize = New System.Drawing.Size(800, 602)
        Me.Name = "FormCpa002"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.ProdutosDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
