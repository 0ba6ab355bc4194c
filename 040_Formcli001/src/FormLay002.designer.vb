Partial Class FormLay002
    Inherits System.Windows.Forms.Form

    'Observação: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormLay002))
        Me.TamanhoLabel = New System.Windows.Forms.Label()
        Me.RodapeTextBox = New System.Windows.Forms.TextBox()
        Me.TamanhoTextBox = New System.Windows.Forms.TextBox()
        Me.ConteudoLabel = New System.Windows.Forms.Label()
        Me.CabecalhoTextBox = New System.Windows.Forms.TextBox()
        Me.CorpoTextBox = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.InicioTextBox = New System.Windows.Forms.TextBox()
        Me.InicioLabel = New System.Windows.Forms.Label()
        Me.ConteudoTextBox = New System.Windows.Forms.TextBox()
        Me.InicioButton = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CamposListBox = New System.Windows.Forms.ListBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.DataLabel = New System.Windows.Forms.Label()
        Me.ZerosLabel = New System.Windows.Forms.Label()
        Me.CasaDecimalLabel = New System.Windows.Forms.Label()
        Me.F4Button = New System.Windows.Forms.Button()
        Me.F6Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.CodigoLabel = New System.Windows.Forms.Label()
        Me.NumeroLabel = New System.Windows.Forms.Label()
        Me.EmpresaLabel = New System.Windows.Forms.Label()
        Me.DescricaoLabel = New System.Windows.Forms.Label()
        Me.CasaDecimalPanel = New System.Windows.Forms.Panel()
        Me.VirgulaRadioButton = New System.Windows.Forms.RadioButton()
        Me.PontoRadioButton = New System.Windows.Forms.RadioButton()
        Me.NadaRadioButton = New System.Windows.Forms.RadioButton()
        Me.ZerosPanel = New System.Windows.Forms.Panel()
        Me.SimRadioButton = New System.Windows.Forms.RadioButton()
        Me.NaoRadioButton = New System.Windows.Forms.RadioButton()
        Me.OpcaoPanel = New System.Windows.Forms.Panel()
        Me.InclusaoRadioButton = New System.Windows.Forms.RadioButton()
        Me.AlteracaoRadioButton = New System.Windows.Forms.RadioButton()
        Me.ConsultaRadioButton = New System.Windows.Forms.RadioButton()
        Me.CabecalhoPanel = New System.Windows.Forms.Panel()
        Me.RodapeRadioButton = New System.Windows.Forms.RadioButton()
        Me.CorpoRadioButton = New System.Windows.Forms.RadioButton()
        Me.CabecalhoRadioButton = New System.Windows.Forms.RadioButton()
        Me.DriveTextBox = New System.Windows.Forms.TextBox()
        Me.ArquivoTextBox = New System.Windows.Forms.TextBox()
        Me.DriveLabel = New System.Windows.Forms.Label()
        Me.ArquivoLabel = New System.Windows.Forms.Label()
        Me.TabelaPanel = New System.Windows.Forms.Panel()
        Me.RespostanaoRadioButton = New System.Windows.Forms.RadioButton()
        Me.RespostasimRadioButton = New System.Windows.Forms.RadioButton()
        Me.TabelaLabel = New System.Windows.Forms.Label()
        Me.EntradaRadioButton = New System.Windows.Forms.RadioButton()
        Me.LayoutLabel = New System.Windows.Forms.Label()
        Me.DataComboBox = New System.Windows.Forms.ComboBox()
        Me.xLabel = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.HorarioComboBox = New System.Windows.Forms.ComboBox()
        Me.HorarioLabel = New System.Windows.Forms.Label()
        Me.SaidaRadioButton = New System.Windows.Forms.RadioButton()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SimExtRadioButton = New System.Windows.Forms.RadioButton()
        Me.NaoExtRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.ArquivoExternoTextBox = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.ParametroTextBox = New System.Windows.Forms.TextBox()
        Me.CasaDecimalPanel.SuspendLayout()
        Me.ZerosPanel.SuspendLayout()
        Me.OpcaoPanel.SuspendLayout()
        Me.CabecalhoPanel.SuspendLayout()
        Me.TabelaPanel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TamanhoLabel
        '
        Me.TamanhoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TamanhoLabel.AutoSize = True
        Me.TamanhoLabel.ForeColor = System.Drawing.Color.Navy
        Me.TamanhoLabel.Location = New System.Drawing.Point(452, 388)
        Me.TamanhoLabel.Name = "TamanhoLabel"
        Me.TamanhoLabel.Size = New System.Drawing.Size(111, 19)
        Me.TamanhoLabel.TabIndex = 1
        Me.TamanhoLabel.Text = "Tamanho/Qtd"
        '
        'RodapeTextBox
        '
        Me.RodapeTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RodapeTextBox.Location = New System.Drawing.Point(149, 197)
        Me.RodapeTextBox.Name = "RodapeTextBox"
        Me.RodapeTextBox.Size = New System.Drawing.Size(631, 26)
        Me.RodapeTextBox.TabIndex = 8
        '
        'TamanhoTextBox
        '
        Me.TamanhoTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TamanhoTextBox.Location = New System.Drawing.Point(573, 385)
        Me.TamanhoTextBox.Name = "TamanhoTextBox"
        Me.TamanhoTextBox.Size = New System.Drawing.Size(62, 26)
        Me.TamanhoTextBox.TabIndex = 14
        Me.TamanhoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ConteudoLabel
        '
        Me.ConteudoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConteudoLabel.AutoSize = True
        Me.ConteudoLabel.ForeColor = System.Drawing.Color.Navy
        Me.ConteudoLabel.Location = New System.Drawing.Point(452, 274)
        Me.ConteudoLabel.Name = "ConteudoLabel"
        Me.ConteudoLabel.Size = New System.Drawing.Size(85, 19)
        Me.ConteudoLabel.TabIndex = 3
        Me.ConteudoLabel.Text = "Conteúdo"
        '
        'CabecalhoTextBox
        '
        Me.CabecalhoTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CabecalhoTextBox.Location = New System.Drawing.Point(148, 132)
        Me.CabecalhoTextBox.Name = "CabecalhoTextBox"
        Me.CabecalhoTextBox.Size = New System.Drawing.Size(632, 26)
        Me.CabecalhoTextBox.TabIndex = 6
        '
        'CorpoTextBox
        '
        Me.CorpoTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CorpoTextBox.Location = New System.Drawing.Point(149, 165)
        Me.CorpoTextBox.Name = "CorpoTextBox"
        Me.CorpoTextBox.Size = New System.Drawing.Size(631, 26)
        Me.CorpoTextBox.TabIndex = 7
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.Location = New System.Drawing.Point(7, 124)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(777, 2)
        Me.Label8.TabIndex = 12
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label9.Location = New System.Drawing.Point(7, 228)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(777, 2)
        Me.Label9.TabIndex = 13
        '
        'Label10
        '
        Me.Label10.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label10.Location = New System.Drawing.Point(7, 263)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(777, 2)
        Me.Label10.TabIndex = 14
        '
        'Label11
        '
        Me.Label11.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label11.Location = New System.Drawing.Point(7, 9)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(2, 554)
        Me.Label11.TabIndex = 15
        '
        'Label12
        '
        Me.Label12.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label12.Location = New System.Drawing.Point(8, 9)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(777, 2)
        Me.Label12.TabIndex = 16
        '
        'Label13
        '
        Me.Label13.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label13.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label13.Location = New System.Drawing.Point(783, 9)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(2, 554)
        Me.Label13.TabIndex = 17
        '
        'InicioTextBox
        '
        Me.InicioTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InicioTextBox.Location = New System.Drawing.Point(712, 385)
        Me.InicioTextBox.Name = "InicioTextBox"
        Me.InicioTextBox.Size = New System.Drawing.Size(54, 26)
        Me.InicioTextBox.TabIndex = 15
        Me.InicioTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'InicioLabel
        '
        Me.InicioLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InicioLabel.AutoSize = True
        Me.InicioLabel.ForeColor = System.Drawing.Color.Navy
        Me.InicioLabel.Location = New System.Drawing.Point(647, 388)
        Me.InicioLabel.Name = "InicioLabel"
        Me.InicioLabel.Size = New System.Drawing.Size(50, 19)
        Me.InicioLabel.TabIndex = 22
        Me.InicioLabel.Text = "Inicio"
        '
        'ConteudoTextBox
        '
        Me.ConteudoTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConteudoTextBox.Location = New System.Drawing.Point(573, 271)
        Me.ConteudoTextBox.Name = "ConteudoTextBox"
        Me.ConteudoTextBox.Size = New System.Drawing.Size(193, 26)
        Me.ConteudoTextBox.TabIndex = 11
        '
        'InicioButton
        '
        Me.InicioButton.BackgroundImage = CType(resources.GetObject("InicioButton.BackgroundImage"), System.Drawing.Image)
        Me.InicioButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.InicioButton.Location = New System.Drawing.Point(-79, 164)
        Me.InicioButton.Name = "InicioButton"
        Me.InicioButton.Size = New System.Drawing.Size(53, 38)
        Me.InicioButton.TabIndex = 56
        Me.InicioButton.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(7, 83)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(777, 2)
        Me.Label3.TabIndex = 7
        '
        'CamposListBox
        '
        Me.CamposListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CamposListBox.FormattingEnabled = True
        Me.CamposListBox.ItemHeight = 19
        Me.CamposListBox.Location = New System.Drawing.Point(13, 275)
        Me.CamposListBox.Name = "CamposListBox"
        Me.CamposListBox.Size = New System.Drawing.Size(436, 232)
        Me.CamposListBox.TabIndex = 10
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(7, 560)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(777, 2)
        Me.Label5.TabIndex = 66
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(451, 341)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(334, 2)
        Me.Label1.TabIndex = 67
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(451, 381)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(334, 2)
        Me.Label6.TabIndex = 68
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(450, 420)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(334, 2)
        Me.Label7.TabIndex = 69
        '
        'Label14
        '
        Me.Label14.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label14.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label14.Location = New System.Drawing.Point(450, 463)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(334, 2)
        Me.Label14.TabIndex = 70
        '
        'Label15
        '
        Me.Label15.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label15.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label15.Location = New System.Drawing.Point(448, 506)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(336, 2)
        Me.Label15.TabIndex = 71
        '
        'DataLabel
        '
        Me.DataLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataLabel.AutoSize = True
        Me.DataLabel.ForeColor = System.Drawing.Color.Navy
        Me.DataLabel.Location = New System.Drawing.Point(453, 354)
        Me.DataLabel.Name = "DataLabel"
        Me.DataLabel.Size = New System.Drawing.Size(44, 19)
        Me.DataLabel.TabIndex = 72
        Me.DataLabel.Text = "Data"
        '
        'ZerosLabel
        '
        Me.ZerosLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ZerosLabel.AutoSize = True
        Me.ZerosLabel.ForeColor = System.Drawing.Color.Navy
        Me.ZerosLabel.Location = New System.Drawing.Point(453, 432)
        Me.ZerosLabel.Name = "ZerosLabel"
        Me.ZerosLabel.Size = New System.Drawing.Size(52, 19)
        Me.ZerosLabel.TabIndex = 73
        Me.ZerosLabel.Text = "Zeros"
        '
        'CasaDecimalLabel
        '
        Me.CasaDecimalLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CasaDecimalLabel.AutoSize = True
        Me.CasaDecimalLabel.ForeColor = System.Drawing.Color.Navy
        Me.CasaDecimalLabel.Location = New System.Drawing.Point(453, 475)
        Me.CasaDecimalLabel.Name = "CasaDecimalLabel"
        Me.CasaDecimalLabel.Size = New System.Drawing.Size(113, 19)
        Me.CasaDecimalLabel.TabIndex = 74
        Me.CasaDecimalLabel.Text = "Casa Decimal"
        '
        'F4Button
        '
        Me.F4Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F4Button.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F4Button.ForeColor = System.Drawing.Color.Black
        Me.F4Button.Image = CType(resources.GetObject("F4Button.Image"), System.Drawing.Image)
        Me.F4Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F4Button.Location = New System.Drawing.Point(203, 516)
        Me.F4Button.Name = "F4Button"
        Me.F4Button.Size = New System.Drawing.Size(87, 34)
        Me.F4Button.TabIndex = 18
        Me.F4Button.Text = "F4"
        Me.F4Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F4Button.UseVisualStyleBackColor = True
        '
        'F6Button
        '
        Me.F6Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F6Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F6Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F6Button.ForeColor = System.Drawing.Color.Black
        Me.F6Button.Image = CType(resources.GetObject("F6Button.Image"), System.Drawing.Image)
        Me.F6Button.Location = New System.Drawing.Point(296, 516)
        Me.F6Button.Name = "F6Button"
        Me.F6Button.Size = New System.Drawing.Size(87, 34)
        Me.F6Button.TabIndex = 19
        Me.F6Button.Text = "F6"
        Me.F6Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F6Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F6Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F9Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F9Button.ForeColor = System.Drawing.Color.Black
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(389, 516)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(88, 34)
        Me.F9Button.TabIndex = 20
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F12Button
        '
        Me.F12Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F12Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F12Button.ForeColor = System.Drawing.Color.Black
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(483, 516)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(88, 34)
        Me.F12Button.TabIndex = 21
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'CodigoLabel
        '
        Me.CodigoLabel.AutoSize = True
        Me.CodigoLabel.Location = New System.Drawing.Point(59, 20)
        Me.CodigoLabel.Name = "CodigoLabel"
        Me.CodigoLabel.Size = New System.Drawing.Size(65, 19)
        Me.CodigoLabel.TabIndex = 85
        Me.CodigoLabel.Text = "Codigo"
        '
        'NumeroLabel
        '
        Me.NumeroLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.NumeroLabel.Location = New System.Drawing.Point(128, 20)
        Me.NumeroLabel.Name = "NumeroLabel"
        Me.NumeroLabel.Size = New System.Drawing.Size(77, 19)
        Me.NumeroLabel.TabIndex = 86
        Me.NumeroLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'EmpresaLabel
        '
        Me.EmpresaLabel.AutoSize = True
        Me.EmpresaLabel.Location = New System.Drawing.Point(211, 20)
        Me.EmpresaLabel.Name = "EmpresaLabel"
        Me.EmpresaLabel.Size = New System.Drawing.Size(77, 19)
        Me.EmpresaLabel.TabIndex = 87
        Me.EmpresaLabel.Text = "Empresa"
        '
        'DescricaoLabel
        '
        Me.DescricaoLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescricaoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DescricaoLabel.Location = New System.Drawing.Point(294, 20)
        Me.DescricaoLabel.Name = "DescricaoLabel"
        Me.DescricaoLabel.Size = New System.Drawing.Size(483, 19)
        Me.DescricaoLabel.TabIndex = 88
        '
        'CasaDecimalPanel
        '
        Me.CasaDecimalPanel.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.CasaDecimalPanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CasaDecimalPanel.Controls.Add(Me.VirgulaRadioButton)
        Me.CasaDecimalPanel.Controls.Add(Me.PontoRadioButton)
        Me.CasaDecimalPanel.Controls.Add(Me.NadaRadioButton)
        Me.CasaDecimalPanel.Location = New System.Drawing.Point(566, 470)
        Me.CasaDecimalPanel.Name = "CasaDecimalPanel"
        Me.CasaDecimalPanel.Size = New System.Drawing.Size(211, 28)
        Me.CasaDecimalPanel.TabIndex = 17
        '
        'VirgulaRadioButton
        '
        Me.VirgulaRadioButton.AutoSize = True
        Me.VirgulaRadioButton.ForeColor = System.Drawing.Color.Maroon
        Me.VirgulaRadioButton.Location = New System.Drawing.Point(155, 3)
        Me.VirgulaRadioButton.Name = "VirgulaRadioButton"
        Me.VirgulaRadioButton.Size = New System.Drawing.Size(49, 23)
        Me.VirgulaRadioButton.TabIndex = 2
        Me.VirgulaRadioButton.Text = "( , )"
        Me.VirgulaRadioButton.UseVisualStyleBackColor = True
        '
        'PontoRadioButton
        '
        Me.PontoRadioButton.AutoSize = True
        Me.PontoRadioButton.ForeColor = System.Drawing.Color.Maroon
        Me.PontoRadioButton.Location = New System.Drawing.Point(82, 3)
        Me.PontoRadioButton.Name = "PontoRadioButton"
        Me.PontoRadioButton.Size = New System.Drawing.Size(49, 23)
        Me.PontoRadioButton.TabIndex = 1
        Me.PontoRadioButton.Text = "( . )"
        Me.PontoRadioButton.UseVisualStyleBackColor = True
        '
        'NadaRadioButton
        '
        Me.NadaRadioButton.AutoSize = True
        Me.NadaRadioButton.ForeColor = System.Drawing.Color.Maroon
        Me.NadaRadioButton.Location = New System.Drawing.Point(10, 3)
        Me.NadaRadioButton.Name = "NadaRadioButton"
        Me.NadaRadioButton.Size = New System.Drawing.Size(41, 23)
        Me.NadaRadioButton.TabIndex = 0
        Me.NadaRadioButton.Text = "( )"
        Me.NadaRadioButton.UseVisualStyleBackColor = True
        '
        'ZerosPanel
        '
        Me.ZerosPanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ZerosPanel.Controls.Add(Me.SimRadioButton)
        Me.ZerosPanel.Controls.Add(Me.NaoRadioButton)
        Me.ZerosPanel.Location = New System.Drawing.Point(568, 429)
        Me.ZerosPanel.Name = "ZerosPanel"
        Me.ZerosPanel.Size = New System.Drawing.Size(209, 26)
        Me.ZerosPanel.TabIndex = 16
        '
        'SimRadioButton
        '
        Me.SimRadioButton.AutoSize = True
        Me.SimRadioButton.ForeColor = System.Drawing.Color.Maroon
        Me.SimRadioButton.Location = New System.Drawing.Point(135, 1)
        Me.SimRadioButton.Name = "SimRadioButton"
        Me.SimRadioButton.Size = New System.Drawing.Size(56, 23)
        Me.SimRadioButton.TabIndex = 1
        Me.SimRadioButton.Text = "Sim"
        Me.SimRadioButton.UseVisualStyleBackColor = True
        '
        'NaoRadioButton
        '
        Me.NaoRadioButton.AutoSize = True
        Me.NaoRadioButton.ForeColor = System.Drawing.Color.Maroon
        Me.NaoRadioButton.Location = New System.Drawing.Point(9, 1)
        Me.NaoRadioButton.Name = "NaoRadioButton"
        Me.NaoRadioButton.Size = New System.Drawing.Size(58, 23)
        Me.NaoRadioButton.TabIndex = 0
        Me.NaoRadioButton.Text = "Não"
        Me.NaoRadioButton.UseVisualStyleBackColor = True
        '
        'OpcaoPanel
        '
        Me.OpcaoPanel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OpcaoPanel.Controls.Add(Me.InclusaoRadioButton)
        Me.OpcaoPanel.Controls.Add(Me.AlteracaoRadioButton)
        Me.OpcaoPanel.Controls.Add(Me.ConsultaRadioButton)
        Me.OpcaoPanel.Location = New System.Drawing.Point(20, 232)
        Me.OpcaoPanel.Name = "OpcaoPanel"
        Me.OpcaoPanel.Size = New System.Drawing.Size(752, 28)
        Me.OpcaoPanel.TabIndex = 9
        '
        'InclusaoRadioButton
        '
        Me.InclusaoRadioButton.AutoSize = True
        Me.InclusaoRadioButton.ForeColor = System.Drawing.Color.Maroon
        Me.InclusaoRadioButton.Location = New System.Drawing.Point(646, 1)
        Me.InclusaoRadioButton.Name = "InclusaoRadioButton"
        Me.InclusaoRadioButton.Size = New System.Drawing.Size(92, 23)
        Me.InclusaoRadioButton.TabIndex = 2
        Me.InclusaoRadioButton.Text = "Inclusão"
        Me.InclusaoRadioButton.UseVisualStyleBackColor = True
        '
        'AlteracaoRadioButton
        '
        Me.AlteracaoRadioButton.AutoSize = True
        Me.AlteracaoRadioButton.ForeColor = System.Drawing.Color.Maroon
        Me.AlteracaoRadioButton.Location = New System.Drawing.Point(300, 1)
        Me.AlteracaoRadioButton.Name = "AlteracaoRadioButton"
        Me.AlteracaoRadioButton.Size = New System.Drawing.Size(99, 23)
        Me.AlteracaoRadioButton.TabIndex = 1
        Me.AlteracaoRadioButton.Text = "Alteração"
        Me.AlteracaoRadioButton.UseVisualStyleBackColor = True
        '
        'ConsultaRadioButton
        '
        Me.ConsultaRadioButton.AutoSize = True
        Me.ConsultaRadioButton.ForeColor = System.Drawing.Color.Maroon
        Me.ConsultaRadioButton.Location = New System.Drawing.Point(6, 1)
        Me.ConsultaRadioButton.Name = "ConsultaRadioButton"
        Me.ConsultaRadioButton.Size = New System.Drawing.Size(96, 23)
        Me.ConsultaRadioButton.TabIndex = 0
        Me.ConsultaRadioButton.Text = "Consulta"
        Me.ConsultaRadioButton.UseVisualStyleBackColor = True
        '
        'CabecalhoPanel
        '
        Me.CabecalhoPanel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.CabecalhoPanel.Controls.Add(Me.RodapeRadioButton)
        Me.CabecalhoPanel.Controls.Add(Me.CorpoRadioButton)
        Me.CabecalhoPanel.Controls.Add(Me.CabecalhoRadioButton)
        Me.CabecalhoPanel.Location = New System.Drawing.Point(15, 131)
        Me.CabecalhoPanel.Name = "CabecalhoPanel"
        Me.CabecalhoPanel.Size = New System.Drawing.Size(129, 92)
        Me.CabecalhoPanel.TabIndex = 5
        Me.CabecalhoPanel.TabStop = True
        '
        'RodapeRadioButton
        '
        Me.RodapeRadioButton.AutoSize = True
        Me.RodapeRadioButton.Location = New System.Drawing.Point(10, 67)
        Me.RodapeRadioButton.Name = "RodapeRadioButton"
        Me.RodapeRadioButton.Size = New System.Drawing.Size(87, 23)
        Me.RodapeRadioButton.TabIndex = 2
        Me.RodapeRadioButton.Text = "Rodape"
        Me.RodapeRadioButton.UseVisualStyleBackColor = True
        '
        'CorpoRadioButton
        '
        Me.CorpoRadioButton.AutoSize = True
        Me.CorpoRadioButton.Location = New System.Drawing.Point(10, 34)
        Me.CorpoRadioButton.Name = "CorpoRadioButton"
        Me.CorpoRadioButton.Size = New System.Drawing.Size(75, 23)
        Me.CorpoRadioButton.TabIndex = 1
        Me.CorpoRadioButton.Text = "Corpo"
        Me.CorpoRadioButton.UseVisualStyleBackColor = True
        '
        'CabecalhoRadioButton
        '
        Me.CabecalhoRadioButton.AutoSize = True
        Me.CabecalhoRadioButton.Location = New System.Drawing.Point(10, 3)
        Me.CabecalhoRadioButton.Name = "CabecalhoRadioButton"
        Me.CabecalhoRadioButton.Size = New System.Drawing.Size(109, 23)
        Me.CabecalhoRadioButton.TabIndex = 0
        Me.CabecalhoRadioButton.Text = "Cabeçalho"
        Me.CabecalhoRadioButton.UseVisualStyleBackColor = True
        '
        'DriveTextBox
        '
        Me.DriveTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.DriveTextBox.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.DriveTextBox.Location = New System.Drawing.Point(328, 89)
        Me.DriveTextBox.MaxLength = 1
        Me.DriveTextBox.Name = "DriveTextBox"
        Me.DriveTextBox.Size = New System.Drawing.Size(34, 23)
        Me.DriveTextBox.TabIndex = 2
        '
        'ArquivoTextBox
        '
        Me.ArquivoTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ArquivoTextBox.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ArquivoTextBox.Location = New System.Drawing.Point(431, 89)
        Me.ArquivoTextBox.MaxLength = 20
        Me.ArquivoTextBox.Name = "ArquivoTextBox"
        Me.ArquivoTextBox.Size = New System.Drawing.Size(106, 23)
        Me.ArquivoTextBox.TabIndex = 3
        '
        'DriveLabel
        '
        Me.DriveLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.DriveLabel.AutoSize = True
        Me.DriveLabel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.DriveLabel.Location = New System.Drawing.Point(280, 94)
        Me.DriveLabel.Name = "DriveLabel"
        Me.DriveLabel.Size = New System.Drawing.Size(46, 16)
        Me.DriveLabel.TabIndex = 101
        Me.DriveLabel.Text = "Drive"
        '
        'ArquivoLabel
        '
        Me.ArquivoLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ArquivoLabel.AutoSize = True
        Me.ArquivoLabel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ArquivoLabel.Location = New System.Drawing.Point(367, 93)
        Me.ArquivoLabel.Name = "ArquivoLabel"
        Me.ArquivoLabel.Size = New System.Drawing.Size(63, 16)
        Me.ArquivoLabel.TabIndex = 103
        Me.ArquivoLabel.Text = "Arquivo"
        '
        'TabelaPanel
        '
        Me.TabelaPanel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.TabelaPanel.Controls.Add(Me.RespostanaoRadioButton)
        Me.TabelaPanel.Controls.Add(Me.RespostasimRadioButton)
        Me.TabelaPanel.Controls.Add(Me.TabelaLabel)
        Me.TabelaPanel.Location = New System.Drawing.Point(543, 89)
        Me.TabelaPanel.Name = "TabelaPanel"
        Me.TabelaPanel.Size = New System.Drawing.Size(229, 22)
        Me.TabelaPanel.TabIndex = 4
        Me.TabelaPanel.TabStop = True
        '
        'RespostanaoRadioButton
        '
        Me.RespostanaoRadioButton.AutoSize = True
        Me.RespostanaoRadioButton.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.RespostanaoRadioButton.ForeColor = System.Drawing.Color.Maroon
        Me.RespostanaoRadioButton.Location = New System.Drawing.Point(170, 1)
        Me.RespostanaoRadioButton.Name = "RespostanaoRadioButton"
        Me.RespostanaoRadioButton.Size = New System.Drawing.Size(53, 20)
        Me.RespostanaoRadioButton.TabIndex = 1
        Me.RespostanaoRadioButton.Text = "Não"
        Me.RespostanaoRadioButton.UseVisualStyleBackColor = True
        '
        'RespostasimRadioButton
        '
        Me.RespostasimRadioButton.AutoSize = True
        Me.RespostasimRadioButton.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.RespostasimRadioButton.ForeColor = System.Drawing.Color.Maroon
        Me.RespostasimRadioButton.Location = New System.Drawing.Point(99, 1)
        Me.RespostasimRadioButton.Name = "RespostasimRadioButton"
        Me.RespostasimRadioButton.Size = New System.Drawing.Size(51, 20)
        Me.RespostasimRadioButton.TabIndex = 0
        Me.RespostasimRadioButton.Text = "Sim"
        Me.RespostasimRadioButton.UseVisualStyleBackColor = True
        '
        'TabelaLabel
        '
        Me.TabelaLabel.AutoSize = True
        Me.TabelaLabel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.TabelaLabel.Location = New System.Drawing.Point(14, 3)
        Me.TabelaLabel.Name = "TabelaLabel"
        Me.TabelaLabel.Size = New System.Drawing.Size(60, 16)
        Me.TabelaLabel.TabIndex = 2
        Me.TabelaLabel.Text = "Totaliza"
        '
        'EntradaRadioButton
        '
        Me.EntradaRadioButton.AutoSize = True
        Me.EntradaRadioButton.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.EntradaRadioButton.ForeColor = System.Drawing.Color.Maroon
        Me.EntradaRadioButton.Location = New System.Drawing.Point(174, 91)
        Me.EntradaRadioButton.Name = "EntradaRadioButton"
        Me.EntradaRadioButton.Size = New System.Drawing.Size(80, 20)
        Me.EntradaRadioButton.TabIndex = 1
        Me.EntradaRadioButton.Text = "Entrada"
        Me.EntradaRadioButton.UseVisualStyleBackColor = True
        '
        'LayoutLabel
        '
        Me.LayoutLabel.AutoSize = True
        Me.LayoutLabel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.LayoutLabel.Location = New System.Drawing.Point(41, 93)
        Me.LayoutLabel.Name = "LayoutLabel"
        Me.LayoutLabel.Size = New System.Drawing.Size(54, 16)
        Me.LayoutLabel.TabIndex = 96
        Me.LayoutLabel.Text = "Layout"
        '
        'DataComboBox
        '
        Me.DataComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.DataComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.DataComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DataComboBox.FormattingEnabled = True
        Me.DataComboBox.Location = New System.Drawing.Point(572, 348)
        Me.DataComboBox.Name = "DataComboBox"
        Me.DataComboBox.Size = New System.Drawing.Size(193, 27)
        Me.DataComboBox.TabIndex = 13
        '
        'xLabel
        '
        Me.xLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.xLabel.Location = New System.Drawing.Point(729, 515)
        Me.xLabel.Name = "xLabel"
        Me.xLabel.Size = New System.Drawing.Size(39, 26)
        Me.xLabel.TabIndex = 105
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(450, 302)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(334, 2)
        Me.Label2.TabIndex = 106
        '
        'HorarioComboBox
        '
        Me.HorarioComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.HorarioComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.HorarioComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HorarioComboBox.FormattingEnabled = True
        Me.HorarioComboBox.Location = New System.Drawing.Point(573, 309)
        Me.HorarioComboBox.Name = "HorarioComboBox"
        Me.HorarioComboBox.Size = New System.Drawing.Size(193, 27)
        Me.HorarioComboBox.TabIndex = 12
        '
        'HorarioLabel
        '
        Me.HorarioLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HorarioLabel.AutoSize = True
        Me.HorarioLabel.ForeColor = System.Drawing.Color.Navy
        Me.HorarioLabel.Location = New System.Drawing.Point(455, 314)
        Me.HorarioLabel.Name = "HorarioLabel"
        Me.HorarioLabel.Size = New System.Drawing.Size(66, 19)
        Me.HorarioLabel.TabIndex = 107
        Me.HorarioLabel.Text = "Horário"
        '
        'SaidaRadioButton
        '
        Me.SaidaRadioButton.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.SaidaRadioButton.ForeColor = System.Drawing.Color.Maroon
        Me.SaidaRadioButton.Location = New System.Drawing.Point(101, 91)
        Me.SaidaRadioButton.Name = "SaidaRadioButton"
        Me.SaidaRadioButton.Size = New System.Drawing.Size(64, 20)
        Me.SaidaRadioButton.TabIndex = 0
        Me.SaidaRadioButton.Text = "Saída"
        Me.SaidaRadioButton.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(7, 46)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(777, 2)
        Me.Label4.TabIndex = 108
        '
        'Panel1
        '
        Me.Panel1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Panel1.Controls.Add(Me.SimExtRadioButton)
        Me.Panel1.Controls.Add(Me.NaoExtRadioButton)
        Me.Panel1.Controls.Add(Me.Label16)
        Me.Panel1.Location = New System.Drawing.Point(9, 53)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(279, 27)
        Me.Panel1.TabIndex = 5
        Me.Panel1.TabStop = True
        '
        'SimExtRadioButton
        '
        Me.SimExtRadioButton.AutoSize = True
        Me.SimExtRadioButton.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.SimExtRadioButton.ForeColor = System.Drawing.Color.Maroon
        Me.SimExtRadioButton.Location = New System.Drawing.Point(92, 3)
        Me.SimExtRadioButton.Name = "SimExtRadioButton"
        Me.SimExtRadioButton.Size = New System.Drawing.Size(51, 20)
        Me.SimExtRadioButton.TabIndex = 0
        Me.SimExtRadioButton.Text = "Sim"
        Me.SimExtRadioButton.UseVisualStyleBackColor = True
        '
        'NaoExtRadioButton
        '
        Me.NaoExtRadioButton.AutoSize = True
        Me.NaoExtRadioButton.Checked = True
        Me.NaoExtRadioButton.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.NaoExtRadioButton.ForeColor = System.Drawing.Color.Maroon
        Me.NaoExtRadioButton.Location = New System.Drawing.Point(165, 3)
        Me.NaoExtRadioButton.Name = "NaoExtRadioButton"
        Me.NaoExtRadioButton.Size = New System.Drawing.Size(53, 20)
        Me.NaoExtRadioButton.TabIndex = 1
        Me.NaoExtRadioButton.TabStop = True
        Me.NaoExtRadioButton.Text = "Não"
        Me.NaoExtRadioButton.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label16.Location = New System.Drawing.Point(23, 5)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(63, 16)
        Me.Label16.TabIndex = 2
        Me.Label16.Text = "Externo"
        '
        'ArquivoExternoTextBox
        '
        Me.ArquivoExternoTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ArquivoExternoTextBox.Enabled = False
        Me.ArquivoExternoTextBox.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ArquivoExternoTextBox.Location = New System.Drawing.Point(431, 55)
        Me.ArquivoExternoTextBox.MaxLength = 200
        Me.ArquivoExternoTextBox.Name = "ArquivoExternoTextBox"
        Me.ArquivoExternoTextBox.Size = New System.Drawing.Size(106, 23)
        Me.ArquivoExternoTextBox.TabIndex = 109
        '
        'Label17
        '
        Me.Label17.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label17.Location = New System.Drawing.Point(367, 58)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(63, 16)
        Me.Label17.TabIndex = 110
        Me.Label17.Text = "Arquivo"
        '
        'Label18
        '
        Me.Label18.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label18.Location = New System.Drawing.Point(546, 58)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(80, 16)
        Me.Label18.TabIndex = 111
        Me.Label18.Text = "Parâmetro"
        '
        'ParametroTextBox
        '
        Me.ParametroTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ParametroTextBox.Enabled = False
        Me.ParametroTextBox.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ParametroTextBox.Location = New System.Drawing.Point(632, 55)
        Me.ParametroTextBox.MaxLength = 200
        Me.ParametroTextBox.Name = "ParametroTextBox"
        Me.ParametroTextBox.Size = New System.Drawing.Size(145, 23)
        Me.ParametroTextBox.TabIndex = 112
        '
        'FormLay002
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(792, 571)
        Me.Controls.Add(Me.ParametroTextBox)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.ArquivoExternoTextBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.SaidaRadioButton)
        Me.Controls.Add(Me.HorarioComboBox)
        Me.Controls.Add(Me.HorarioLabel)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.EntradaRadioButton)
        Me.Controls.Add(Me.xLabel)
        Me.Controls.Add(Me.LayoutLabel)
        Me.Controls.Add(Me.DataComboBox)
        Me.Controls.Add(Me.TabelaPanel)
        Me.Controls.Add(Me.ArquivoLabel)
        Me.Controls.Add(Me.DriveLabel)
        Me.Controls.Add(Me.ArquivoTextBox)
        Me.Controls.Add(Me.DriveTextBox)
        Me.Controls.Add(Me.CabecalhoPanel)
        Me.Controls.Add(Me.OpcaoPanel)
        Me.Controls.Add(Me.ZerosPanel)
        Me.Controls.Add(Me.CasaDecimalPanel)
        Me.Controls.Add(Me.DescricaoLabel)
        Me.Controls.Add(Me.EmpresaLabel)
        Me.Controls.Add(Me.NumeroLabel)
        Me.Controls.Add(Me.CodigoLabel)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.F6Button)
        Me.Controls.Add(Me.F4Button)
        Me.Controls.Add(Me.CasaDecimalLabel)
        Me.Controls.Add(Me.ZerosLabel)
        Me.Controls.Add(Me.DataLabel)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.CamposListBox)
        Me.Controls.Add(Me.InicioButton)
        Me.Controls.Add(Me.ConteudoTextBox)
        Me.Controls.Add(Me.InicioTextBox)
        Me.Controls.Add(Me.InicioLabel)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.CorpoTextBox)
        Me.Controls.Add(Me.CabecalhoTextBox)
        Me.Controls.Add(Me.TamanhoTextBox)
        Me.Controls.Add(Me.ConteudoLabel)
        Me.Controls.Add(Me.RodapeTextBox)
        Me.Controls.Add(Me.TamanhoLabel)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "FormLay002"
        Me.RightToLeftLayout = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Cadastro de Dependente"
        Me.CasaDecimalPanel.ResumeLayout(False)
        Me.CasaDecimalPanel.PerformLayout()
        Me.ZerosPanel.ResumeLayout(False)
        Me.ZerosPanel.PerformLayout()
        Me.OpcaoPanel.ResumeLayout(False)
        Me.OpcaoPanel.PerformLayout()
        Me.CabecalhoPanel.ResumeLayout(False)
        Me.CabecalhoPanel.PerformLayout()
        Me.TabelaPanel.ResumeLayout(False)
        Me.TabelaPanel.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
