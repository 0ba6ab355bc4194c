Partial Class FormQui001
    Inherits System.Windows.Forms.Form

    'NOTA: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormQui001))
        Me.Label = New System.Windows.Forms.Label()
        Me.vendaDataGridView = New System.Windows.Forms.DataGridView()
        Me.produtoDataGridView = New System.Windows.Forms.DataGridView()
        Me.comprasLabel = New System.Windows.Forms.Label()
        Me.SaldoEncargoLabel = New System.Windows.Forms.Label()
        Me.PercentagemAcrescimoLabel = New System.Windows.Forms.Label()
        Me.valorTotalLabel = New System.Windows.Forms.Label()
        Me.SaldoLabel = New System.Windows.Forms.Label()
        Me.AcrescimoLabel = New System.Windows.Forms.Label()
        Me.DescontoLabel = New System.Windows.Forms.Label()
        Me.TotalaReceberLabel = New System.Windows.Forms.Label()
        Me.PagamentoLabel = New System.Windows.Forms.Label()
        Me.PagamentoTextBox = New System.Windows.Forms.TextBox()
        Me.AcrescimoTextBox = New System.Windows.Forms.TextBox()
        Me.DescontoTextBox = New System.Windows.Forms.TextBox()
        Me.DepLabel = New System.Windows.Forms.Label()
        Me.flagLabel = New System.Windows.Forms.Label()
        Me.clienteLabel = New System.Windows.Forms.Label()
        Me.perctFaturaLabel = New System.Windows.Forms.Label()
        Me.AtualizadoLabel = New System.Windows.Forms.Label()
        Me.DependenteLabel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dtaPgtTextBox = New System.Windows.Forms.TextBox()
        Me.PeriodoLabel = New System.Windows.Forms.Label()
        Me.AteLabel = New System.Windows.Forms.Label()
        Me.JurosLabel = New System.Windows.Forms.Label()
        Me.F5Button = New System.Windows.Forms.Button()
        Me.F6Button = New System.Windows.Forms.Button()
        Me.F7Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.PercentagemDescontoLabel = New System.Windows.Forms.Label()
        Me.dePeriodoLabel = New System.Windows.Forms.Label()
        Me.atePeriodoLabel = New System.Windows.Forms.Label()
        Me.jurosDiaLabel = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cpaLabel = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.f12Button = New System.Windows.Forms.Button()
        Me.atrasadoLabel = New System.Windows.Forms.Label()
        Me.lojaLabel = New System.Windows.Forms.Label()
        Me.codLojaLabel = New System.Windows.Forms.Label()
        Me.InformativoLabel = New System.Windows.Forms.Label()
        Me.TimerProd = New System.Windows.Forms.Timer(Me.components)
        CType(Me.vendaDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.produtoDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label
        '
        Me.Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label.Location = New System.Drawing.Point(7, 5)
        Me.Label.Name = "Label"
        Me.Label.Size = New System.Drawing.Size(2, 554)
        Me.Label.TabIndex = 0
        '
        'vendaDataGridView
        '
        Me.vendaDataGridView.AllowUserToAddRows = False
        Me.vendaDataGridView.AllowUserToDeleteRows = False
        Me.vendaDataGridView.AllowUserToOrderColumns = True
        Me.vendaDataGridView.AllowUserToResizeColumns = False
        Me.vendaDataGridView.AllowUserToResizeRows = False
        Me.vendaDataGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.vendaDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.vendaDataGridView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.vendaDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.vendaDataGridView.Location = New System.Drawing.Point(12, 159)
        Me.vendaDataGridView.MultiSelect = False
        Me.vendaDataGridView.Name = "vendaDataGridView"
        Me.vendaDataGridView.ReadOnly = True
        Me.vendaDataGridView.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.vendaDataGridView.RowHeadersVisible = False
        Me.vendaDataGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.vendaDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.vendaDataGridView.Size = New System.Drawing.Size(363, 353)
        Me.vendaDataGridView.StandardTab = True
        Me.vendaDataGridView.TabIndex = 3
        '
        'produtoDataGridView
        '
        Me.produtoDataGridView.AllowUserToAddRows = False
        Me.produtoDataGridView.AllowUserToDeleteRows = False
        Me.produtoDataGridView.AllowUserToResizeColumns = False
        Me.produtoDataGridView.AllowUserToResizeRows = False
        Me.produtoDataGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.produtoDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.produtoDataGridView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.produtoDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.produtoDataGridView.GridColor = System.Drawing.Color.Silver
        Me.produtoDataGridView.Location = New System.Drawing.Point(380, 159)
        Me.produtoDataGridView.MultiSelect = False
        Me.produtoDataGridView.Name = "produtoDataGridView"
        Me.produtoDataGridView.ReadOnly = True
        Me.produtoDataGridView.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.produtoDataGridView.RowHeadersVisible = False
        Me.produtoDataGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.produtoDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.produtoDataGridView.Size = New System.Drawing.Size(403, 353)
        Me.produtoDataGridView.StandardTab = True
        Me.produtoDataGridView.TabIndex = 4
        '
        'comprasLabel
        '
        Me.comprasLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.comprasLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.comprasLabel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comprasLabel.ForeColor = System.Drawing.Color.Maroon
        Me.comprasLabel.Location = New System.Drawing.Point(680, 11)
        Me.comprasLabel.Name = "comprasLabel"
        Me.comprasLabel.Size = New System.Drawing.Size(98, 19)
        Me.comprasLabel.TabIndex = 3
        Me.comprasLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SaldoEncargoLabel
        '
        Me.SaldoEncargoLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SaldoEncargoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SaldoEncargoLabel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SaldoEncargoLabel.Location = New System.Drawing.Point(680, 33)
        Me.SaldoEncargoLabel.Name = "SaldoEncargoLabel"
        Me.SaldoEncargoLabel.Size = New System.Drawing.Size(98, 19)
        Me.SaldoEncargoLabel.TabIndex = 4
        Me.SaldoEncargoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PercentagemAcrescimoLabel
        '
        Me.PercentagemAcrescimoLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PercentagemAcrescimoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PercentagemAcrescimoLabel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PercentagemAcrescimoLabel.ForeColor = System.Drawing.Color.Maroon
        Me.PercentagemAcrescimoLabel.Location = New System.Drawing.Point(680, 55)
        Me.PercentagemAcrescimoLabel.Name = "PercentagemAcrescimoLabel"
        Me.PercentagemAcrescimoLabel.Size = New System.Drawing.Size(98, 19)
        Me.PercentagemAcrescimoLabel.TabIndex = 5
        Me.PercentagemAcrescimoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'valorTotalLabel
        '
        Me.valorTotalLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.valorTotalLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.valorTotalLabel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.valorTotalLabel.ForeColor = System.Drawing.Color.Red
        Me.valorTotalLabel.Location = New System.Drawing.Point(680, 101)
        Me.valorTotalLabel.Name = "valorTotalLabel"
        Me.valorTotalLabel.Size = New System.Drawing.Size(98, 19)
        Me.valorTotalLabel.TabIndex = 7
        Me.valorTotalLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SaldoLabel
        '
        Me.SaldoLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SaldoLabel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SaldoLabel.Location = New System.Drawing.Point(557, 33)
        Me.SaldoLabel.Name = "SaldoLabel"
        Me.SaldoLabel.Size = New System.Drawing.Size(119, 16)
        Me.SaldoLabel.TabIndex = 8
        Me.SaldoLabel.Text = "Saldo/Encargos"
        Me.SaldoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AcrescimoLabel
        '
        Me.AcrescimoLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AcrescimoLabel.AutoSize = True
        Me.AcrescimoLabel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AcrescimoLabel.Location = New System.Drawing.Point(514, 56)
        Me.AcrescimoLabel.Name = "AcrescimoLabel"
        Me.AcrescimoLabel.Size = New System.Drawing.Size(93, 16)
        Me.AcrescimoLabel.TabIndex = 9
        Me.AcrescimoLabel.Text = "% Acréscimo"
        '
        'DescontoLabel
        '
        Me.DescontoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescontoLabel.AutoSize = True
        Me.DescontoLabel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescontoLabel.Location = New System.Drawing.Point(520, 78)
        Me.DescontoLabel.Name = "DescontoLabel"
        Me.DescontoLabel.Size = New System.Drawing.Size(89, 16)
        Me.DescontoLabel.TabIndex = 10
        Me.DescontoLabel.Text = "% Desconto"
        '
        'TotalaReceberLabel
        '
        Me.TotalaReceberLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TotalaReceberLabel.AutoSize = True
        Me.TotalaReceberLabel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TotalaReceberLabel.Location = New System.Drawing.Point(556, 102)
        Me.TotalaReceberLabel.Name = "TotalaReceberLabel"
        Me.TotalaReceberLabel.Size = New System.Drawing.Size(117, 16)
        Me.TotalaReceberLabel.TabIndex = 11
        Me.TotalaReceberLabel.Text = "Total a Receber"
        '
        'PagamentoLabel
        '
        Me.PagamentoLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PagamentoLabel.AutoSize = True
        Me.PagamentoLabel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PagamentoLabel.Location = New System.Drawing.Point(588, 126)
        Me.PagamentoLabel.Name = "PagamentoLabel"
        Me.PagamentoLabel.Size = New System.Drawing.Size(86, 16)
        Me.PagamentoLabel.TabIndex = 12
        Me.PagamentoLabel.Text = "Pagamento"
        '
        'PagamentoTextBox
        '
        Me.PagamentoTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PagamentoTextBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PagamentoTextBox.ForeColor = System.Drawing.Color.Red
        Me.PagamentoTextBox.Location = New System.Drawing.Point(680, 125)
        Me.PagamentoTextBox.Name = "PagamentoTextBox"
        Me.PagamentoTextBox.Size = New System.Drawing.Size(98, 20)
        Me.PagamentoTextBox.TabIndex = 2
        Me.PagamentoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'AcrescimoTextBox
        '
        Me.AcrescimoTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AcrescimoTextBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AcrescimoTextBox.ForeColor = System.Drawing.Color.Maroon
        Me.AcrescimoTextBox.Location = New System.Drawing.Point(607, 54)
        Me.AcrescimoTextBox.Name = "AcrescimoTextBox"
        Me.AcrescimoTextBox.Size = New System.Drawing.Size(65, 20)
        Me.AcrescimoTextBox.TabIndex = 0
        Me.AcrescimoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DescontoTextBox
        '
        Me.DescontoTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescontoTextBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescontoTextBox.ForeColor = System.Drawing.Color.Black
        Me.DescontoTextBox.Location = New System.Drawing.Point(607, 76)
        Me.DescontoTextBox.Name = "DescontoTextBox"
        Me.DescontoTextBox.Size = New System.Drawing.Size(65, 20)
        Me.DescontoTextBox.TabIndex = 1
        Me.DescontoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DepLabel
        '
        Me.DepLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DepLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DepLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DepLabel.ForeColor = System.Drawing.Color.Maroon
        Me.DepLabel.Location = New System.Drawing.Point(114, 119)
        Me.DepLabel.Name = "DepLabel"
        Me.DepLabel.Size = New System.Drawing.Size(367, 22)
        Me.DepLabel.TabIndex = 17
        Me.DepLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'flagLabel
        '
        Me.flagLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flagLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.flagLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.flagLabel.ForeColor = System.Drawing.Color.Maroon
        Me.flagLabel.Location = New System.Drawing.Point(107, 50)
        Me.flagLabel.Name = "flagLabel"
        Me.flagLabel.Size = New System.Drawing.Size(64, 22)
        Me.flagLabel.TabIndex = 18
        Me.flagLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'clienteLabel
        '
        Me.clienteLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.clienteLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.clienteLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.clienteLabel.ForeColor = System.Drawing.Color.Maroon
        Me.clienteLabel.Location = New System.Drawing.Point(15, 15)
        Me.clienteLabel.Name = "clienteLabel"
        Me.clienteLabel.Size = New System.Drawing.Size(362, 22)
        Me.clienteLabel.TabIndex = 19
        Me.clienteLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'perctFaturaLabel
        '
        Me.perctFaturaLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.perctFaturaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.perctFaturaLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.perctFaturaLabel.ForeColor = System.Drawing.Color.Maroon
        Me.perctFaturaLabel.Location = New System.Drawing.Point(178, 50)
        Me.perctFaturaLabel.Name = "perctFaturaLabel"
        Me.perctFaturaLabel.Size = New System.Drawing.Size(63, 22)
        Me.perctFaturaLabel.TabIndex = 20
        Me.perctFaturaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AtualizadoLabel
        '
        Me.AtualizadoLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AtualizadoLabel.AutoSize = True
        Me.AtualizadoLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AtualizadoLabel.Location = New System.Drawing.Point(11, 50)
        Me.AtualizadoLabel.Name = "AtualizadoLabel"
        Me.AtualizadoLabel.Size = New System.Drawing.Size(90, 19)
        Me.AtualizadoLabel.TabIndex = 21
        Me.AtualizadoLabel.Text = "Atualizado"
        '
        'DependenteLabel
        '
        Me.DependenteLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DependenteLabel.AutoSize = True
        Me.DependenteLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DependenteLabel.Location = New System.Drawing.Point(11, 118)
        Me.DependenteLabel.Name = "DependenteLabel"
        Me.DependenteLabel.Size = New System.Drawing.Size(102, 19)
        Me.DependenteLabel.TabIndex = 22
        Me.DependenteLabel.Text = "Dependente"
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(245, 52)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(151, 19)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "%   Pagamento em"
        '
        'dtaPgtTextBox
        '
        Me.dtaPgtTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtaPgtTextBox.Enabled = False
        Me.dtaPgtTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtaPgtTextBox.ForeColor = System.Drawing.Color.Maroon
        Me.dtaPgtTextBox.Location = New System.Drawing.Point(397, 48)
        Me.dtaPgtTextBox.Name = "dtaPgtTextBox"
        Me.dtaPgtTextBox.Size = New System.Drawing.Size(98, 26)
        Me.dtaPgtTextBox.TabIndex = 24
        Me.dtaPgtTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'PeriodoLabel
        '
        Me.PeriodoLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PeriodoLabel.AutoSize = True
        Me.PeriodoLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PeriodoLabel.Location = New System.Drawing.Point(12, 87)
        Me.PeriodoLabel.Name = "PeriodoLabel"
        Me.PeriodoLabel.Size = New System.Drawing.Size(92, 19)
        Me.PeriodoLabel.TabIndex = 25
        Me.PeriodoLabel.Text = "Periodo de"
        '
        'AteLabel
        '
        Me.AteLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.AteLabel.AutoSize = True
        Me.AteLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AteLabel.Location = New System.Drawing.Point(222, 89)
        Me.AteLabel.Name = "AteLabel"
        Me.AteLabel.Size = New System.Drawing.Size(34, 19)
        Me.AteLabel.TabIndex = 29
        Me.AteLabel.Text = "Até"
        '
        'JurosLabel
        '
        Me.JurosLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.JurosLabel.AutoSize = True
        Me.JurosLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.JurosLabel.Location = New System.Drawing.Point(362, 87)
        Me.JurosLabel.Name = "JurosLabel"
        Me.JurosLabel.Size = New System.Drawing.Size(82, 19)
        Me.JurosLabel.TabIndex = 30
        Me.JurosLabel.Text = "Juros/Dia"
        '
        'F5Button
        '
        Me.F5Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F5Button.Image = CType(resources.GetObject("F5Button.Image"), System.Drawing.Image)
        Me.F5Button.Location = New System.Drawing.Point(216, 525)
        Me.F5Button.Name = "F5Button"
        Me.F5Button.Size = New System.Drawing.Size(76, 29)
        Me.F5Button.TabIndex = 5
        Me.F5Button.Text = "F5"
        Me.F5Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F5Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F5Button.UseVisualStyleBackColor = True
        '
        'F6Button
        '
        Me.F6Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F6Button.Image = CType(resources.GetObject("F6Button.Image"), System.Drawing.Image)
        Me.F6Button.Location = New System.Drawing.Point(296, 525)
        Me.F6Button.Name = "F6Button"
        Me.F6Button.Size = New System.Drawing.Size(75, 29)
        Me.F6Button.TabIndex = 6
        Me.F6Button.Text = "F6"
        Me.F6Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F6Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F6Button.UseVisualStyleBackColor = True
        '
        'F7Button
        '
        Me.F7Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F7Button.Image = CType(resources.GetObject("F7Button.Image"), System.Drawing.Image)
        Me.F7Button.Location = New System.Drawing.Point(374, 525)
        Me.F7Button.Name = "F7Button"
        Me.F7Button.Size = New System.Drawing.Size(75, 29)
        Me.F7Button.TabIndex = 7
        Me.F7Button.Text = "F7"
        Me.F7Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F7Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F7Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(453, 525)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 29)
        Me.F9Button.TabIndex = 9
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'PercentagemDescontoLabel
        '
        Me.PercentagemDescontoLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PercentagemDescontoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PercentagemDescontoLabel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PercentagemDescontoLabel.ForeColor = System.Drawing.Color.Black
        Me.PercentagemDescontoLabel.Location = New System.Drawing.Point(680, 77)
        Me.PercentagemDescontoLabel.Name = "PercentagemDescontoLabel"
        Me.PercentagemDescontoLabel.Size = New System.Drawing.Size(98, 19)
        Me.PercentagemDescontoLabel.TabIndex = 6
        Me.PercentagemDescontoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dePeriodoLabel
        '
        Me.dePeriodoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dePeriodoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dePeriodoLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.dePeriodoLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dePeriodoLabel.ForeColor = System.Drawing.Color.Maroon
        Me.dePeriodoLabel.Location = New System.Drawing.Point(116, 86)
        Me.dePeriodoLabel.Name = "dePeriodoLabel"
        Me.dePeriodoLabel.Size = New System.Drawing.Size(107, 22)
        Me.dePeriodoLabel.TabIndex = 36
        Me.dePeriodoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'atePeriodoLabel
        '
        Me.atePeriodoLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.atePeriodoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.atePeriodoLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.atePeriodoLabel.ForeColor = System.Drawing.Color.Maroon
        Me.atePeriodoLabel.Location = New System.Drawing.Point(256, 86)
        Me.atePeriodoLabel.Name = "atePeriodoLabel"
        Me.atePeriodoLabel.Size = New System.Drawing.Size(109, 22)
        Me.atePeriodoLabel.TabIndex = 37
        Me.atePeriodoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'jurosDiaLabel
        '
        Me.jurosDiaLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.jurosDiaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.jurosDiaLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.jurosDiaLabel.ForeColor = System.Drawing.Color.Maroon
        Me.jurosDiaLabel.Location = New System.Drawing.Point(443, 86)
        Me.jurosDiaLabel.Name = "jurosDiaLabel"
        Me.jurosDiaLabel.Size = New System.Drawing.Size(50, 22)
        Me.jurosDiaLabel.TabIndex = 38
        Me.jurosDiaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.Location = New System.Drawing.Point(8, 154)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(781, 2)
        Me.Label8.TabIndex = 39
        '
        'Label9
        '
        Me.Label9.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label9.Location = New System.Drawing.Point(509, 5)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(5, 151)
        Me.Label9.TabIndex = 40
        '
        'Label10
        '
        Me.Label10.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label10.Location = New System.Drawing.Point(7, 5)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(781, 2)
        Me.Label10.TabIndex = 41
        '
        'Label11
        '
        Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label11.Location = New System.Drawing.Point(787, 5)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(2, 555)
        Me.Label11.TabIndex = 42
        '
        'cpaLabel
        '
        Me.cpaLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cpaLabel.AutoSize = True
        Me.cpaLabel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cpaLabel.Location = New System.Drawing.Point(604, 12)
        Me.cpaLabel.Name = "cpaLabel"
        Me.cpaLabel.Size = New System.Drawing.Size(70, 16)
        Me.cpaLabel.TabIndex = 43
        Me.cpaLabel.Text = "Compras"
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(7, 516)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(781, 2)
        Me.Label2.TabIndex = 44
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(7, 558)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(782, 2)
        Me.Label3.TabIndex = 45
        '
        'f12Button
        '
        Me.f12Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.f12Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.f12Button.Image = CType(resources.GetObject("f12Button.Image"), System.Drawing.Image)
        Me.f12Button.Location = New System.Drawing.Point(534, 526)
        Me.f12Button.Name = "f12Button"
        Me.f12Button.Size = New System.Drawing.Size(75, 29)
        Me.f12Button.TabIndex = 46
        Me.f12Button.Text = "F12"
        Me.f12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.f12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f12Button.UseVisualStyleBackColor = True
        '
        'atrasadoLabel
        '
        Me.atrasadoLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.atrasadoLabel.AutoSize = True
        Me.atrasadoLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.atrasadoLabel.ForeColor = System.Drawing.Color.Red
        Me.atrasadoLabel.Location = New System.Drawing.Point(381, 21)
        Me.atrasadoLabel.Name = "atrasadoLabel"
        Me.atrasadoLabel.Size = New System.Drawing.Size(63, 14)
        Me.atrasadoLabel.TabIndex = 47
        Me.atrasadoLabel.Text = "Atrasado :"
        Me.atrasadoLabel.Visible = False
        '
        'lojaLabel
        '
        Me.lojaLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lojaLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lojaLabel.Location = New System.Drawing.Point(11, 530)
        Me.lojaLabel.Name = "lojaLabel"
        Me.lojaLabel.Size = New System.Drawing.Size(70, 19)
        Me.lojaLabel.TabIndex = 48
        Me.lojaLabel.Text = "Loja-Cx"
        Me.lojaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'codLojaLabel
        '
        Me.codLojaLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.codLojaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.codLojaLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.codLojaLabel.ForeColor = System.Drawing.Color.Maroon
        Me.codLojaLabel.Location = New System.Drawing.Point(88, 528)
        Me.codLojaLabel.Name = "codLojaLabel"
        Me.codLojaLabel.Size = New System.Drawing.Size(120, 22)
        Me.codLojaLabel.TabIndex = 49
        Me.codLojaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'InformativoLabel
        '
        Me.InformativoLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InformativoLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.InformativoLabel.ForeColor = System.Drawing.Color.Red
        Me.InformativoLabel.Location = New System.Drawing.Point(611, 531)
        Me.InformativoLabel.Name = "InformativoLabel"
        Me.InformativoLabel.Size = New System.Drawing.Size(167, 17)
        Me.InformativoLabel.TabIndex = 50
        Me.InformativoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TimerProd
        '
        Me.TimerProd.Interval = 2000
        '
        'FormQui001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.InformativoLabel)
        Me.Controls.Add(Me.codLojaLabel)
        Me.Controls.Add(Me.lojaLabel)
        Me.Controls.Add(Me.atrasadoLabel)
        Me.Controls.Add(Me.f12Button)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cpaLabel)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.jurosDiaLabel)
        Me.Controls.Add(Me.atePeriodoLabel)
        Me.Controls.Add(Me.dePeriodoLabel)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.F7Button)
        Me.Controls.Add(Me.F6Button)
        Me.Controls.Add(Me.F5Button)
        Me.Controls.Add(Me.JurosLabel)
        Me.Controls.Add(Me.AteLabel)
        Me.Controls.Add(Me.PeriodoLabel)
        Me.Controls.Add(Me.dtaPgtTextBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DependenteLabel)
        Me.Controls.Add(Me.AtualizadoLabel)
        Me.Controls.Add(Me.perctFaturaLabel)
        Me.Controls.Add(Me.clienteLabel)
        Me.Controls.Add(Me.flagLabel)
        Me.Controls.Add(Me.DepLabel)
        Me.Controls.Add(Me.DescontoTextBox)
        Me.Controls.Add(Me.AcrescimoTextBox)
        Me.Controls.Add(Me.PagamentoTextBox)
        Me.Controls.Add(Me.PagamentoLabel)
        Me.Controls.Add(Me.TotalaReceberLabel)
        Me.Controls.Add(Me.DescontoLabel)
        Me.Controls.Add(Me.AcrescimoLabel)
        Me.Controls.Add(Me.SaldoLabel)
        Me.Controls.Add(Me.valorTotalLabel)
        Me.Controls.Add(Me.PercentagemDescontoLabel)
        Me.Controls.Add(Me.PercentagemAcrescimoLabel)
        Me.Controls.Add(Me.SaldoEncargoLabel)
        Me.Controls.Add(Me.comprasLabel)
        Me.Controls.Add(Me.produtoDataGridView)
        Me.Controls.Add(Me.vendaDataGridView)
        Me.Controls.Add(Me.Label)
        Me.Controls.Add(Me.Label10)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(800, 600)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "FormQui001"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " "
        CType(Me.vendaDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.produtoDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
