Partial Class FormEvteVik
    Inherits System.Windows.Forms.Form

    'Requerido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents AtendimentoButton As System.Windows.Forms.Button
    Private WithEvents CheckoutButton As System.Windows.Forms.Button
    Friend WithEvents FiscalButton As System.Windows.Forms.Button
    Friend WithEvents SairButton As System.Windows.Forms.Button
    Friend WithEvents MalaButton As System.Windows.Forms.Button
    Friend WithEvents FinanceiroButton As System.Windows.Forms.Button
    Friend WithEvents UsuarioButton As System.Windows.Forms.Button
    Friend WithEvents ConfiguracaoButton As System.Windows.Forms.Button
    Friend WithEvents CadastroButton As System.Windows.Forms.Button
    Friend WithEvents ClienteButton As System.Windows.Forms.Button
    Friend WithEvents EstoqueButton As System.Windows.Forms.Button
    Friend WithEvents ComprasButton As System.Windows.Forms.Button
    Friend WithEvents ProdutoButton As System.Windows.Forms.Button
    Friend WithEvents VersaoLabel As System.Windows.Forms.Label
    Friend WithEvents ContratoLabel As System.Windows.Forms.Label
    Friend WithEvents ExpedicaoButton As System.Windows.Forms.Button
    Friend WithEvents GerenciaButton As System.Windows.Forms.Button
    'Nota: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormEvteVik))
        Me.PontoButton = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ConsultaButton = New System.Windows.Forms.Button()
        Me.OperacaoButton = New System.Windows.Forms.Button()
        Me.AtendimentoButton = New System.Windows.Forms.Button()
        Me.CheckoutButton = New System.Windows.Forms.Button()
        Me.FiscalButton = New System.Windows.Forms.Button()
        Me.SairButton = New System.Windows.Forms.Button()
        Me.MalaButton = New System.Windows.Forms.Button()
        Me.FinanceiroButton = New System.Windows.Forms.Button()
        Me.UsuarioButton = New System.Windows.Forms.Button()
        Me.ConfiguracaoButton = New System.Windows.Forms.Button()
        Me.CadastroButton = New System.Windows.Forms.Button()
        Me.ClienteButton = New System.Windows.Forms.Button()
        Me.EstoqueButton = New System.Windows.Forms.Button()
        Me.ComprasButton = New System.Windows.Forms.Button()
        Me.ProdutoButton = New System.Windows.Forms.Button()
        Me.VersaoLabel = New System.Windows.Forms.Label()
        Me.ContratoLabel = New System.Windows.Forms.Label()
        Me.ExpedicaoButton = New System.Windows.Forms.Button()
        Me.GerenciaButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'PontoButton
        '
        Me.PontoButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PontoButton.BackColor = System.Drawing.Color.Transparent
        Me.PontoButton.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.PontoButton.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.PontoButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.PontoButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.RoyalBlue
        Me.PontoButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.PontoButton.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Bold)
        Me.PontoButton.ForeColor = System.Drawing.Color.MidnightBlue
        Me.PontoButton.Location = New System.Drawing.Point(12, 157)
        Me.PontoButton.Name = "PontoButton"
        Me.PontoButton.Size = New System.Drawing.Size(170, 32)
        Me.PontoButton.TabIndex = 4
        Me.PontoButton.Text = "&Ponto"
        Me.PontoButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.PontoButton.UseVisualStyleBackColor = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 5000
        '
        'ConsultaButton
        '
        Me.ConsultaButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ConsultaButton.BackColor = System.Drawing.Color.Transparent
        Me.ConsultaButton.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.ConsultaButton.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.ConsultaButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ConsultaButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.RoyalBlue
        Me.ConsultaButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ConsultaButton.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Bold)
        Me.ConsultaButton.ForeColor = System.Drawing.Color.MidnightBlue
        Me.ConsultaButton.Location = New System.Drawing.Point(12, 117)
        Me.ConsultaButton.Name = "ConsultaButton"
        Me.ConsultaButton.Size = New System.Drawing.Size(170, 32)
        Me.ConsultaButton.TabIndex = 3
        Me.ConsultaButton.Text = "Co&nsulta"
        Me.ConsultaButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ConsultaButton.UseVisualStyleBackColor = False
        '
        'OperacaoButton
        '
        Me.OperacaoButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OperacaoButton.BackColor = System.Drawing.Color.Transparent
        Me.OperacaoButton.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.OperacaoButton.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.OperacaoButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.OperacaoButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.RoyalBlue
        Me.OperacaoButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OperacaoButton.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Bold)
        Me.OperacaoButton.ForeColor = System.Drawing.Color.MidnightBlue
        Me.OperacaoButton.Location = New System.Drawing.Point(12, 79)
        Me.OperacaoButton.Name = "OperacaoButton"
        Me.OperacaoButton.Size = New System.Drawing.Size(170, 32)
        Me.OperacaoButton.TabIndex = 2
        Me.OperacaoButton.Text = "&Operação"
        Me.OperacaoButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.OperacaoButton.UseVisualStyleBackColor = False
        '
        'AtendimentoButton
        '
        Me.AtendimentoButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.AtendimentoButton.BackColor = System.Drawing.Color.Transparent
        Me.AtendimentoButton.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.AtendimentoButton.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.AtendimentoButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.RoyalBlue
        Me.AtendimentoButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.AtendimentoButton.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Bold)
        Me.AtendimentoButton.ForeColor = System.Drawing.Color.MidnightBlue
        Me.AtendimentoButton.Location = New System.Drawing.Point(12, 42)
        Me.AtendimentoButton.Margin = New System.Windows.Forms.Padding(5)
        Me.AtendimentoButton.Name = "AtendimentoButton"
        Me.AtendimentoButton.Size = New System.Drawing.Size(170, 32)
        Me.AtendimentoButton.TabIndex = 1
        Me.AtendimentoButton.Text = "&Atendimento"
        Me.AtendimentoButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.AtendimentoButton.UseVisualStyleBackColor = False
        '
        'CheckoutButton
        '
        Me.CheckoutButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CheckoutButton.BackColor = System.Drawing.Color.Transparent
        Me.CheckoutButton.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.CheckoutButton.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.CheckoutButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.RoyalBlue
        Me.CheckoutButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CheckoutButton.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Bold)
        Me.CheckoutButton.ForeColor = System.Drawing.Color.MidnightBlue
        Me.CheckoutButton.Location = New System.Drawing.Point(12, 6)
        Me.CheckoutButton.Margin = New System.Windows.Forms.Padding(5)
        Me.CheckoutButton.Name = "CheckoutButton"
        Me.CheckoutButton.Size = New System.Drawing.Size(170, 32)
        Me.CheckoutButton.TabIndex = 0
        Me.CheckoutButton.Text = "&Check-Out"
        Me.CheckoutButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CheckoutButton.UseVisualStyleBackColor = False
        '
        'FiscalButton
        '
        Me.FiscalButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.FiscalButton.BackColor = System.Drawing.Color.Transparent
        Me.FiscalButton.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.FiscalButton.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.FiscalButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.FiscalButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.RoyalBlue
        Me.FiscalButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.FiscalButton.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Bold)
        Me.FiscalButton.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FiscalButton.Location = New System.Drawing.Point(12, 493)
        Me.FiscalButton.Name = "FiscalButton"
        Me.FiscalButton.Size = New System.Drawing.Size(170, 32)
        Me.FiscalButton.TabIndex = 13
        Me.FiscalButton.Text = "&Fiscal"
        Me.FiscalButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FiscalButton.UseVisualStyleBackColor = False
        '
        'SairButton
        '
        Me.SairButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.SairButton.BackColor = System.Drawing.Color.Transparent
        Me.SairButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.SairButton.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.SairButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.SairButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.RoyalBlue
        Me.SairButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.SairButton.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Bold)
        Me.SairButton.ForeColor = System.Drawing.Color.White
        Me.SairButton.Location = New System.Drawing.Point(707, 521)
        Me.SairButton.Name = "SairButton"
        Me.SairButton.Size = New System.Drawing.Size(71, 35)
        Me.SairButton.TabIndex = 17
        Me.SairButton.Text = "&Sair"
        Me.SairButton.UseVisualStyleBackColor = False
        '
        'MalaButton
        '
        Me.MalaButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.MalaButton.BackColor = System.Drawing.Color.Transparent
        Me.MalaButton.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.MalaButton.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.MalaButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.MalaButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.RoyalBlue
        Me.MalaButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.MalaButton.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Bold)
        Me.MalaButton.ForeColor = System.Drawing.Color.Navy
        Me.MalaButton.Location = New System.Drawing.Point(589, 78)
        Me.MalaButton.Name = "MalaButton"
        Me.MalaButton.Size = New System.Drawing.Size(170, 32)
        Me.MalaButton.TabIndex = 16
        Me.MalaButton.Text = "Mala &Direta"
        Me.MalaButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.MalaButton.UseVisualStyleBackColor = False
        '
        'FinanceiroButton
        '
        Me.FinanceiroButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.FinanceiroButton.BackColor = System.Drawing.Color.Transparent
        Me.FinanceiroButton.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.FinanceiroButton.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.FinanceiroButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.FinanceiroButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.RoyalBlue
        Me.FinanceiroButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.FinanceiroButton.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Bold)
        Me.FinanceiroButton.ForeColor = System.Drawing.Color.Navy
        Me.FinanceiroButton.Location = New System.Drawing.Point(589, 6)
        Me.FinanceiroButton.Name = "FinanceiroButton"
        Me.FinanceiroButton.Size = New System.Drawing.Size(170, 32)
        Me.FinanceiroButton.TabIndex = 14
        Me.FinanceiroButton.Text = "F&inanceiro"
        Me.FinanceiroButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FinanceiroButton.UseVisualStyleBackColor = False
        '
        'UsuarioButton
        '
        Me.UsuarioButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.UsuarioButton.BackColor = System.Drawing.Color.Transparent
        Me.UsuarioButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.UsuarioButton.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.UsuarioButton.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.UsuarioButton.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.UsuarioButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.UsuarioButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.RoyalBlue
        Me.UsuarioButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.UsuarioButton.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Bold)
        Me.UsuarioButton.ForeColor = System.Drawing.Color.Navy
        Me.UsuarioButton.Location = New System.Drawing.Point(589, 42)
        Me.UsuarioButton.Name = "UsuarioButton"
        Me.UsuarioButton.Size = New System.Drawing.Size(170, 32)
        Me.UsuarioButton.TabIndex = 15
        Me.UsuarioButton.Text = "&Usuário"
        Me.UsuarioButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.UsuarioButton.UseVisualStyleBackColor = False
        '
        'ConfiguracaoButton
        '
        Me.ConfiguracaoButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ConfiguracaoButton.BackColor = System.Drawing.Color.Transparent
        Me.ConfiguracaoButton.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.ConfiguracaoButton.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.ConfiguracaoButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ConfiguracaoButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.RoyalBlue
        Me.ConfiguracaoButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ConfiguracaoButton.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Bold)
        Me.ConfiguracaoButton.ForeColor = System.Drawing.Color.MidnightBlue
        Me.ConfiguracaoButton.Location = New System.Drawing.Point(12, 457)
        Me.ConfiguracaoButton.Name = "ConfiguracaoButton"
        Me.ConfiguracaoButton.Size = New System.Drawing.Size(170, 32)
        Me.ConfiguracaoButton.TabIndex = 12
        Me.ConfiguracaoButton.Text = "Manut&enção"
        Me.ConfiguracaoButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ConfiguracaoButton.UseVisualStyleBackColor = False
        '
        'CadastroButton
        '
        Me.CadastroButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CadastroButton.BackColor = System.Drawing.Color.Transparent
        Me.CadastroButton.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.CadastroButton.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.CadastroButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CadastroButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.RoyalBlue
        Me.CadastroButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CadastroButton.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Bold)
        Me.CadastroButton.ForeColor = System.Drawing.Color.MidnightBlue
        Me.CadastroButton.Location = New System.Drawing.Point(12, 421)
        Me.CadastroButton.Name = "CadastroButton"
        Me.CadastroButton.Size = New System.Drawing.Size(170, 32)
        Me.CadastroButton.TabIndex = 11
        Me.CadastroButton.Text = "Cadas&tro"
        Me.CadastroButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CadastroButton.UseVisualStyleBackColor = False
        '
        'ClienteButton
        '
        Me.ClienteButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ClienteButton.BackColor = System.Drawing.Color.Transparent
        Me.ClienteButton.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.ClienteButton.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.ClienteButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ClienteButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.RoyalBlue
        Me.ClienteButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ClienteButton.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Bold)
        Me.ClienteButton.ForeColor = System.Drawing.Color.MidnightBlue
        Me.ClienteButton.Location = New System.Drawing.Point(12, 345)
        Me.ClienteButton.Name = "ClienteButton"
        Me.ClienteButton.Size = New System.Drawing.Size(170, 32)
        Me.ClienteButton.TabIndex = 9
        Me.ClienteButton.Text = "C&liente"
        Me.ClienteButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ClienteButton.UseVisualStyleBackColor = False
        '
        'EstoqueButton
        '
        Me.EstoqueButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.EstoqueButton.BackColor = System.Drawing.Color.Transparent
        Me.EstoqueButton.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.EstoqueButton.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.EstoqueButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.EstoqueButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.RoyalBlue
        Me.EstoqueButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.EstoqueButton.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Bold)
        Me.EstoqueButton.ForeColor = System.Drawing.Color.MidnightBlue
        Me.EstoqueButton.Location = New System.Drawing.Point(12, 308)
        Me.EstoqueButton.Name = "EstoqueButton"
        Me.EstoqueButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EstoqueButton.Size = New System.Drawing.Size(170, 32)
        Me.EstoqueButton.TabIndex = 8
        Me.EstoqueButton.Text = "Esto&que"
        Me.EstoqueButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.EstoqueButton.UseVisualStyleBackColor = False
        '
        'ComprasButton
        '
        Me.ComprasButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ComprasButton.BackColor = System.Drawing.Color.Transparent
        Me.ComprasButton.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.ComprasButton.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.ComprasButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ComprasButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.RoyalBlue
        Me.ComprasButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComprasButton.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Bold)
        Me.ComprasButton.ForeColor = System.Drawing.Color.MidnightBlue
        Me.ComprasButton.Location = New System.Drawing.Point(12, 271)
        Me.ComprasButton.Name = "ComprasButton"
        Me.ComprasButton.Size = New System.Drawing.Size(170, 32)
        Me.ComprasButton.TabIndex = 7
        Me.ComprasButton.Text = "Co&mpras"
        Me.ComprasButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ComprasButton.UseVisualStyleBackColor = False
        '
        'ProdutoButton
        '
        Me.ProdutoButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ProdutoButton.BackColor = System.Drawing.Color.Transparent
        Me.ProdutoButton.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.ProdutoButton.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.ProdutoButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.RoyalBlue
        Me.ProdutoButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ProdutoButton.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Bold)
        Me.ProdutoButton.ForeColor = System.Drawing.Color.MidnightBlue
        Me.ProdutoButton.Location = New System.Drawing.Point(12, 234)
        Me.ProdutoButton.Margin = New System.Windows.Forms.Padding(5)
        Me.ProdutoButton.Name = "ProdutoButton"
        Me.ProdutoButton.Size = New System.Drawing.Size(170, 32)
        Me.ProdutoButton.TabIndex = 6
        Me.ProdutoButton.Text = "P&roduto"
        Me.ProdutoButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ProdutoButton.UseVisualStyleBackColor = False
        '
        'VersaoLabel
        '
        Me.VersaoLabel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.VersaoLabel.AutoSize = True
        Me.VersaoLabel.BackColor = System.Drawing.Color.Transparent
        Me.VersaoLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VersaoLabel.ForeColor = System.Drawing.Color.White
        Me.VersaoLabel.Location = New System.Drawing.Point(338, 521)
        Me.VersaoLabel.Name = "VersaoLabel"
        Me.VersaoLabel.Size = New System.Drawing.Size(46, 14)
        Me.VersaoLabel.TabIndex = 38
        Me.VersaoLabel.Text = "Versão"
        Me.VersaoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ContratoLabel
        '
        Me.ContratoLabel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ContratoLabel.AutoSize = True
        Me.ContratoLabel.BackColor = System.Drawing.Color.Transparent
        Me.ContratoLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ContratoLabel.ForeColor = System.Drawing.Color.White
        Me.ContratoLabel.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ContratoLabel.Location = New System.Drawing.Point(338, 536)
        Me.ContratoLabel.Name = "ContratoLabel"
        Me.ContratoLabel.Size = New System.Drawing.Size(55, 14)
        Me.ContratoLabel.TabIndex = 39
        Me.ContratoLabel.Text = "Contrato"
        '
        'ExpedicaoButton
        '
        Me.ExpedicaoButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ExpedicaoButton.BackColor = System.Drawing.Color.Transparent
        Me.ExpedicaoButton.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.ExpedicaoButton.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.ExpedicaoButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ExpedicaoButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.RoyalBlue
        Me.ExpedicaoButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ExpedicaoButton.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Bold)
        Me.ExpedicaoButton.ForeColor = System.Drawing.Color.MidnightBlue
        Me.ExpedicaoButton.Location = New System.Drawing.Point(12, 195)
        Me.ExpedicaoButton.Name = "ExpedicaoButton"
        Me.ExpedicaoButton.Size = New System.Drawing.Size(170, 32)
        Me.ExpedicaoButton.TabIndex = 5
        Me.ExpedicaoButton.Text = "E&xpedição"
        Me.ExpedicaoButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ExpedicaoButton.UseVisualStyleBackColor = False
        '
        'GerenciaButton
        '
        Me.GerenciaButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.GerenciaButton.BackColor = System.Drawing.Color.Transparent
        Me.GerenciaButton.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.GerenciaButton.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.GerenciaButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.GerenciaButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.RoyalBlue
        Me.GerenciaButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GerenciaButton.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Bold)
        Me.GerenciaButton.ForeColor = System.Drawing.Color.MidnightBlue
        Me.GerenciaButton.Location = New System.Drawing.Point(12, 383)
        Me.GerenciaButton.Name = "GerenciaButton"
        Me.GerenciaButton.Size = New System.Drawing.Size(170, 32)
        Me.GerenciaButton.TabIndex = 10
        Me.GerenciaButton.Text = "&Gerência"
        Me.GerenciaButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.GerenciaButton.UseVisualStyleBackColor = False
        '
        'FormEvteVik
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.GerenciaButton)
        Me.Controls.Add(Me.ExpedicaoButton)
        Me.Controls.Add(Me.VersaoLabel)
        Me.Controls.Add(Me.ContratoLabel)
        Me.Controls.Add(Me.PontoButton)
        Me.Controls.Add(Me.ConsultaButton)
        Me.Controls.Add(Me.OperacaoButton)
        Me.Controls.Add(Me.AtendimentoButton)
        Me.Controls.Add(Me.CheckoutButton)
        Me.Controls.Add(Me.FiscalButton)
        Me.Controls.Add(Me.SairButton)
        Me.Controls.Add(Me.MalaButton)
        Me.Controls.Add(Me.FinanceiroButton)
        Me.Controls.Add(Me.UsuarioButton)
        Me.Controls.Add(Me.ConfiguracaoButton)
        Me.Controls.Add(Me.CadastroButton)
        Me.Controls.Add(Me.ClienteButton)
        Me.Controls.Add(Me.EstoqueButton)
        Me.Controls.Add(Me.ComprasButton)
        Me.Controls.Add(Me.ProdutoButton)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(800, 600)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "FormEvteVik"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sistema Welsarel"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PontoButton As Button
    Friend WithEvents Timer1 As Timer
    Friend WithEvents ConsultaButton As Button
    Friend WithEvents OperacaoButton As Button
End Class
