Partial Class frmEnviar
    Inherits System.Windows.Forms.Form

    'NOTA: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEnviar))
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btnEnviar = New System.Windows.Forms.Button()
        Me.btnSair = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.DataEstoqueMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DataInativoMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.ProdInativoCheckBox = New System.Windows.Forms.CheckBox()
        Me.ProdAtvioCheckBox = New System.Windows.Forms.CheckBox()
        Me.CnpjCheckBox = New System.Windows.Forms.CheckBox()
        Me.InativoCheckBox = New System.Windows.Forms.CheckBox()
        Me.AtivoCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DataMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.AtualizarCheckBox = New System.Windows.Forms.CheckBox()
        Me.pbTabela = New System.Windows.Forms.ProgressBar()
        Me.chkTodos = New System.Windows.Forms.CheckBox()
        Me.chkLstTabelas = New System.Windows.Forms.CheckedListBox()
        Me.rtError = New System.Windows.Forms.RichTextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CaminhoTextBox = New System.Windows.Forms.TextBox()
        Me.TabelaLabel = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.VendadeMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.VendaAteMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.OrcamentoAteMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.OrcamentoDeMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.CompraateMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.CompradeMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.InserirCheckBox = New System.Windows.Forms.CheckBox()
        Me.VdaExisteCheckBox = New System.Windows.Forms.CheckBox()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        'StatusStrip1
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 540)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(784, 22)
        Me.StatusStrip1.TabIndex = 17
        Me.StatusStrip1.Text = "StatusStrip1"
        'ToolStripStatusLabel1
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(10, 17)
        Me.ToolStripStatusLabel1.Text = " "
        'btnEnviar
        Me.btnEnviar.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnEnviar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEnviar.Image = CType(resources.GetObject("btnEnviar.Image"), System.Drawing.Image)
        Me.btnEnviar.Location = New System.Drawing.Point(382, 509)
        Me.btnEnviar.Name = "btnEnviar"
        Me.btnEnviar.Size = New System.Drawing.Size(75, 28)
        Me.btnEnviar.TabIndex = 25
        Me.btnEnviar.Text = "F12"
        Me.btnEnviar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnEnviar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnEnviar.UseVisualStyleBackColor = True
        'btnSair
        Me.btnSair.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnSair.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSair.Image = CType(resources.GetObject("btnSair.Image"), System.Drawing.Image)
        Me.btnSair.Location = New System.Drawing.Point(294, 509)
        Me.btnSair.Name = "btnSair"
        Me.btnSair.Size = New System.Drawing.Size(78, 28)
        Me.btnSair.TabIndex = 24
        Me.btnSair.Text = "F9"
        Me.btnSair.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSair.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSair.UseVisualStyleBackColor = True
        'Label3
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Label3.Location = New System.Drawing.Point(250, 362)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(224, 23)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Sem Estoque, Sem Movimentação Desde"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'DataEstoqueMaskedTextBox
        Me.DataEstoqueMaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.DataEstoqueMaskedTextBox.Location = New System.Drawing.Point(480, 364)
        Me.DataEstoqueMaskedTextBox.Mask = "00/00/0000"
        Me.DataEstoqueMaskedTextBox.Name = "DataEstoqueMaskedTextBox"
        Me.DataEstoqueMaskedTextBox.Size = New System.Drawing.Size(72, 20)
        Me.DataEstoqueMaskedTextBox.TabIndex = 11
        Me.DataEstoqueMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.DataEstoqueMaskedTextBox.ValidatingType = GetType(Date)
        'Label2
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Label2.Location = New System.Drawing.Point(250, 387)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(224, 23)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Inativo, Sem Estoque e Movimentação Desde"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'DataInativoMaskedTextBox
        Me.DataInativoMaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.DataInativoMaskedTextBox.Location = New System.Drawing.Point(480, 388)
        Me.DataInativoMaskedTextBox.Mask = "00/00/0000"
        Me.DataInativoMaskedTextBox.Name = "DataInativoMaskedTextBox"
        Me.DataInativoMaskedTextBox.Size = New System.Drawing.Size(72, 20)
        Me.DataInativoMaskedTextBox.TabIndex = 13
        Me.DataInativoMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.DataInativoMaskedTextBox.ValidatingType = GetType(Date)
        'ProdInativoCheckBox
        Me.ProdInativoCheckBox.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ProdInativoCheckBox.AutoSize = True
        Me.ProdInativoCheckBox.Checked = True
        Me.ProdInativoCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ProdInativoCheckBox.ForeColor = System.Drawing.Color.Red
        Me.ProdInativoCheckBox.Location = New System.Drawing.Point(148, 392)
        Me.ProdInativoCheckBox.Name = "ProdInativoCheckBox"
        Me.ProdInativoCheckBox.Size = New System.Drawing.Size(58, 17)
        Me.ProdInativoCheckBox.TabIndex = 9
        Me.ProdInativoCheckBox.Text = "Inativo"
        Me.ProdInativoCheckBox.UseVisualStyleBackColor = True
        'ProdAtvioCheckBox
        Me.ProdAtvioCheckBox.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ProdAtvioCheckBox.AutoSize = True
        Me.ProdAtvioCheckBox.Checked = True
        Me.ProdAtvioCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ProdAtvioCheckBox.ForeColor = System.Drawing.Color.Red
        Me.ProdAtvioCheckBox.Location = New System.Drawing.Point(147, 369)
        Me.ProdAtvioCheckBox.Name = "ProdAtvioCheckBox"
        Me.ProdAtvioCheckBox.Size = New System.Drawing.Size(50, 17)
        Me.ProdAtvioCheckBox.TabIndex = 8
        Me.ProdAtvioCheckBox.Text = "Ativo"
        Me.ProdAtvioCheckBox.UseVisualStyleBackColor = True
        'CnpjCheckBox
        Me.CnpjCheckBox.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.CnpjCheckBox.AutoSize = True
        Me.CnpjCheckBox.ForeColor = System.Drawing.Color.Black
        Me.CnpjCheckBox.Location = New System.Drawing.Point(7, 415)
        Me.CnpjCheckBox.Name = "CnpjCheckBox"
        Me.CnpjCheckBox.Size = New System.Drawing.Size(188, 17)
        Me.CnpjCheckBox.TabIndex = 14
        Me.CnpjCheckBox.Text = "Somente Cliente Com CNPJ \ CPF"
        Me.CnpjCheckBox.UseVisualStyleBackColor = True
        'InativoCheckBox
        Me.InativoCheckBox.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.InativoCheckBox.AutoSize = True
        Me.InativoCheckBox.Checked = True
        Me.InativoCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.InativoCheckBox.ForeColor = System.Drawing.Color.Red
        Me.InativoCheckBox.Location = New System.Drawing.Point(301, 414)
        Me.InativoCheckBox.Name = "InativoCheckBox"
        Me.InativoCheckBox.Size = New System.Drawing.Size(58, 17)
        Me.InativoCheckBox.TabIndex = 16
        Me.InativoCheckBox.Text = "Inativo"
        Me.InativoCheckBox.UseVisualStyleBackColor = True
        'AtivoCheckBox
        Me.AtivoCheckBox.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.AtivoCheckBox.AutoSize = True
        Me.AtivoCheckBox.Checked = True
        Me.AtivoCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AtivoCheckBox.ForeColor = System.Drawing.Color.Red
        Me.AtivoCheckBox.Location = New System.Drawing.Point(230, 415)
        Me.AtivoCheckBox.Name = "AtivoCheckBox"
        Me.AtivoCheckBox.Size = New System.Drawing.Size(50, 17)
        Me.AtivoCheckBox.TabIndex = 15
        Me.AtivoCheckBox.Text = "Ativo"
        Me.AtivoCheckBox.UseVisualStyleBackColor = True
        'Label1
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(378, 416)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 13)
        Me.Label1.TabIndex = 32
        Me.Label1.Text = "Dados Apartir De"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'DataMaskedTextBox
        Me.DataMaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.DataMaskedTextBox.Location = New System.Drawing.Point(479, 411)
        Me.DataMaskedTextBox.Mask = "00/00/0000"
        Me.DataMaskedTextBox.Name = "DataMaskedTextBox"
        Me.DataMaskedTextBox.Size = New System.Drawing.Size(72, 20)
        Me.DataMaskedTextBox.TabIndex = 17
        Me.DataMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.DataMaskedTextBox.ValidatingType = GetType(Date)
        'AtualizarCheckBox
        Me.AtualizarCheckBox.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.AtualizarCheckBox.AutoSize = True
        Me.AtualizarCheckBox.Checked = True
        Me.AtualizarCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AtualizarCheckBox.Location = New System.Drawing.Point(7, 369)
        Me.AtualizarCheckBox.Name = "AtualizarCheckBox"
        Me.AtualizarCheckBox.Size = New System.Drawing.Size(106, 17)
        Me.AtualizarCheckBox.TabIndex = 6
        Me.AtualizarCheckBox.Text = "Atualizar Produto"
        Me.AtualizarCheckBox.UseVisualStyleBackColor = True
        'pbTabela
        Me.pbTabela.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbTabela.Location = New System.Drawing.Point(6, 464)
        Me.pbTabela.Name = "pbTabela"
        Me.pbTabela.Size = New System.Drawing.Size(771, 23)
        Me.pbTabela.TabIndex = 28
        'chkTodos
        Me.chkTodos.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.chkTodos.AutoSize = True
        Me.chkTodos.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTodos.Location = New System.Drawing.Point(9, 151)
        Me.chkTodos.Name = "chkTodos"
        Me.chkTodos.Size = New System.Drawing.Size(69, 17)
        Me.chkTodos.TabIndex = 2
        Me.chkTodos.Text = "TODOS"
        Me.chkTodos.UseVisualStyleBackColor = True
        'chkLstTabelas
        Me.chkLstTabelas.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkLstTabelas.CheckOnClick = True
        Me.chkLstTabelas.ColumnWidth = 200
        Me.chkLstTabelas.FormattingEnabled = True
        Me.chkLstTabelas.Items.AddRange(New Object() {"Atributo 1", "Atributo 2", "Grupo", "Acompanhamento De Produto", "Apresentação De Produto", "CFOP", "Classificacao", "Cliente", "Endereco", "Icms_Entrada", "Icms_Saida", "Linhas de Produtos", "MVA", "Tipos de Fabricantes", "Financeiro", "Fabricantes/Fornecedores", "Tipo_Produto", "Produto Básico", "Produto Estoque", "Produto Kit", "Código Alternativo", "Detalhe Produto", "Promoção", "Arquivo Magnético", "Bancos", "Consulta de Cheque", "Curvas", "Gavetas", "Gerenciador Tef", "Grupo de Comissão", "Impressoras de Cheque ", "Impressoras Fiscais ", "Milhagem/Prêmios", "Motivos de Estorno", "Parâmetros", "Parcela Crediário", "PBM", "Psicotrópicos", "Plano de Contas", "Tipo de Livros", "Tipo de Receituário", "Usuários", "Via - Aplicação Injetáveis", "Milhas", "Lote/Validade", "Controlado", "CEP", "Dados Comissão", "Vendas", "Orçamentos", "Compras", "Pedido"})
        Me.chkLstTabelas.Location = New System.Drawing.Point(6, 173)
        Me.chkLstTabelas.MultiColumn = True
        Me.chkLstTabelas.Name = "chkLstTabelas"
        Me.chkLstTabelas.Size = New System.Drawing.Size(771, 169)
        Me.chkLstTabelas.TabIndex = 3
        'rtError
        Me.rtError.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtError.Location = New System.Drawing.Point(8, 37)
        Me.rtError.Name = "rtError"
        Me.rtError.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.rtError.Size = New System.Drawing.Size(767, 109)
        Me.rtError.TabIndex = 1
        Me.rtError.Text = ""
        'Label4
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(13, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(79, 20)
        Me.Label4.TabIndex = 41
        Me.Label4.Text = "Caminho"
        'CaminhoTextBox
        Me.CaminhoTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CaminhoTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CaminhoTextBox.Location = New System.Drawing.Point(115, 6)
        Me.CaminhoTextBox.Name = "CaminhoTextBox"
        Me.CaminhoTextBox.Size = New System.Drawing.Size(657, 26)
        Me.CaminhoTextBox.TabIndex = 0
        'TabelaLabel
        Me.TabelaLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabelaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TabelaLabel.Location = New System.Drawing.Point(5, 492)
        Me.TabelaLabel.Name = "TabelaLabel"
        Me.TabelaLabel.Size = New System.Drawing.Size(774, 13)
        Me.TabelaLabel.TabIndex = 42
        Me.TabelaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'Label5
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(7, 444)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(43, 13)
        Me.Label5.TabIndex = 44
        Me.Label5.Text = "Vendas"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'VendadeMaskedTextBox
        Me.VendadeMaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.VendadeMaskedTextBox.Location = New System.Drawing.Point(56, 439)
        Me.VendadeMaskedTextBox.Mask = "00/00/0000"
        Me.VendadeMaskedTextBox.Name = "VendadeMaskedTextBox"
        Me.VendadeMaskedTextBox.Size = New System.Drawing.Size(72, 20)
        Me.VendadeMaskedTextBox.TabIndex = 18
        Me.VendadeMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.VendadeMaskedTextBox.ValidatingType = GetType(Date)
        'Label6
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(134, 444)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(23, 13)
        Me.Label6.TabIndex = 45
        Me.Label6.Text = "Até"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'VendaAteMaskedTextBox
        Me.VendaAteMaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.VendaAteMaskedTextBox.Location = New System.Drawing.Point(163, 439)
        Me.VendaAteMaskedTextBox.Mask = "00/00/0000"
        Me.VendaAteMaskedTextBox.Name = "VendaAteMaskedTextBox"
        Me.VendaAteMaskedTextBox.Size = New System.Drawing.Size(72, 20)
        Me.VendaAteMaskedTextBox.TabIndex = 19
        Me.VendaAteMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.VendaAteMaskedTextBox.ValidatingType = GetType(Date)
        'OrcamentoAteMaskedTextBox
        Me.OrcamentoAteMaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.OrcamentoAteMaskedTextBox.Location = New System.Drawing.Point(442, 437)
        Me.OrcamentoAteMaskedTextBox.Mask = "00/00/0000"
        Me.OrcamentoAteMaskedTextBox.Name = "OrcamentoAteMaskedTextBox"
        Me.OrcamentoAteMaskedTextBox.Size = New System.Drawing.Size(72, 20)
        Me.OrcamentoAteMaskedTextBox.TabIndex = 21
        Me.OrcamentoAteMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.OrcamentoAteMaskedTextBox.ValidatingType = GetType(Date)
        'Label7
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(413, 442)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(23, 13)
        Me.Label7.TabIndex = 49
        Me.Label7.Text = "Até"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'Label8
        Me.Label8.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(265, 441)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(64, 13)
        Me.Label8.TabIndex = 48
        Me.Label8.Text = "Orçamentos"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'OrcamentoDeMaskedTextBox
        Me.OrcamentoDeMaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.OrcamentoDeMaskedTextBox.Location = New System.Drawing.Point(335, 437)
        Me.OrcamentoDeMaskedTextBox.Mask = "00/00/0000"
        Me.OrcamentoDeMaskedTextBox.Name = "OrcamentoDeMaskedTextBox"
        Me.OrcamentoDeMaskedTextBox.Size = New System.Drawing.Size(72, 20)
        Me.OrcamentoDeMaskedTextBox.TabIndex = 20
        Me.OrcamentoDeMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.OrcamentoDeMaskedTextBox.ValidatingType = GetType(Date)
        'CompraateMaskedTextBox
        Me.CompraateMaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.CompraateMaskedTextBox.Location = New System.Drawing.Point(700, 435)
        Me.CompraateMaskedTextBox.Mask = "00/00/0000"
        Me.CompraateMaskedTextBox.Name = "CompraateMaskedTextBox"
        Me.CompraateMaskedTextBox.Size = New System.Drawing.Size(72, 20)
        Me.CompraateMaskedTextBox.TabIndex = 23
        Me.CompraateMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.CompraateMaskedTextBox.ValidatingType = GetType(Date)
        'Label9
        Me.Label9.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(671, 440)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(23, 13)
        Me.Label9.TabIndex = 53
        Me.Label9.Text = "Até"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'Label10
        Me.Label10.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(538, 439)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(48, 13)
        Me.Label10.TabIndex = 52
        Me.Label10.Text = "Compras"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'CompradeMaskedTextBox
        Me.CompradeMaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.CompradeMaskedTextBox.Location = New System.Drawing.Point(593, 435)
        Me.CompradeMaskedTextBox.Mask = "00/00/0000"
        Me.CompradeMaskedTextBox.Name = "CompradeMaskedTextBox"
        Me.CompradeMaskedTextBox.Size = New System.Drawing.Size(72, 20)
        Me.CompradeMaskedTextBox.TabIndex = 22
        Me.CompradeMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.CompradeMaskedTextBox.ValidatingType = GetType(Date)
        'InserirCheckBox
        Me.InserirCheckBox.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.InserirCheckBox.AutoSize = True
        Me.InserirCheckBox.Checked = True
        Me.InserirCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.InserirCheckBox.Location = New System.Drawing.Point(6, 390)
        Me.InserirCheckBox.Name = "InserirCheckBox"
        Me.InserirCheckBox.Size = New System.Drawing.Size(94, 17)
        Me.InserirCheckBox.TabIndex = 7
        Me.InserirCheckBox.Text = "Inserir Produto"
        Me.InserirCheckBox.UseVisualStyleBackColor = True
        'VdaExisteCheckBox
        Me.VdaExisteCheckBox.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.VdaExisteCheckBox.AutoSize = True
        Me.VdaExisteCheckBox.Location = New System.Drawing.Point(5, 346)
        Me.VdaExisteCheckBox.Name = "VdaExisteCheckBox"
        Me.VdaExisteCheckBox.Size = New System.Drawing.Size(136, 17)
        Me.VdaExisteCheckBox.TabIndex = 54
        Me.VdaExisteCheckBox.Text = "Ignora Venda Existente"
        Me.VdaExisteCheckBox.UseVisualStyleBackColor = True
        'frmEnviar
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.Controls.Add(Me.VdaExisteCheckBox)
        Me.Controls.Add(Me.InserirCheckBox)
        Me.Controls.Add(Me.CompraateMaskedTextBox)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.CompradeMaskedTextBox)
        Me.Controls.Add(Me.OrcamentoAteMaskedTextBox)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.OrcamentoDeMaskedTextBox)
        Me.Controls.Add(Me.VendaAteMaskedTextBox)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.VendadeMaskedTextBox)
        Me.Controls.Add(Me.TabelaLabel)
        Me.Controls.Add(Me.CaminhoTextBox)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.rtError)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.DataEstoqueMaskedTextBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.DataInativoMaskedTextBox)
        Me.Controls.Add(Me.ProdInativoCheckBox)
        Me.Controls.Add(Me.ProdAtvioCheckBox)
        Me.Controls.Add(Me.CnpjCheckBox)
        Me.Controls.Add(Me.InativoCheckBox)
        Me.Controls.Add(Me.AtivoCheckBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DataMaskedTextBox)
        Me.Controls.Add(Me.AtualizarCheckBox)
        Me.Controls.Add(Me.pbTabela)
        Me.Controls.Add(Me.chkTodos)
        Me.Controls.Add(Me.chkLstTabelas)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.btnEnviar)
        Me.Controls.Add(Me.btnSair)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "frmEnviar"
        Me.RightToLeftLayout = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Conversor Welsarel Online"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As ToolStripStatusLabel
    Friend WithEvents btnEnviar As Button
    Friend WithEvents btnSair As Button
End Class
