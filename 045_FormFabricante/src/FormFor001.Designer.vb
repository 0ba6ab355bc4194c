Partial Class FormFor001
    Inherits System.Windows.Forms.Form

    'NOTA: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormFor001))
        Me.PedidoCnaoRadioButton = New System.Windows.Forms.RadioButton()
        Me.NotaCnaoRadioButton = New System.Windows.Forms.RadioButton()
        Me.NotaCsimRadioButton = New System.Windows.Forms.RadioButton()
        Me.PrecoCsimRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.EspecialidadeTextBox = New System.Windows.Forms.TextBox()
        Me.NotaNaoRadioButton = New System.Windows.Forms.RadioButton()
        Me.PedidoCLabel = New System.Windows.Forms.Label()
        Me.PCviasistemaLabel = New System.Windows.Forms.Label()
        Me.PedidoNaoRadioButton = New System.Windows.Forms.RadioButton()
        Me.PedidoSimRadioButton = New System.Windows.Forms.RadioButton()
        Me.PedidoLabel = New System.Windows.Forms.Label()
        Me.PedidoCsimRadioButton = New System.Windows.Forms.RadioButton()
        Me.NotaSimRadioButton = New System.Windows.Forms.RadioButton()
        Me.DescontoButton = New System.Windows.Forms.Button()
        Me.NotaCPanel = New System.Windows.Forms.Panel()
        Me.EstoqueNaoRadioButton = New System.Windows.Forms.RadioButton()
        Me.EstoqueSimRadioButton = New System.Windows.Forms.RadioButton()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.EstiqueLabel1 = New System.Windows.Forms.Label()
        Me.ProdutosButton = New System.Windows.Forms.Button()
        Me.ConsignadoPanel = New System.Windows.Forms.Panel()
        Me.ConsignadoNaoRadioButton = New System.Windows.Forms.RadioButton()
        Me.ConsignadoSimRadioButton = New System.Windows.Forms.RadioButton()
        Me.ConsiguinadoLabel = New System.Windows.Forms.Label()
        Me.NotaLabel = New System.Windows.Forms.Label()
        Me.PrecoCnaoRadioButton = New System.Windows.Forms.RadioButton()
        Me.EspecialidadeLabel = New System.Windows.Forms.Label()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.NotaTextBox = New System.Windows.Forms.TextBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.PedidoCPanel = New System.Windows.Forms.Panel()
        Me.PrecoCPanel = New System.Windows.Forms.Panel()
        Me.CInternoTextBox = New System.Windows.Forms.TextBox()
        Me.CinternoLabel = New System.Windows.Forms.Label()
        Me.RazaoTextBox = New System.Windows.Forms.TextBox()
        Me.DescricaoLabel = New System.Windows.Forms.Label()
        Me.TipoFabComboBox = New System.Windows.Forms.ComboBox()
        Me.TipoLabel = New System.Windows.Forms.Label()
        Me.DescricaoTextBox = New System.Windows.Forms.TextBox()
        Me.CodigoTextBox = New System.Windows.Forms.TextBox()
        Me.CodigoLabel = New System.Windows.Forms.Label()
        Me.PedidoReceberTextBox = New System.Windows.Forms.TextBox()
        Me.PedidoEnviarTextBox = New System.Windows.Forms.TextBox()
        Me.PrecoTextBox = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PreconaoRadioButton = New System.Windows.Forms.RadioButton()
        Me.PrecosimRadioButton = New System.Windows.Forms.RadioButton()
        Me.PrecoLabel = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.AtivaButton = New System.Windows.Forms.Button()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F4Button = New System.Windows.Forms.Button()
        Me.ExcluirButton = New System.Windows.Forms.Button()
        Me.CancelarButton = New System.Windows.Forms.Button()
        Me.F7Button = New System.Windows.Forms.Button()
        Me.F3Button = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FaxLabel1 = New System.Windows.Forms.Label()
        Me.FaxdddTextBox = New System.Windows.Forms.TextBox()
        Me.FaxNroTextBox = New System.Windows.Forms.TextBox()
        Me.TelNroTextBox = New System.Windows.Forms.TextBox()
        Me.TeldddTextBox = New System.Windows.Forms.TextBox()
        Me.TelefoneLabel = New System.Windows.Forms.Label()
        Me.CelNroTextBox = New System.Windows.Forms.TextBox()
        Me.CeldddTextBox = New System.Windows.Forms.TextBox()
        Me.CelularLabel = New System.Windows.Forms.Label()
        Me.BancoTextBox = New System.Windows.Forms.TextBox()
        Me.BancoLabel = New System.Windows.Forms.Label()
        Me.ContaCorrenteTextBox = New System.Windows.Forms.TextBox()
        Me.ContaCorrenteLabel = New System.Windows.Forms.Label()
        Me.AgenciaTextBox = New System.Windows.Forms.TextBox()
        Me.AgenciaLabel = New System.Windows.Forms.Label()
        Me.CpfCnpjTextBox = New System.Windows.Forms.TextBox()
        Me.CpfCnpjLabel = New System.Windows.Forms.Label()
        Me.IeCcmTextBox = New System.Windows.Forms.TextBox()
        Me.IeLabel = New System.Windows.Forms.Label()
        Me.OrgaoTextBox = New System.Windows.Forms.TextBox()
        Me.OrgaoLabel = New System.Windows.Forms.Label()
        Me.EstadoTextBox = New System.Windows.Forms.TextBox()
        Me.EstadoLabel = New System.Windows.Forms.Label()
        Me.CepTextBox = New System.Windows.Forms.TextBox()
        Me.CepLabel = New System.Windows.Forms.Label()
        Me.BairroTextBox = New System.Windows.Forms.TextBox()
        Me.BairroLabel = New System.Windows.Forms.Label()
        Me.EnderecoTextBox = New System.Windows.Forms.TextBox()
        Me.EnderecoLabel = New System.Windows.Forms.Label()
        Me.CidadeTextBox = New System.Windows.Forms.TextBox()
        Me.CidadeLabel = New System.Windows.Forms.Label()
        Me.EstadoComboBox = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.F5Button = New System.Windows.Forms.Button()
        Me.EmailTextBox = New System.Windows.Forms.TextBox()
        Me.EmailLabel = New System.Windows.Forms.Label()
        Me.SiteTextBox = New System.Windows.Forms.TextBox()
        Me.SiteLabel = New System.Windows.Forms.Label()
        Me.F11Button = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CadastroCheckBox = New System.Windows.Forms.CheckBox()
        Me.AtualizarCheckBox = New System.Windows.Forms.CheckBox()
        Me.ProgramaLabel = New System.Windows.Forms.Label()
        Me.ProgramaTextBox = New System.Windows.Forms.TextBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.TxtNaoRadioButton = New System.Windows.Forms.RadioButton()
        Me.TxtSimRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.ParamEnviarTextBox = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.ParamReceberTextBox = New System.Windows.Forms.TextBox()
        Me.NotaCPanel.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.ConsignadoPanel.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.PedidoCPanel.SuspendLayout()
        Me.PrecoCPanel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'PedidoCnaoRadioButton
        '
        Me.PedidoCnaoRadioButton.AutoSize = True
        Me.PedidoCnaoRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PedidoCnaoRadioButton.Location = New System.Drawing.Point(157, 5)
        Me.PedidoCnaoRadioButton.Name = "PedidoCnaoRadioButton"
        Me.PedidoCnaoRadioButton.Size = New System.Drawing.Size(47, 19)
        Me.PedidoCnaoRadioButton.TabIndex = 2
        Me.PedidoCnaoRadioButton.TabStop = True
        Me.PedidoCnaoRadioButton.Text = "Não"
        Me.PedidoCnaoRadioButton.UseVisualStyleBackColor = True
        '
        'NotaCnaoRadioButton
        '
        Me.NotaCnaoRadioButton.AutoSize = True
        Me.NotaCnaoRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NotaCnaoRadioButton.Location = New System.Drawing.Point(175, 8)
        Me.NotaCnaoRadioButton.Name = "NotaCnaoRadioButton"
        Me.NotaCnaoRadioButton.Size = New System.Drawing.Size(47, 19)
        Me.NotaCnaoRadioButton.TabIndex = 2
        Me.NotaCnaoRadioButton.TabStop = True
        Me.NotaCnaoRadioButton.Text = "Não"
        Me.NotaCnaoRadioButton.UseVisualStyleBackColor = True
        '
        'NotaCsimRadioButton
        '
        Me.NotaCsimRadioButton.AutoSize = True
        Me.NotaCsimRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NotaCsimRadioButton.Location = New System.Drawing.Point(124, 8)
        Me.NotaCsimRadioButton.Name = "NotaCsimRadioButton"
        Me.NotaCsimRadioButton.Size = New System.Drawing.Size(47, 19)
        Me.NotaCsimRadioButton.TabIndex = 1
        Me.NotaCsimRadioButton.TabStop = True
        Me.NotaCsimRadioButton.Text = "Sim"
        Me.NotaCsimRadioButton.UseVisualStyleBackColor = True
        '
        'PrecoCsimRadioButton
        '
        Me.PrecoCsimRadioButton.AutoSize = True
        Me.PrecoCsimRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrecoCsimRadioButton.Location = New System.Drawing.Point(122, 9)
        Me.PrecoCsimRadioButton.Name = "PrecoCsimRadioButton"
        Me.PrecoCsimRadioButton.Size = New System.Drawing.Size(47, 19)
        Me.PrecoCsimRadioButton.TabIndex = 1
        Me.PrecoCsimRadioButton.TabStop = True
        Me.PrecoCsimRadioButton.Text = "Sim"
        Me.PrecoCsimRadioButton.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(7, 10)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(89, 15)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "Outro Sistema"
        '
        'EspecialidadeTextBox
        '
        Me.EspecialidadeTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EspecialidadeTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EspecialidadeTextBox.Location = New System.Drawing.Point(119, 78)
        Me.EspecialidadeTextBox.MaxLength = 25
        Me.EspecialidadeTextBox.Name = "EspecialidadeTextBox"
        Me.EspecialidadeTextBox.Size = New System.Drawing.Size(310, 22)
        Me.EspecialidadeTextBox.TabIndex = 6
        '
        'NotaNaoRadioButton
        '
        Me.NotaNaoRadioButton.AutoSize = True
        Me.NotaNaoRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NotaNaoRadioButton.Location = New System.Drawing.Point(160, 8)
        Me.NotaNaoRadioButton.Name = "NotaNaoRadioButton"
        Me.NotaNaoRadioButton.Size = New System.Drawing.Size(47, 19)
        Me.NotaNaoRadioButton.TabIndex = 2
        Me.NotaNaoRadioButton.TabStop = True
        Me.NotaNaoRadioButton.Text = "Não"
        Me.NotaNaoRadioButton.UseVisualStyleBackColor = True
        '
        'PedidoCLabel
        '
        Me.PedidoCLabel.AutoSize = True
        Me.PedidoCLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PedidoCLabel.Location = New System.Drawing.Point(7, 7)
        Me.PedidoCLabel.Name = "PedidoCLabel"
        Me.PedidoCLabel.Size = New System.Drawing.Size(89, 15)
        Me.PedidoCLabel.TabIndex = 0
        Me.PedidoCLabel.Text = "Outro Sistema"
        '
        'PCviasistemaLabel
        '
        Me.PCviasistemaLabel.AutoSize = True
        Me.PCviasistemaLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PCviasistemaLabel.Location = New System.Drawing.Point(7, 11)
        Me.PCviasistemaLabel.Name = "PCviasistemaLabel"
        Me.PCviasistemaLabel.Size = New System.Drawing.Size(89, 15)
        Me.PCviasistemaLabel.TabIndex = 0
        Me.PCviasistemaLabel.Text = "Outro Sistema"
        '
        'PedidoNaoRadioButton
        '
        Me.PedidoNaoRadioButton.AutoSize = True
        Me.PedidoNaoRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PedidoNaoRadioButton.Location = New System.Drawing.Point(116, 5)
        Me.PedidoNaoRadioButton.Name = "PedidoNaoRadioButton"
        Me.PedidoNaoRadioButton.Size = New System.Drawing.Size(47, 19)
        Me.PedidoNaoRadioButton.TabIndex = 2
        Me.PedidoNaoRadioButton.TabStop = True
        Me.PedidoNaoRadioButton.Text = "Não"
        Me.PedidoNaoRadioButton.UseVisualStyleBackColor = True
        '
        'PedidoSimRadioButton
        '
        Me.PedidoSimRadioButton.AutoSize = True
        Me.PedidoSimRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PedidoSimRadioButton.Location = New System.Drawing.Point(63, 5)
        Me.PedidoSimRadioButton.Name = "PedidoSimRadioButton"
        Me.PedidoSimRadioButton.Size = New System.Drawing.Size(47, 19)
        Me.PedidoSimRadioButton.TabIndex = 1
        Me.PedidoSimRadioButton.TabStop = True
        Me.PedidoSimRadioButton.Text = "Sim"
        Me.PedidoSimRadioButton.UseVisualStyleBackColor = True
        '
        'PedidoLabel
        '
        Me.PedidoLabel.AutoSize = True
        Me.PedidoLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PedidoLabel.Location = New System.Drawing.Point(6, 7)
        Me.PedidoLabel.Name = "PedidoLabel"
        Me.PedidoLabel.Size = New System.Drawing.Size(46, 15)
        Me.PedidoLabel.TabIndex = 0
        Me.PedidoLabel.Text = "Pedido"
        '
        'PedidoCsimRadioButton
        '
        Me.PedidoCsimRadioButton.AutoSize = True
        Me.PedidoCsimRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PedidoCsimRadioButton.Location = New System.Drawing.Point(101, 5)
        Me.PedidoCsimRadioButton.Name = "PedidoCsimRadioButton"
        Me.PedidoCsimRadioButton.Size = New System.Drawing.Size(47, 19)
        Me.PedidoCsimRadioButton.TabIndex = 1
        Me.PedidoCsimRadioButton.TabStop = True
        Me.PedidoCsimRadioButton.Text = "Sim"
        Me.PedidoCsimRadioButton.UseVisualStyleBackColor = True
        '
        'NotaSimRadioButton
        '
        Me.NotaSimRadioButton.AutoSize = True
        Me.NotaSimRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NotaSimRadioButton.Location = New System.Drawing.Point(109, 8)
        Me.NotaSimRadioButton.Name = "NotaSimRadioButton"
        Me.NotaSimRadioButton.Size = New System.Drawing.Size(47, 19)
        Me.NotaSimRadioButton.TabIndex = 1
        Me.NotaSimRadioButton.TabStop = True
        Me.NotaSimRadioButton.Text = "Sim"
        Me.NotaSimRadioButton.UseVisualStyleBackColor = True
        '
        'DescontoButton
        '
        Me.DescontoButton.AllowDrop = True
        Me.DescontoButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescontoButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescontoButton.Location = New System.Drawing.Point(563, 469)
        Me.DescontoButton.Name = "DescontoButton"
        Me.DescontoButton.Size = New System.Drawing.Size(92, 26)
        Me.DescontoButton.TabIndex = 47
        Me.DescontoButton.Text = "Desconto"
        Me.DescontoButton.UseVisualStyleBackColor = True
        '
        'NotaCPanel
        '
        Me.NotaCPanel.Controls.Add(Me.NotaCnaoRadioButton)
        Me.NotaCPanel.Controls.Add(Me.NotaCsimRadioButton)
        Me.NotaCPanel.Controls.Add(Me.Label13)
        Me.NotaCPanel.Enabled = False
        Me.NotaCPanel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NotaCPanel.Location = New System.Drawing.Point(229, 420)
        Me.NotaCPanel.Name = "NotaCPanel"
        Me.NotaCPanel.Size = New System.Drawing.Size(229, 34)
        Me.NotaCPanel.TabIndex = 43
        '
        'EstoqueNaoRadioButton
        '
        Me.EstoqueNaoRadioButton.AutoSize = True
        Me.EstoqueNaoRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EstoqueNaoRadioButton.Location = New System.Drawing.Point(190, 4)
        Me.EstoqueNaoRadioButton.Name = "EstoqueNaoRadioButton"
        Me.EstoqueNaoRadioButton.Size = New System.Drawing.Size(47, 19)
        Me.EstoqueNaoRadioButton.TabIndex = 2
        Me.EstoqueNaoRadioButton.TabStop = True
        Me.EstoqueNaoRadioButton.Text = "Não"
        Me.EstoqueNaoRadioButton.UseVisualStyleBackColor = True
        '
        'EstoqueSimRadioButton
        '
        Me.EstoqueSimRadioButton.AutoSize = True
        Me.EstoqueSimRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EstoqueSimRadioButton.Location = New System.Drawing.Point(135, 4)
        Me.EstoqueSimRadioButton.Name = "EstoqueSimRadioButton"
        Me.EstoqueSimRadioButton.Size = New System.Drawing.Size(47, 19)
        Me.EstoqueSimRadioButton.TabIndex = 1
        Me.EstoqueSimRadioButton.TabStop = True
        Me.EstoqueSimRadioButton.Text = "Sim"
        Me.EstoqueSimRadioButton.UseVisualStyleBackColor = True
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.EstoqueNaoRadioButton)
        Me.Panel8.Controls.Add(Me.EstoqueSimRadioButton)
        Me.Panel8.Controls.Add(Me.EstiqueLabel1)
        Me.Panel8.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel8.Location = New System.Drawing.Point(6, 384)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(241, 26)
        Me.Panel8.TabIndex = 39
        '
        'EstiqueLabel1
        '
        Me.EstiqueLabel1.AutoSize = True
        Me.EstiqueLabel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.EstiqueLabel1.Location = New System.Drawing.Point(6, 6)
        Me.EstiqueLabel1.Name = "EstiqueLabel1"
        Me.EstiqueLabel1.Size = New System.Drawing.Size(124, 15)
        Me.EstiqueLabel1.TabIndex = 0
        Me.EstiqueLabel1.Text = "Estoque no Relatório"
        '
        'ProdutosButton
        '
        Me.ProdutosButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProdutosButton.Enabled = False
        Me.ProdutosButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProdutosButton.Location = New System.Drawing.Point(462, 469)
        Me.ProdutosButton.Name = "ProdutosButton"
        Me.ProdutosButton.Size = New System.Drawing.Size(92, 26)
        Me.ProdutosButton.TabIndex = 46
        Me.ProdutosButton.Text = "Produtos"
        Me.ProdutosButton.UseVisualStyleBackColor = True
        Me.ProdutosButton.Visible = False
        '
        'ConsignadoPanel
        '
        Me.ConsignadoPanel.Controls.Add(Me.ConsignadoNaoRadioButton)
        Me.ConsignadoPanel.Controls.Add(Me.ConsignadoSimRadioButton)
        Me.ConsignadoPanel.Controls.Add(Me.ConsiguinadoLabel)
        Me.ConsignadoPanel.Enabled = False
        Me.ConsignadoPanel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConsignadoPanel.Location = New System.Drawing.Point(6, 465)
        Me.ConsignadoPanel.Name = "ConsignadoPanel"
        Me.ConsignadoPanel.Size = New System.Drawing.Size(405, 34)
        Me.ConsignadoPanel.TabIndex = 45
        Me.ConsignadoPanel.Visible = False
        '
        'ConsignadoNaoRadioButton
        '
        Me.ConsignadoNaoRadioButton.AutoSize = True
        Me.ConsignadoNaoRadioButton.Enabled = False
        Me.ConsignadoNaoRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConsignadoNaoRadioButton.Location = New System.Drawing.Point(275, 7)
        Me.ConsignadoNaoRadioButton.Name = "ConsignadoNaoRadioButton"
        Me.ConsignadoNaoRadioButton.Size = New System.Drawing.Size(47, 19)
        Me.ConsignadoNaoRadioButton.TabIndex = 2
        Me.ConsignadoNaoRadioButton.TabStop = True
        Me.ConsignadoNaoRadioButton.Text = "Não"
        Me.ConsignadoNaoRadioButton.UseVisualStyleBackColor = True
        Me.ConsignadoNaoRadioButton.Visible = False
        '
        'ConsignadoSimRadioButton
        '
        Me.ConsignadoSimRadioButton.AutoSize = True
        Me.ConsignadoSimRadioButton.Enabled = False
        Me.ConsignadoSimRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConsignadoSimRadioButton.Location = New System.Drawing.Point(191, 7)
        Me.ConsignadoSimRadioButton.Name = "ConsignadoSimRadioButton"
        Me.ConsignadoSimRadioButton.Size = New System.Drawing.Size(47, 19)
        Me.ConsignadoSimRadioButton.TabIndex = 1
        Me.ConsignadoSimRadioButton.TabStop = True
        Me.ConsignadoSimRadioButton.Text = "Sim"
        Me.ConsignadoSimRadioButton.UseVisualStyleBackColor = True
        Me.ConsignadoSimRadioButton.Visible = False
        '
        'ConsiguinadoLabel
        '
        Me.ConsiguinadoLabel.AutoSize = True
        Me.ConsiguinadoLabel.Enabled = False
        Me.ConsiguinadoLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ConsiguinadoLabel.Location = New System.Drawing.Point(6, 10)
        Me.ConsiguinadoLabel.Name = "ConsiguinadoLabel"
        Me.ConsiguinadoLabel.Size = New System.Drawing.Size(81, 15)
        Me.ConsiguinadoLabel.TabIndex = 0
        Me.ConsiguinadoLabel.Text = "Consignados"
        Me.ConsiguinadoLabel.Visible = False
        '
        'NotaLabel
        '
        Me.NotaLabel.AutoSize = True
        Me.NotaLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.NotaLabel.Location = New System.Drawing.Point(6, 10)
        Me.NotaLabel.Name = "NotaLabel"
        Me.NotaLabel.Size = New System.Drawing.Size(88, 15)
        Me.NotaLabel.TabIndex = 0
        Me.NotaLabel.Text = "Notas Avulsas"
        '
        'PrecoCnaoRadioButton
        '
        Me.PrecoCnaoRadioButton.AutoSize = True
        Me.PrecoCnaoRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrecoCnaoRadioButton.Location = New System.Drawing.Point(175, 9)
        Me.PrecoCnaoRadioButton.Name = "PrecoCnaoRadioButton"
        Me.PrecoCnaoRadioButton.Size = New System.Drawing.Size(47, 19)
        Me.PrecoCnaoRadioButton.TabIndex = 2
        Me.PrecoCnaoRadioButton.TabStop = True
        Me.PrecoCnaoRadioButton.Text = "Não"
        Me.PrecoCnaoRadioButton.UseVisualStyleBackColor = True
        '
        'EspecialidadeLabel
        '
        Me.EspecialidadeLabel.AutoSize = True
        Me.EspecialidadeLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EspecialidadeLabel.Location = New System.Drawing.Point(12, 81)
        Me.EspecialidadeLabel.Name = "EspecialidadeLabel"
        Me.EspecialidadeLabel.Size = New System.Drawing.Size(97, 16)
        Me.EspecialidadeLabel.TabIndex = 73
        Me.EspecialidadeLabel.Text = "Especialidade"
        '
        'StatusLabel
        '
        Me.StatusLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StatusLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.StatusLabel.ForeColor = System.Drawing.Color.Red
        Me.StatusLabel.Location = New System.Drawing.Point(667, 469)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(105, 26)
        Me.StatusLabel.TabIndex = 48
        Me.StatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'NotaTextBox
        '
        Me.NotaTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NotaTextBox.Enabled = False
        Me.NotaTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NotaTextBox.Location = New System.Drawing.Point(464, 425)
        Me.NotaTextBox.Name = "NotaTextBox"
        Me.NotaTextBox.Size = New System.Drawing.Size(308, 22)
        Me.NotaTextBox.TabIndex = 44
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.PedidoNaoRadioButton)
        Me.Panel2.Controls.Add(Me.PedidoSimRadioButton)
        Me.Panel2.Controls.Add(Me.PedidoLabel)
        Me.Panel2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel2.Location = New System.Drawing.Point(6, 320)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(169, 28)
        Me.Panel2.TabIndex = 33
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.NotaNaoRadioButton)
        Me.Panel6.Controls.Add(Me.NotaSimRadioButton)
        Me.Panel6.Controls.Add(Me.NotaLabel)
        Me.Panel6.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel6.Location = New System.Drawing.Point(6, 420)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(213, 34)
        Me.Panel6.TabIndex = 42
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(253, 358)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(48, 16)
        Me.Label12.TabIndex = 72
        Me.Label12.Text = "Enviar"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(253, 389)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(61, 16)
        Me.Label11.TabIndex = 71
        Me.Label11.Text = "Receber"
        '
        'PedidoCPanel
        '
        Me.PedidoCPanel.Controls.Add(Me.PedidoCnaoRadioButton)
        Me.PedidoCPanel.Controls.Add(Me.PedidoCsimRadioButton)
        Me.PedidoCPanel.Controls.Add(Me.PedidoCLabel)
        Me.PedidoCPanel.Enabled = False
        Me.PedidoCPanel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PedidoCPanel.Location = New System.Drawing.Point(184, 321)
        Me.PedidoCPanel.Name = "PedidoCPanel"
        Me.PedidoCPanel.Size = New System.Drawing.Size(214, 28)
        Me.PedidoCPanel.TabIndex = 34
        '
        'PrecoCPanel
        '
        Me.PrecoCPanel.Controls.Add(Me.PrecoCnaoRadioButton)
        Me.PrecoCPanel.Controls.Add(Me.PrecoCsimRadioButton)
        Me.PrecoCPanel.Controls.Add(Me.PCviasistemaLabel)
        Me.PrecoCPanel.Enabled = False
        Me.PrecoCPanel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrecoCPanel.Location = New System.Drawing.Point(229, 276)
        Me.PrecoCPanel.Name = "PrecoCPanel"
        Me.PrecoCPanel.Size = New System.Drawing.Size(229, 34)
        Me.PrecoCPanel.TabIndex = 29
        '
        'CInternoTextBox
        '
        Me.CInternoTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CInternoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CInternoTextBox.Location = New System.Drawing.Point(607, 41)
        Me.CInternoTextBox.MaxLength = 20
        Me.CInternoTextBox.Name = "CInternoTextBox"
        Me.CInternoTextBox.Size = New System.Drawing.Size(165, 22)
        Me.CInternoTextBox.TabIndex = 5
        Me.CInternoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CinternoLabel
        '
        Me.CinternoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CinternoLabel.AutoSize = True
        Me.CinternoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CinternoLabel.Location = New System.Drawing.Point(488, 44)
        Me.CinternoLabel.Name = "CinternoLabel"
        Me.CinternoLabel.Size = New System.Drawing.Size(102, 16)
        Me.CinternoLabel.TabIndex = 4
        Me.CinternoLabel.Text = "Código Interno"
        '
        'RazaoTextBox
        '
        Me.RazaoTextBox.AcceptsReturn = True
        Me.RazaoTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RazaoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RazaoTextBox.Location = New System.Drawing.Point(73, 41)
        Me.RazaoTextBox.MaxLength = 50
        Me.RazaoTextBox.Name = "RazaoTextBox"
        Me.RazaoTextBox.Size = New System.Drawing.Size(403, 22)
        Me.RazaoTextBox.TabIndex = 3
        '
        'DescricaoLabel
        '
        Me.DescricaoLabel.AutoSize = True
        Me.DescricaoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescricaoLabel.Location = New System.Drawing.Point(12, 44)
        Me.DescricaoLabel.Name = "DescricaoLabel"
        Me.DescricaoLabel.Size = New System.Drawing.Size(48, 16)
        Me.DescricaoLabel.TabIndex = 70
        Me.DescricaoLabel.Text = "Razão"
        '
        'TipoFabComboBox
        '
        Me.TipoFabComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TipoFabComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.TipoFabComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.TipoFabComboBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.TipoFabComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TipoFabComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TipoFabComboBox.FormattingEnabled = True
        Me.TipoFabComboBox.Location = New System.Drawing.Point(588, 12)
        Me.TipoFabComboBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.TipoFabComboBox.Name = "TipoFabComboBox"
        Me.TipoFabComboBox.Size = New System.Drawing.Size(184, 24)
        Me.TipoFabComboBox.TabIndex = 2
        '
        'TipoLabel
        '
        Me.TipoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TipoLabel.AutoSize = True
        Me.TipoLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.TipoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TipoLabel.Location = New System.Drawing.Point(546, 15)
        Me.TipoLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.TipoLabel.Name = "TipoLabel"
        Me.TipoLabel.Size = New System.Drawing.Size(36, 16)
        Me.TipoLabel.TabIndex = 69
        Me.TipoLabel.Text = "Tipo"
        '
        'DescricaoTextBox
        '
        Me.DescricaoTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescricaoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescricaoTextBox.Location = New System.Drawing.Point(190, 12)
        Me.DescricaoTextBox.MaxLength = 50
        Me.DescricaoTextBox.Name = "DescricaoTextBox"
        Me.DescricaoTextBox.Size = New System.Drawing.Size(345, 22)
        Me.DescricaoTextBox.TabIndex = 1
        '
        'CodigoTextBox
        '
        Me.CodigoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CodigoTextBox.Location = New System.Drawing.Point(73, 12)
        Me.CodigoTextBox.MaxLength = 7
        Me.CodigoTextBox.Name = "CodigoTextBox"
        Me.CodigoTextBox.Size = New System.Drawing.Size(109, 22)
        Me.CodigoTextBox.TabIndex = 0
        Me.CodigoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CodigoLabel
        '
        Me.CodigoLabel.AutoSize = True
        Me.CodigoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CodigoLabel.ForeColor = System.Drawing.Color.Black
        Me.CodigoLabel.Location = New System.Drawing.Point(12, 15)
        Me.CodigoLabel.Name = "CodigoLabel"
        Me.CodigoLabel.Size = New System.Drawing.Size(53, 16)
        Me.CodigoLabel.TabIndex = 68
        Me.CodigoLabel.Text = "Código"
        '
        'PedidoReceberTextBox
        '
        Me.PedidoReceberTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PedidoReceberTextBox.Enabled = False
        Me.PedidoReceberTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PedidoReceberTextBox.Location = New System.Drawing.Point(317, 386)
        Me.PedidoReceberTextBox.Name = "PedidoReceberTextBox"
        Me.PedidoReceberTextBox.Size = New System.Drawing.Size(204, 22)
        Me.PedidoReceberTextBox.TabIndex = 40
        '
        'PedidoEnviarTextBox
        '
        Me.PedidoEnviarTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PedidoEnviarTextBox.Enabled = False
        Me.PedidoEnviarTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PedidoEnviarTextBox.Location = New System.Drawing.Point(318, 355)
        Me.PedidoEnviarTextBox.Name = "PedidoEnviarTextBox"
        Me.PedidoEnviarTextBox.Size = New System.Drawing.Size(204, 22)
        Me.PedidoEnviarTextBox.TabIndex = 37
        '
        'PrecoTextBox
        '
        Me.PrecoTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrecoTextBox.Enabled = False
        Me.PrecoTextBox.Location = New System.Drawing.Point(554, 281)
        Me.PrecoTextBox.Name = "PrecoTextBox"
        Me.PrecoTextBox.Size = New System.Drawing.Size(218, 22)
        Me.PrecoTextBox.TabIndex = 32
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.PreconaoRadioButton)
        Me.Panel1.Controls.Add(Me.PrecosimRadioButton)
        Me.Panel1.Controls.Add(Me.PrecoLabel)
        Me.Panel1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel1.Location = New System.Drawing.Point(6, 276)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(213, 34)
        Me.Panel1.TabIndex = 28
        '
        'PreconaoRadioButton
        '
        Me.PreconaoRadioButton.AutoSize = True
        Me.PreconaoRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PreconaoRadioButton.Location = New System.Drawing.Point(160, 9)
        Me.PreconaoRadioButton.Name = "PreconaoRadioButton"
        Me.PreconaoRadioButton.Size = New System.Drawing.Size(47, 19)
        Me.PreconaoRadioButton.TabIndex = 2
        Me.PreconaoRadioButton.TabStop = True
        Me.PreconaoRadioButton.Text = "Não"
        Me.PreconaoRadioButton.UseVisualStyleBackColor = True
        '
        'PrecosimRadioButton
        '
        Me.PrecosimRadioButton.AutoSize = True
        Me.PrecosimRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrecosimRadioButton.Location = New System.Drawing.Point(109, 9)
        Me.PrecosimRadioButton.Name = "PrecosimRadioButton"
        Me.PrecosimRadioButton.Size = New System.Drawing.Size(47, 19)
        Me.PrecosimRadioButton.TabIndex = 1
        Me.PrecosimRadioButton.TabStop = True
        Me.PrecosimRadioButton.Text = "Sim"
        Me.PrecosimRadioButton.UseVisualStyleBackColor = True
        '
        'PrecoLabel
        '
        Me.PrecoLabel.AutoSize = True
        Me.PrecoLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PrecoLabel.Location = New System.Drawing.Point(6, 11)
        Me.PrecoLabel.Name = "PrecoLabel"
        Me.PrecoLabel.Size = New System.Drawing.Size(96, 15)
        Me.PrecoLabel.TabIndex = 0
        Me.PrecoLabel.Text = "Preço/Cadastro"
        '
        'Label10
        '
        Me.Label10.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label10.Location = New System.Drawing.Point(4, 458)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(777, 2)
        Me.Label10.TabIndex = 67
        '
        'Label8
        '
        Me.Label8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.Location = New System.Drawing.Point(4, 415)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(777, 2)
        Me.Label8.TabIndex = 66
        '
        'Label6
        '
        Me.Label6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(4, 269)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(777, 2)
        Me.Label6.TabIndex = 65
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(3, 70)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(777, 2)
        Me.Label5.TabIndex = 64
        '
        'AtivaButton
        '
        Me.AtivaButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.AtivaButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.AtivaButton.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.AtivaButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.AtivaButton.Image = CType(resources.GetObject("AtivaButton.Image"), System.Drawing.Image)
        Me.AtivaButton.Location = New System.Drawing.Point(207, 510)
        Me.AtivaButton.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.AtivaButton.Name = "AtivaButton"
        Me.AtivaButton.Size = New System.Drawing.Size(65, 38)
        Me.AtivaButton.TabIndex = 51
        Me.AtivaButton.UseVisualStyleBackColor = True
        '
        'F12Button
        '
        Me.F12Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F12Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F12Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(633, 510)
        Me.F12Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(65, 38)
        Me.F12Button.TabIndex = 57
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
        Me.F9Button.Location = New System.Drawing.Point(491, 510)
        Me.F9Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(65, 38)
        Me.F9Button.TabIndex = 55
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
        Me.F4Button.Location = New System.Drawing.Point(351, 510)
        Me.F4Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F4Button.Name = "F4Button"
        Me.F4Button.Size = New System.Drawing.Size(65, 38)
        Me.F4Button.TabIndex = 53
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
        Me.ExcluirButton.Location = New System.Drawing.Point(68, 510)
        Me.ExcluirButton.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.ExcluirButton.Name = "ExcluirButton"
        Me.ExcluirButton.Size = New System.Drawing.Size(65, 38)
        Me.ExcluirButton.TabIndex = 49
        Me.ExcluirButton.UseVisualStyleBackColor = True
        '
        'CancelarButton
        '
        Me.CancelarButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.CancelarButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.CancelarButton.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.CancelarButton.Image = CType(resources.GetObject("CancelarButton.Image"), System.Drawing.Image)
        Me.CancelarButton.Location = New System.Drawing.Point(137, 510)
        Me.CancelarButton.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.CancelarButton.Name = "CancelarButton"
        Me.CancelarButton.Size = New System.Drawing.Size(65, 38)
        Me.CancelarButton.TabIndex = 50
        Me.CancelarButton.UseVisualStyleBackColor = True
        '
        'F7Button
        '
        Me.F7Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F7Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F7Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F7Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F7Button.Image = CType(resources.GetObject("F7Button.Image"), System.Drawing.Image)
        Me.F7Button.Location = New System.Drawing.Point(422, 510)
        Me.F7Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F7Button.Name = "F7Button"
        Me.F7Button.Size = New System.Drawing.Size(65, 38)
        Me.F7Button.TabIndex = 54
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
        Me.F3Button.Location = New System.Drawing.Point(279, 510)
        Me.F3Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F3Button.Name = "F3Button"
        Me.F3Button.Size = New System.Drawing.Size(65, 38)
        Me.F3Button.TabIndex = 52
        Me.F3Button.Text = "F3"
        Me.F3Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F3Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F3Button.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label9.Location = New System.Drawing.Point(3, 505)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(777, 2)
        Me.Label9.TabIndex = 63
        '
        'Label7
        '
        Me.Label7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(4, 316)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(777, 2)
        Me.Label7.TabIndex = 62
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(779, 6)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 551)
        Me.Label4.TabIndex = 61
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(3, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(2, 551)
        Me.Label3.TabIndex = 60
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(3, 556)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(777, 2)
        Me.Label2.TabIndex = 59
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(3, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(777, 2)
        Me.Label1.TabIndex = 58
        '
        'FaxLabel1
        '
        Me.FaxLabel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FaxLabel1.AutoSize = True
        Me.FaxLabel1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FaxLabel1.Location = New System.Drawing.Point(437, 81)
        Me.FaxLabel1.Name = "FaxLabel1"
        Me.FaxLabel1.Size = New System.Drawing.Size(32, 16)
        Me.FaxLabel1.TabIndex = 74
        Me.FaxLabel1.Text = "Fax"
        '
        'FaxdddTextBox
        '
        Me.FaxdddTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FaxdddTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FaxdddTextBox.Location = New System.Drawing.Point(470, 78)
        Me.FaxdddTextBox.MaxLength = 3
        Me.FaxdddTextBox.Name = "FaxdddTextBox"
        Me.FaxdddTextBox.Size = New System.Drawing.Size(31, 22)
        Me.FaxdddTextBox.TabIndex = 7
        '
        'FaxNroTextBox
        '
        Me.FaxNroTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FaxNroTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FaxNroTextBox.Location = New System.Drawing.Point(507, 78)
        Me.FaxNroTextBox.MaxLength = 9
        Me.FaxNroTextBox.Name = "FaxNroTextBox"
        Me.FaxNroTextBox.Size = New System.Drawing.Size(70, 22)
        Me.FaxNroTextBox.TabIndex = 8
        '
        'TelNroTextBox
        '
        Me.TelNroTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TelNroTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TelNroTextBox.Location = New System.Drawing.Point(702, 78)
        Me.TelNroTextBox.MaxLength = 9
        Me.TelNroTextBox.Name = "TelNroTextBox"
        Me.TelNroTextBox.Size = New System.Drawing.Size(70, 22)
        Me.TelNroTextBox.TabIndex = 10
        '
        'TeldddTextBox
        '
        Me.TeldddTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TeldddTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TeldddTextBox.Location = New System.Drawing.Point(665, 78)
        Me.TeldddTextBox.MaxLength = 3
        Me.TeldddTextBox.Name = "TeldddTextBox"
        Me.TeldddTextBox.Size = New System.Drawing.Size(31, 22)
        Me.TeldddTextBox.TabIndex = 9
        '
        'TelefoneLabel
        '
        Me.TelefoneLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TelefoneLabel.AutoSize = True
        Me.TelefoneLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TelefoneLabel.Location = New System.Drawing.Point(595, 81)
        Me.TelefoneLabel.Name = "TelefoneLabel"
        Me.TelefoneLabel.Size = New System.Drawing.Size(63, 16)
        Me.TelefoneLabel.TabIndex = 75
        Me.TelefoneLabel.Text = "Telefone"
        '
        'CelNroTextBox
        '
        Me.CelNroTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CelNroTextBox.Location = New System.Drawing.Point(156, 111)
        Me.CelNroTextBox.MaxLength = 9
        Me.CelNroTextBox.Name = "CelNroTextBox"
        Me.CelNroTextBox.Size = New System.Drawing.Size(84, 22)
        Me.CelNroTextBox.TabIndex = 12
        '
        'CeldddTextBox
        '
        Me.CeldddTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CeldddTextBox.Location = New System.Drawing.Point(119, 111)
        Me.CeldddTextBox.MaxLength = 3
        Me.CeldddTextBox.Name = "CeldddTextBox"
        Me.CeldddTextBox.Size = New System.Drawing.Size(31, 22)
        Me.CeldddTextBox.TabIndex = 11
        '
        'CelularLabel
        '
        Me.CelularLabel.AutoSize = True
        Me.CelularLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CelularLabel.Location = New System.Drawing.Point(12, 114)
        Me.CelularLabel.Name = "CelularLabel"
        Me.CelularLabel.Size = New System.Drawing.Size(54, 16)
        Me.CelularLabel.TabIndex = 76
        Me.CelularLabel.Text = "Celular"
        '
        'BancoTextBox
        '
        Me.BancoTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BancoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BancoTextBox.Location = New System.Drawing.Point(300, 111)
        Me.BancoTextBox.MaxLength = 4
        Me.BancoTextBox.Name = "BancoTextBox"
        Me.BancoTextBox.Size = New System.Drawing.Size(70, 22)
        Me.BancoTextBox.TabIndex = 13
        '
        'BancoLabel
        '
        Me.BancoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BancoLabel.AutoSize = True
        Me.BancoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BancoLabel.Location = New System.Drawing.Point(246, 114)
        Me.BancoLabel.Name = "BancoLabel"
        Me.BancoLabel.Size = New System.Drawing.Size(48, 16)
        Me.BancoLabel.TabIndex = 77
        Me.BancoLabel.Text = "Banco"
        '
        'ContaCorrenteTextBox
        '
        Me.ContaCorrenteTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ContaCorrenteTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ContaCorrenteTextBox.Location = New System.Drawing.Point(488, 111)
        Me.ContaCorrenteTextBox.MaxLength = 10
        Me.ContaCorrenteTextBox.Name = "ContaCorrenteTextBox"
        Me.ContaCorrenteTextBox.Size = New System.Drawing.Size(104, 22)
        Me.ContaCorrenteTextBox.TabIndex = 14
        '
        'ContaCorrenteLabel
        '
        Me.ContaCorrenteLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ContaCorrenteLabel.AutoSize = True
        Me.ContaCorrenteLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ContaCorrenteLabel.Location = New System.Drawing.Point(377, 114)
        Me.ContaCorrenteLabel.Name = "ContaCorrenteLabel"
        Me.ContaCorrenteLabel.Size = New System.Drawing.Size(104, 16)
        Me.ContaCorrenteLabel.TabIndex = 78
        Me.ContaCorrenteLabel.Text = "Conta Corrente"
        '
        'AgenciaTextBox
        '
        Me.AgenciaTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AgenciaTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AgenciaTextBox.Location = New System.Drawing.Point(665, 111)
        Me.AgenciaTextBox.MaxLength = 10
        Me.AgenciaTextBox.Name = "AgenciaTextBox"
        Me.AgenciaTextBox.Size = New System.Drawing.Size(107, 22)
        Me.AgenciaTextBox.TabIndex = 15
        '
        'AgenciaLabel
        '
        Me.AgenciaLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AgenciaLabel.AutoSize = True
        Me.AgenciaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AgenciaLabel.Location = New System.Drawing.Point(599, 114)
        Me.AgenciaLabel.Name = "AgenciaLabel"
        Me.AgenciaLabel.Size = New System.Drawing.Size(60, 16)
        Me.AgenciaLabel.TabIndex = 79
        Me.AgenciaLabel.Text = "Agencia"
        '
        'CpfCnpjTextBox
        '
        Me.CpfCnpjTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CpfCnpjTextBox.Location = New System.Drawing.Point(119, 143)
        Me.CpfCnpjTextBox.MaxLength = 20
        Me.CpfCnpjTextBox.Name = "CpfCnpjTextBox"
        Me.CpfCnpjTextBox.Size = New System.Drawing.Size(177, 22)
        Me.CpfCnpjTextBox.TabIndex = 16
        '
        'CpfCnpjLabel
        '
        Me.CpfCnpjLabel.AutoSize = True
        Me.CpfCnpjLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CpfCnpjLabel.Location = New System.Drawing.Point(12, 146)
        Me.CpfCnpjLabel.Name = "CpfCnpjLabel"
        Me.CpfCnpjLabel.Size = New System.Drawing.Size(94, 16)
        Me.CpfCnpjLabel.TabIndex = 80
        Me.CpfCnpjLabel.Text = "C.P.F / C.N.PJ"
        '
        'IeCcmTextBox
        '
        Me.IeCcmTextBox.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.IeCcmTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IeCcmTextBox.Location = New System.Drawing.Point(397, 143)
        Me.IeCcmTextBox.MaxLength = 15
        Me.IeCcmTextBox.Name = "IeCcmTextBox"
        Me.IeCcmTextBox.Size = New System.Drawing.Size(190, 22)
        Me.IeCcmTextBox.TabIndex = 17
        '
        'IeLabel
        '
        Me.IeLabel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.IeLabel.AutoSize = True
        Me.IeLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IeLabel.Location = New System.Drawing.Point(313, 146)
        Me.IeLabel.Name = "IeLabel"
        Me.IeLabel.Size = New System.Drawing.Size(69, 16)
        Me.IeLabel.TabIndex = 81
        Me.IeLabel.Text = "IE / C.C.M"
        '
        'OrgaoTextBox
        '
        Me.OrgaoTextBox.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.OrgaoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OrgaoTextBox.Location = New System.Drawing.Point(645, 143)
        Me.OrgaoTextBox.MaxLength = 4
        Me.OrgaoTextBox.Name = "OrgaoTextBox"
        Me.OrgaoTextBox.Size = New System.Drawing.Size(37, 22)
        Me.OrgaoTextBox.TabIndex = 18
        '
        'OrgaoLabel
        '
        Me.OrgaoLabel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.OrgaoLabel.AutoSize = True
        Me.OrgaoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OrgaoLabel.Location = New System.Drawing.Point(592, 146)
        Me.OrgaoLabel.Name = "OrgaoLabel"
        Me.OrgaoLabel.Size = New System.Drawing.Size(47, 16)
        Me.OrgaoLabel.TabIndex = 82
        Me.OrgaoLabel.Text = "Orgão"
        '
        'EstadoTextBox
        '
        Me.EstadoTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EstadoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EstadoTextBox.Location = New System.Drawing.Point(744, 143)
        Me.EstadoTextBox.MaxLength = 2
        Me.EstadoTextBox.Name = "EstadoTextBox"
        Me.EstadoTextBox.Size = New System.Drawing.Size(28, 22)
        Me.EstadoTextBox.TabIndex = 19
        '
        'EstadoLabel
        '
        Me.EstadoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EstadoLabel.AutoSize = True
        Me.EstadoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EstadoLabel.Location = New System.Drawing.Point(688, 146)
        Me.EstadoLabel.Name = "EstadoLabel"
        Me.EstadoLabel.Size = New System.Drawing.Size(50, 16)
        Me.EstadoLabel.TabIndex = 83
        Me.EstadoLabel.Text = "Estado"
        '
        'CepTextBox
        '
        Me.CepTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CepTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CepTextBox.Location = New System.Drawing.Point(702, 176)
        Me.CepTextBox.MaxLength = 8
        Me.CepTextBox.Name = "CepTextBox"
        Me.CepTextBox.Size = New System.Drawing.Size(70, 22)
        Me.CepTextBox.TabIndex = 22
        '
        'CepLabel
        '
        Me.CepLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CepLabel.AutoSize = True
        Me.CepLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CepLabel.Location = New System.Drawing.Point(664, 179)
        Me.CepLabel.Name = "CepLabel"
        Me.CepLabel.Size = New System.Drawing.Size(34, 16)
        Me.CepLabel.TabIndex = 86
        Me.CepLabel.Text = "CEP"
        '
        'BairroTextBox
        '
        Me.BairroTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BairroTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BairroTextBox.Location = New System.Drawing.Point(483, 176)
        Me.BairroTextBox.MaxLength = 20
        Me.BairroTextBox.Name = "BairroTextBox"
        Me.BairroTextBox.Size = New System.Drawing.Size(177, 22)
        Me.BairroTextBox.TabIndex = 21
        '
        'BairroLabel
        '
        Me.BairroLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BairroLabel.AutoSize = True
        Me.BairroLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BairroLabel.Location = New System.Drawing.Point(431, 179)
        Me.BairroLabel.Name = "BairroLabel"
        Me.BairroLabel.Size = New System.Drawing.Size(47, 16)
        Me.BairroLabel.TabIndex = 85
        Me.BairroLabel.Text = "Bairro"
        '
        'EnderecoTextBox
        '
        Me.EnderecoTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EnderecoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EnderecoTextBox.Location = New System.Drawing.Point(119, 176)
        Me.EnderecoTextBox.MaxLength = 50
        Me.EnderecoTextBox.Name = "EnderecoTextBox"
        Me.EnderecoTextBox.Size = New System.Drawing.Size(301, 22)
        Me.EnderecoTextBox.TabIndex = 20
        '
        'EnderecoLabel
        '
        Me.EnderecoLabel.AutoSize = True
        Me.EnderecoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EnderecoLabel.Location = New System.Drawing.Point(12, 179)
        Me.EnderecoLabel.Name = "EnderecoLabel"
        Me.EnderecoLabel.Size = New System.Drawing.Size(68, 16)
        Me.EnderecoLabel.TabIndex = 84
        Me.EnderecoLabel.Text = "Endereço"
        '
        'CidadeTextBox
        '
        Me.CidadeTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CidadeTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CidadeTextBox.Location = New System.Drawing.Point(119, 209)
        Me.CidadeTextBox.MaxLength = 25
        Me.CidadeTextBox.Name = "CidadeTextBox"
        Me.CidadeTextBox.Size = New System.Drawing.Size(301, 22)
        Me.CidadeTextBox.TabIndex = 23
        '
        'CidadeLabel
        '
        Me.CidadeLabel.AutoSize = True
        Me.CidadeLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CidadeLabel.Location = New System.Drawing.Point(12, 212)
        Me.CidadeLabel.Name = "CidadeLabel"
        Me.CidadeLabel.Size = New System.Drawing.Size(53, 16)
        Me.CidadeLabel.TabIndex = 87
        Me.CidadeLabel.Text = "Cidade"
        '
        'EstadoComboBox
        '
        Me.EstadoComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EstadoComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.EstadoComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.EstadoComboBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.EstadoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.EstadoComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EstadoComboBox.FormattingEnabled = True
        Me.EstadoComboBox.Location = New System.Drawing.Point(483, 209)
        Me.EstadoComboBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.EstadoComboBox.Name = "EstadoComboBox"
        Me.EstadoComboBox.Size = New System.Drawing.Size(165, 24)
        Me.EstadoComboBox.TabIndex = 24
        '
        'Label14
        '
        Me.Label14.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label14.AutoSize = True
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.Label14.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(431, 212)
        Me.Label14.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(50, 16)
        Me.Label14.TabIndex = 88
        Me.Label14.Text = "Estado"
        '
        'F5Button
        '
        Me.F5Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.F5Button.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F5Button.Image = CType(resources.GetObject("F5Button.Image"), System.Drawing.Image)
        Me.F5Button.Location = New System.Drawing.Point(654, 206)
        Me.F5Button.Name = "F5Button"
        Me.F5Button.Size = New System.Drawing.Size(119, 29)
        Me.F5Button.TabIndex = 25
        Me.F5Button.Text = "F5-Detalhes"
        Me.F5Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F5Button.UseVisualStyleBackColor = True
        '
        'EmailTextBox
        '
        Me.EmailTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EmailTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EmailTextBox.Location = New System.Drawing.Point(119, 240)
        Me.EmailTextBox.MaxLength = 100
        Me.EmailTextBox.Name = "EmailTextBox"
        Me.EmailTextBox.Size = New System.Drawing.Size(301, 22)
        Me.EmailTextBox.TabIndex = 26
        '
        'EmailLabel
        '
        Me.EmailLabel.AutoSize = True
        Me.EmailLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EmailLabel.Location = New System.Drawing.Point(12, 243)
        Me.EmailLabel.Name = "EmailLabel"
        Me.EmailLabel.Size = New System.Drawing.Size(47, 16)
        Me.EmailLabel.TabIndex = 89
        Me.EmailLabel.Text = "E-Mail"
        '
        'SiteTextBox
        '
        Me.SiteTextBox.AcceptsTab = True
        Me.SiteTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SiteTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SiteTextBox.Location = New System.Drawing.Point(483, 240)
        Me.SiteTextBox.MaxLength = 95
        Me.SiteTextBox.Name = "SiteTextBox"
        Me.SiteTextBox.Size = New System.Drawing.Size(289, 22)
        Me.SiteTextBox.TabIndex = 27
        '
        'SiteLabel
        '
        Me.SiteLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SiteLabel.AutoSize = True
        Me.SiteLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SiteLabel.Location = New System.Drawing.Point(431, 243)
        Me.SiteLabel.Name = "SiteLabel"
        Me.SiteLabel.Size = New System.Drawing.Size(33, 16)
        Me.SiteLabel.TabIndex = 90
        Me.SiteLabel.Text = "Site"
        '
        'F11Button
        '
        Me.F11Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F11Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F11Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F11Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F11Button.Image = CType(resources.GetObject("F11Button.Image"), System.Drawing.Image)
        Me.F11Button.Location = New System.Drawing.Point(563, 510)
        Me.F11Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F11Button.Name = "F11Button"
        Me.F11Button.Size = New System.Drawing.Size(65, 38)
        Me.F11Button.TabIndex = 56
        Me.F11Button.Text = "F11"
        Me.F11Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F11Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F11Button.UseVisualStyleBackColor = True
        '
        'CadastroCheckBox
        '
        Me.CadastroCheckBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CadastroCheckBox.Location = New System.Drawing.Point(465, 275)
        Me.CadastroCheckBox.Name = "CadastroCheckBox"
        Me.CadastroCheckBox.Size = New System.Drawing.Size(82, 16)
        Me.CadastroCheckBox.TabIndex = 30
        Me.CadastroCheckBox.Text = "Cadastrar"
        Me.CadastroCheckBox.UseVisualStyleBackColor = True
        '
        'AtualizarCheckBox
        '
        Me.AtualizarCheckBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AtualizarCheckBox.Location = New System.Drawing.Point(465, 293)
        Me.AtualizarCheckBox.Name = "AtualizarCheckBox"
        Me.AtualizarCheckBox.Size = New System.Drawing.Size(82, 16)
        Me.AtualizarCheckBox.TabIndex = 31
        Me.AtualizarCheckBox.Text = "Atualizar"
        Me.AtualizarCheckBox.UseVisualStyleBackColor = True
        '
        'ProgramaLabel
        '
        Me.ProgramaLabel.AutoSize = True
        Me.ProgramaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProgramaLabel.Location = New System.Drawing.Point(404, 326)
        Me.ProgramaLabel.Name = "ProgramaLabel"
        Me.ProgramaLabel.Size = New System.Drawing.Size(71, 16)
        Me.ProgramaLabel.TabIndex = 91
        Me.ProgramaLabel.Text = "Programa"
        '
        'ProgramaTextBox
        '
        Me.ProgramaTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgramaTextBox.Enabled = False
        Me.ProgramaTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProgramaTextBox.Location = New System.Drawing.Point(482, 323)
        Me.ProgramaTextBox.Name = "ProgramaTextBox"
        Me.ProgramaTextBox.Size = New System.Drawing.Size(290, 22)
        Me.ProgramaTextBox.TabIndex = 35
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.TxtNaoRadioButton)
        Me.Panel3.Controls.Add(Me.TxtSimRadioButton)
        Me.Panel3.Controls.Add(Me.Label15)
        Me.Panel3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel3.Location = New System.Drawing.Point(6, 353)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(241, 27)
        Me.Panel3.TabIndex = 36
        '
        'TxtNaoRadioButton
        '
        Me.TxtNaoRadioButton.AutoSize = True
        Me.TxtNaoRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtNaoRadioButton.Location = New System.Drawing.Point(189, 4)
        Me.TxtNaoRadioButton.Name = "TxtNaoRadioButton"
        Me.TxtNaoRadioButton.Size = New System.Drawing.Size(47, 19)
        Me.TxtNaoRadioButton.TabIndex = 2
        Me.TxtNaoRadioButton.TabStop = True
        Me.TxtNaoRadioButton.Text = "Não"
        Me.TxtNaoRadioButton.UseVisualStyleBackColor = True
        '
        'TxtSimRadioButton
        '
        Me.TxtSimRadioButton.AutoSize = True
        Me.TxtSimRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtSimRadioButton.Location = New System.Drawing.Point(134, 4)
        Me.TxtSimRadioButton.Name = "TxtSimRadioButton"
        Me.TxtSimRadioButton.Size = New System.Drawing.Size(47, 19)
        Me.TxtSimRadioButton.TabIndex = 1
        Me.TxtSimRadioButton.TabStop = True
        Me.TxtSimRadioButton.Text = "Sim"
        Me.TxtSimRadioButton.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(6, 6)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(109, 15)
        Me.Label15.TabIndex = 0
        Me.Label15.Text = "Arquivo no Pedido"
        '
        'Label16
        '
        Me.Label16.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(529, 358)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(119, 16)
        Me.Label16.TabIndex = 92
        Me.Label16.Text = "Parâmetro Enviar"
        '
        'ParamEnviarTextBox
        '
        Me.ParamEnviarTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ParamEnviarTextBox.Enabled = False
        Me.ParamEnviarTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ParamEnviarTextBox.Location = New System.Drawing.Point(670, 355)
        Me.ParamEnviarTextBox.Name = "ParamEnviarTextBox"
        Me.ParamEnviarTextBox.Size = New System.Drawing.Size(102, 22)
        Me.ParamEnviarTextBox.TabIndex = 38
        '
        'Label17
        '
        Me.Label17.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(529, 389)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(132, 16)
        Me.Label17.TabIndex = 93
        Me.Label17.Text = "Parâmetro Receber"
        '
        'ParamReceberTextBox
        '
        Me.ParamReceberTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ParamReceberTextBox.Enabled = False
        Me.ParamReceberTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ParamReceberTextBox.Location = New System.Drawing.Point(670, 386)
        Me.ParamReceberTextBox.Name = "ParamReceberTextBox"
        Me.ParamReceberTextBox.Size = New System.Drawing.Size(102, 22)
        Me.ParamReceberTextBox.TabIndex = 41
        '
        'FormFor001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 564)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.ParamReceberTextBox)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.ParamEnviarTextBox)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.ProgramaLabel)
        Me.Controls.Add(Me.ProgramaTextBox)
        Me.Controls.Add(Me.AtualizarCheckBox)
        Me.Controls.Add(Me.CadastroCheckBox)
        Me.Controls.Add(Me.F11Button)
        Me.Controls.Add(Me.SiteTextBox)
        Me.Controls.Add(Me.SiteLabel)
        Me.Controls.Add(Me.EmailTextBox)
        Me.Controls.Add(Me.EmailLabel)
        Me.Controls.Add(Me.F5Button)
        Me.Controls.Add(Me.EstadoComboBox)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.CidadeTextBox)
        Me.Controls.Add(Me.CidadeLabel)
        Me.Controls.Add(Me.CepTextBox)
        Me.Controls.Add(Me.CepLabel)
        Me.Controls.Add(Me.BairroTextBox)
        Me.Controls.Add(Me.BairroLabel)
        Me.Controls.Add(Me.EnderecoTextBox)
        Me.Controls.Add(Me.EnderecoLabel)
        Me.Controls.Add(Me.EstadoTextBox)
        Me.Controls.Add(Me.EstadoLabel)
        Me.Controls.Add(Me.OrgaoTextBox)
        Me.Controls.Add(Me.OrgaoLabel)
        Me.Controls.Add(Me.IeCcmTextBox)
        Me.Controls.Add(Me.IeLabel)
        Me.Controls.Add(Me.CpfCnpjTextBox)
        Me.Controls.Add(Me.CpfCnpjLabel)
        Me.Controls.Add(Me.AgenciaTextBox)
        Me.Controls.Add(Me.AgenciaLabel)
        Me.Controls.Add(Me.ContaCorrenteTextBox)
        Me.Controls.Add(Me.ContaCorrenteLabel)
        Me.Controls.Add(Me.BancoTextBox)
        Me.Controls.Add(Me.BancoLabel)
        Me.Controls.Add(Me.CelNroTextBox)
        Me.Controls.Add(Me.CeldddTextBox)
        Me.Controls.Add(Me.CelularLabel)
        Me.Controls.Add(Me.TelNroTextBox)
        Me.Controls.Add(Me.TeldddTextBox)
        Me.Controls.Add(Me.TelefoneLabel)
        Me.Controls.Add(Me.FaxNroTextBox)
        Me.Controls.Add(Me.FaxdddTextBox)
        Me.Controls.Add(Me.FaxLabel1)
        Me.Controls.Add(Me.EspecialidadeTextBox)
        Me.Controls.Add(Me.DescontoButton)
        Me.Controls.Add(Me.NotaCPanel)
        Me.Controls.Add(Me.Panel8)
        Me.Controls.Add(Me.ProdutosButton)
        Me.Controls.Add(Me.ConsignadoPanel)
        Me.Controls.Add(Me.EspecialidadeLabel)
        Me.Controls.Add(Me.StatusLabel)
        Me.Controls.Add(Me.NotaTextBox)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel6)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.PedidoCPanel)
        Me.Controls.Add(Me.PrecoCPanel)
        Me.Controls.Add(Me.CInternoTextBox)
        Me.Controls.Add(Me.CinternoLabel)
        Me.Controls.Add(Me.RazaoTextBox)
        Me.Controls.Add(Me.DescricaoLabel)
        Me.Controls.Add(Me.TipoFabComboBox)
        Me.Controls.Add(Me.TipoLabel)
        Me.Controls.Add(Me.DescricaoTextBox)
        Me.Controls.Add(Me.CodigoTextBox)
        Me.Controls.Add(Me.CodigoLabel)
        Me.Controls.Add(Me.PedidoReceberTextBox)
        Me.Controls.Add(Me.PedidoEnviarTextBox)
        Me.Controls.Add(Me.PrecoTextBox)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.AtivaButton)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.F4Button)
        Me.Controls.Add(Me.ExcluirButton)
        Me.Controls.Add(Me.CancelarButton)
        Me.Controls.Add(Me.F7Button)
        Me.Controls.Add(Me.F3Button)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Name = "FormFor001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Modulo de Cadastro - Fabricante"
        Me.NotaCPanel.ResumeLayout(False)
        Me.NotaCPanel.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.ConsignadoPanel.ResumeLayout(False)
        Me.ConsignadoPanel.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.PedidoCPanel.ResumeLayout(False)
        Me.PedidoCPanel.PerformLayout()
        Me.PrecoCPanel.ResumeLayout(False)
        Me.PrecoCPanel.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
