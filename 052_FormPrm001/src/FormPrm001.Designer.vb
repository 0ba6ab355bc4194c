Partial Class FormPrm001
    Inherits System.Windows.Forms.Form

    'O designer do Windows Form requer o seguinte procedimento
    'Pode ser modificado usando o designer do Windows Form.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPrm001))
        Me.LinhaRadioButton = New System.Windows.Forms.RadioButton()
        Me.IdentificaPromocaoLabel = New System.Windows.Forms.Label()
        Me.CompraRadioButton = New System.Windows.Forms.RadioButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.SimRadioButton = New System.Windows.Forms.RadioButton()
        Me.NaoRadioButton = New System.Windows.Forms.RadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.QtdRadionButton = New System.Windows.Forms.RadioButton()
        Me.PrecoFixoRadioButton = New System.Windows.Forms.RadioButton()
        Me.NormalRadioButton = New System.Windows.Forms.RadioButton()
        Me.Tabela2TextBox = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Tabela1TextBox = New System.Windows.Forms.TextBox()
        Me.TabelaLabel = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.LinhaLabel = New System.Windows.Forms.Label()
        Me.Atributo2Label = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.FabricanteLabel = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Atributo1Label = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.DescricaoLabel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ProdutoDataGridView = New System.Windows.Forms.DataGridView()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F7Button = New System.Windows.Forms.Button()
        Me.F6Button = New System.Windows.Forms.Button()
        Me.F5Button = New System.Windows.Forms.Button()
        Me.F4Button = New System.Windows.Forms.Button()
        Me.F3Button = New System.Windows.Forms.Button()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.FinalMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.InicioMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.VigênciaLabel = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.PercTextBox = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.IndiceRadioButton = New System.Windows.Forms.RadioButton()
        Me.PrecoFinalRadioButton = New System.Windows.Forms.RadioButton()
        Me.DescontoRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.DescricaoTextBox = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LojaPanel = New System.Windows.Forms.Panel()
        Me.MultilojaRadioButton = New System.Windows.Forms.RadioButton()
        Me.LojaRadioButton = New System.Windows.Forms.RadioButton()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.AtivaButton = New System.Windows.Forms.Button()
        Me.ComboBoxeCommerce = New System.Windows.Forms.ComboBox()
        Me.LabeleCommerce = New System.Windows.Forms.Label()
        Me.TextBoxECAcrescimo = New System.Windows.Forms.TextBox()
        Me.LabelECAcrescimoPerc = New System.Windows.Forms.Label()
        Me.LabelECAcrescimo = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.EstoqueLabel = New System.Windows.Forms.Label()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.ProdutoDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.LojaPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'LinhaRadioButton
        '
        Me.LinhaRadioButton.AutoSize = True
        Me.LinhaRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinhaRadioButton.Location = New System.Drawing.Point(274, 6)
        Me.LinhaRadioButton.Name = "LinhaRadioButton"
        Me.LinhaRadioButton.Size = New System.Drawing.Size(62, 20)
        Me.LinhaRadioButton.TabIndex = 3
        Me.LinhaRadioButton.Text = "Linha"
        Me.LinhaRadioButton.UseVisualStyleBackColor = True
        '
        'IdentificaPromocaoLabel
        '
        Me.IdentificaPromocaoLabel.AutoSize = True
        Me.IdentificaPromocaoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.IdentificaPromocaoLabel.Location = New System.Drawing.Point(2, 5)
        Me.IdentificaPromocaoLabel.Name = "IdentificaPromocaoLabel"
        Me.IdentificaPromocaoLabel.Size = New System.Drawing.Size(136, 16)
        Me.IdentificaPromocaoLabel.TabIndex = 0
        Me.IdentificaPromocaoLabel.Text = "Identifica Promoção"
        '
        'CompraRadioButton
        '
        Me.CompraRadioButton.AutoSize = True
        Me.CompraRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CompraRadioButton.Location = New System.Drawing.Point(181, 6)
        Me.CompraRadioButton.Name = "CompraRadioButton"
        Me.CompraRadioButton.Size = New System.Drawing.Size(90, 20)
        Me.CompraRadioButton.TabIndex = 2
        Me.CompraRadioButton.Text = "% Compra"
        Me.CompraRadioButton.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me.SimRadioButton)
        Me.Panel2.Controls.Add(Me.IdentificaPromocaoLabel)
        Me.Panel2.Controls.Add(Me.NaoRadioButton)
        Me.Panel2.Location = New System.Drawing.Point(336, 93)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(442, 27)
        Me.Panel2.TabIndex = 4
        '
        'SimRadioButton
        '
        Me.SimRadioButton.AutoSize = True
        Me.SimRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SimRadioButton.Location = New System.Drawing.Point(387, 4)
        Me.SimRadioButton.Name = "SimRadioButton"
        Me.SimRadioButton.Size = New System.Drawing.Size(51, 20)
        Me.SimRadioButton.TabIndex = 2
        Me.SimRadioButton.TabStop = True
        Me.SimRadioButton.Text = "Sim"
        Me.SimRadioButton.UseVisualStyleBackColor = True
        '
        'NaoRadioButton
        '
        Me.NaoRadioButton.AutoSize = True
        Me.NaoRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NaoRadioButton.Location = New System.Drawing.Point(329, 4)
        Me.NaoRadioButton.Name = "NaoRadioButton"
        Me.NaoRadioButton.Size = New System.Drawing.Size(51, 20)
        Me.NaoRadioButton.TabIndex = 1
        Me.NaoRadioButton.TabStop = True
        Me.NaoRadioButton.Text = "Não"
        Me.NaoRadioButton.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.QtdRadionButton)
        Me.Panel1.Controls.Add(Me.LinhaRadioButton)
        Me.Panel1.Controls.Add(Me.CompraRadioButton)
        Me.Panel1.Controls.Add(Me.PrecoFixoRadioButton)
        Me.Panel1.Controls.Add(Me.NormalRadioButton)
        Me.Panel1.Location = New System.Drawing.Point(334, 49)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(446, 29)
        Me.Panel1.TabIndex = 3
        '
        'QtdRadionButton
        '
        Me.QtdRadionButton.AutoSize = True
        Me.QtdRadionButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.QtdRadionButton.Location = New System.Drawing.Point(341, 6)
        Me.QtdRadionButton.Name = "QtdRadionButton"
        Me.QtdRadionButton.Size = New System.Drawing.Size(100, 20)
        Me.QtdRadionButton.TabIndex = 4
        Me.QtdRadionButton.Text = "Quantidade"
        Me.QtdRadionButton.UseVisualStyleBackColor = True
        '
        'PrecoFixoRadioButton
        '
        Me.PrecoFixoRadioButton.AutoSize = True
        Me.PrecoFixoRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrecoFixoRadioButton.Location = New System.Drawing.Point(83, 6)
        Me.PrecoFixoRadioButton.Name = "PrecoFixoRadioButton"
        Me.PrecoFixoRadioButton.Size = New System.Drawing.Size(95, 20)
        Me.PrecoFixoRadioButton.TabIndex = 1
        Me.PrecoFixoRadioButton.Text = "Preço Fixo"
        Me.PrecoFixoRadioButton.UseVisualStyleBackColor = True
        '
        'NormalRadioButton
        '
        Me.NormalRadioButton.AutoSize = True
        Me.NormalRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NormalRadioButton.Location = New System.Drawing.Point(5, 6)
        Me.NormalRadioButton.Name = "NormalRadioButton"
        Me.NormalRadioButton.Size = New System.Drawing.Size(72, 20)
        Me.NormalRadioButton.TabIndex = 0
        Me.NormalRadioButton.Text = "Normal"
        Me.NormalRadioButton.UseVisualStyleBackColor = True
        '
        'Tabela2TextBox
        '
        Me.Tabela2TextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Tabela2TextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.Tabela2TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tabela2TextBox.Location = New System.Drawing.Point(544, 14)
        Me.Tabela2TextBox.MaxLength = 30
        Me.Tabela2TextBox.Name = "Tabela2TextBox"
        Me.Tabela2TextBox.Size = New System.Drawing.Size(233, 25)
        Me.Tabela2TextBox.TabIndex = 2
        '
        'Label10
        '
        Me.Label10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(527, 20)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(11, 14)
        Me.Label10.TabIndex = 40
        Me.Label10.Text = "-"
        '
        'Tabela1TextBox
        '
        Me.Tabela1TextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Tabela1TextBox.BackColor = System.Drawing.Color.White
        Me.Tabela1TextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.Tabela1TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tabela1TextBox.Location = New System.Drawing.Point(399, 14)
        Me.Tabela1TextBox.MaxLength = 6
        Me.Tabela1TextBox.Name = "Tabela1TextBox"
        Me.Tabela1TextBox.Size = New System.Drawing.Size(122, 25)
        Me.Tabela1TextBox.TabIndex = 1
        '
        'TabelaLabel
        '
        Me.TabelaLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabelaLabel.AutoSize = True
        Me.TabelaLabel.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabelaLabel.Location = New System.Drawing.Point(338, 17)
        Me.TabelaLabel.Name = "TabelaLabel"
        Me.TabelaLabel.Size = New System.Drawing.Size(55, 18)
        Me.TabelaLabel.TabIndex = 0
        Me.TabelaLabel.Text = "Tabela"
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label9.Location = New System.Drawing.Point(330, 7)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(1, 266)
        Me.Label9.TabIndex = 39
        '
        'Label8
        '
        Me.Label8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.Location = New System.Drawing.Point(3, 271)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(782, 1)
        Me.Label8.TabIndex = 38
        '
        'LinhaLabel
        '
        Me.LinhaLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinhaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LinhaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinhaLabel.ForeColor = System.Drawing.Color.Maroon
        Me.LinhaLabel.Location = New System.Drawing.Point(10, 214)
        Me.LinhaLabel.Name = "LinhaLabel"
        Me.LinhaLabel.Size = New System.Drawing.Size(313, 24)
        Me.LinhaLabel.TabIndex = 30
        '
        'Atributo2Label
        '
        Me.Atributo2Label.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Atributo2Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Atributo2Label.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Atributo2Label.ForeColor = System.Drawing.Color.Maroon
        Me.Atributo2Label.Location = New System.Drawing.Point(10, 163)
        Me.Atributo2Label.Name = "Atributo2Label"
        Me.Atributo2Label.Size = New System.Drawing.Size(313, 24)
        Me.Atributo2Label.TabIndex = 29
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(10, 195)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(44, 16)
        Me.Label6.TabIndex = 36
        Me.Label6.Text = "Linha"
        '
        'FabricanteLabel
        '
        Me.FabricanteLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FabricanteLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FabricanteLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FabricanteLabel.ForeColor = System.Drawing.Color.Maroon
        Me.FabricanteLabel.Location = New System.Drawing.Point(10, 83)
        Me.FabricanteLabel.Name = "FabricanteLabel"
        Me.FabricanteLabel.Size = New System.Drawing.Size(313, 24)
        Me.FabricanteLabel.TabIndex = 27
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(3, 7)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(782, 1)
        Me.Label5.TabIndex = 35
        '
        'Atributo1Label
        '
        Me.Atributo1Label.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Atributo1Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Atributo1Label.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Atributo1Label.ForeColor = System.Drawing.Color.Maroon
        Me.Atributo1Label.Location = New System.Drawing.Point(10, 135)
        Me.Atributo1Label.Name = "Atributo1Label"
        Me.Atributo1Label.Size = New System.Drawing.Size(313, 24)
        Me.Atributo1Label.TabIndex = 28
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(10, 115)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 16)
        Me.Label4.TabIndex = 34
        Me.Label4.Text = "Atributos"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(11, 61)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(76, 16)
        Me.Label7.TabIndex = 37
        Me.Label7.Text = "Fabricante"
        '
        'DescricaoLabel
        '
        Me.DescricaoLabel.AutoSize = True
        Me.DescricaoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescricaoLabel.Location = New System.Drawing.Point(11, 14)
        Me.DescricaoLabel.Name = "DescricaoLabel"
        Me.DescricaoLabel.Size = New System.Drawing.Size(70, 16)
        Me.DescricaoLabel.TabIndex = 26
        Me.DescricaoLabel.Text = "Descrição"
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(3, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(1, 552)
        Me.Label1.TabIndex = 31
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(785, 7)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(1, 552)
        Me.Label2.TabIndex = 32
        '
        'ProdutoDataGridView
        '
        Me.ProdutoDataGridView.AllowUserToAddRows = False
        Me.ProdutoDataGridView.AllowUserToDeleteRows = False
        Me.ProdutoDataGridView.AllowUserToOrderColumns = True
        Me.ProdutoDataGridView.AllowUserToResizeRows = False
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProdutoDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.ProdutoDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProdutoDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.ProdutoDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ProdutoDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ProdutoDataGridView.Enabled = False
        Me.ProdutoDataGridView.GridColor = System.Drawing.Color.Black
        Me.ProdutoDataGridView.Location = New System.Drawing.Point(10, 318)
        Me.ProdutoDataGridView.MultiSelect = False
        Me.ProdutoDataGridView.Name = "ProdutoDataGridView"
        Me.ProdutoDataGridView.RowHeadersVisible = False
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProdutoDataGridView.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.ProdutoDataGridView.Size = New System.Drawing.Size(767, 233)
        Me.ProdutoDataGridView.TabIndex = 24
        '
        'Label15
        '
        Me.Label15.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label15.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label15.Location = New System.Drawing.Point(3, 558)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(781, 1)
        Me.Label15.TabIndex = 44
        '
        'F12Button
        '
        Me.F12Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(706, 277)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(71, 27)
        Me.F12Button.TabIndex = 23
        Me.F12Button.Text = " F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(630, 277)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(71, 27)
        Me.F9Button.TabIndex = 22
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F7Button
        '
        Me.F7Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.F7Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F7Button.Image = CType(resources.GetObject("F7Button.Image"), System.Drawing.Image)
        Me.F7Button.Location = New System.Drawing.Point(553, 277)
        Me.F7Button.Name = "F7Button"
        Me.F7Button.Size = New System.Drawing.Size(71, 27)
        Me.F7Button.TabIndex = 21
        Me.F7Button.Text = "F7"
        Me.F7Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F7Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F7Button.UseVisualStyleBackColor = True
        '
        'F6Button
        '
        Me.F6Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.F6Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F6Button.Image = CType(resources.GetObject("F6Button.Image"), System.Drawing.Image)
        Me.F6Button.Location = New System.Drawing.Point(475, 277)
        Me.F6Button.Name = "F6Button"
        Me.F6Button.Size = New System.Drawing.Size(71, 27)
        Me.F6Button.TabIndex = 20
        Me.F6Button.Text = "F6"
        Me.F6Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F6Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F6Button.UseVisualStyleBackColor = True
        '
        'F5Button
        '
        Me.F5Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.F5Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F5Button.Image = CType(resources.GetObject("F5Button.Image"), System.Drawing.Image)
        Me.F5Button.Location = New System.Drawing.Point(398, 277)
        Me.F5Button.Name = "F5Button"
        Me.F5Button.Size = New System.Drawing.Size(71, 27)
        Me.F5Button.TabIndex = 19
        Me.F5Button.Text = "F5"
        Me.F5Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F5Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F5Button.UseVisualStyleBackColor = True
        '
        'F4Button
        '
        Me.F4Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.F4Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F4Button.Image = CType(resources.GetObject("F4Button.Image"), System.Drawing.Image)
        Me.F4Button.Location = New System.Drawing.Point(321, 277)
        Me.F4Button.Name = "F4Button"
        Me.F4Button.Size = New System.Drawing.Size(71, 27)
        Me.F4Button.TabIndex = 18
        Me.F4Button.Text = "F4"
        Me.F4Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F4Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F4Button.UseVisualStyleBackColor = True
        '
        'F3Button
        '
        Me.F3Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.F3Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F3Button.Image = CType(resources.GetObject("F3Button.Image"), System.Drawing.Image)
        Me.F3Button.Location = New System.Drawing.Point(243, 277)
        Me.F3Button.Name = "F3Button"
        Me.F3Button.Size = New System.Drawing.Size(71, 27)
        Me.F3Button.TabIndex = 17
        Me.F3Button.Text = "F3"
        Me.F3Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F3Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F3Button.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label14.Location = New System.Drawing.Point(3, 309)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(781, 1)
        Me.Label14.TabIndex = 43
        '
        'Label13
        '
        Me.Label13.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(533, 172)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(31, 18)
        Me.Label13.TabIndex = 42
        Me.Label13.Text = "Até"
        '
        'FinalMaskedTextBox
        '
        Me.FinalMaskedTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FinalMaskedTextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FinalMaskedTextBox.Location = New System.Drawing.Point(571, 169)
        Me.FinalMaskedTextBox.Mask = "00/00/0000"
        Me.FinalMaskedTextBox.Name = "FinalMaskedTextBox"
        Me.FinalMaskedTextBox.Size = New System.Drawing.Size(100, 25)
        Me.FinalMaskedTextBox.TabIndex = 8
        Me.FinalMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.FinalMaskedTextBox.ValidatingType = GetType(Date)
        '
        'InicioMaskedTextBox
        '
        Me.InicioMaskedTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InicioMaskedTextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InicioMaskedTextBox.Location = New System.Drawing.Point(427, 169)
        Me.InicioMaskedTextBox.Mask = "00/00/0000"
        Me.InicioMaskedTextBox.Name = "InicioMaskedTextBox"
        Me.InicioMaskedTextBox.Size = New System.Drawing.Size(100, 25)
        Me.InicioMaskedTextBox.TabIndex = 7
        Me.InicioMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.InicioMaskedTextBox.ValidatingType = GetType(Date)
        '
        'VigênciaLabel
        '
        Me.VigênciaLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VigênciaLabel.AutoSize = True
        Me.VigênciaLabel.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VigênciaLabel.Location = New System.Drawing.Point(338, 172)
        Me.VigênciaLabel.Name = "VigênciaLabel"
        Me.VigênciaLabel.Size = New System.Drawing.Size(68, 18)
        Me.VigênciaLabel.TabIndex = 6
        Me.VigênciaLabel.Text = "Vigência"
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel3.Controls.Add(Me.PercTextBox)
        Me.Panel3.Controls.Add(Me.Label12)
        Me.Panel3.Controls.Add(Me.IndiceRadioButton)
        Me.Panel3.Controls.Add(Me.PrecoFinalRadioButton)
        Me.Panel3.Controls.Add(Me.DescontoRadioButton)
        Me.Panel3.Location = New System.Drawing.Point(337, 131)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(441, 32)
        Me.Panel3.TabIndex = 5
        '
        'PercTextBox
        '
        Me.PercTextBox.BackColor = System.Drawing.Color.White
        Me.PercTextBox.Enabled = False
        Me.PercTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.PercTextBox.Location = New System.Drawing.Point(359, 5)
        Me.PercTextBox.MaxLength = 5
        Me.PercTextBox.Name = "PercTextBox"
        Me.PercTextBox.Size = New System.Drawing.Size(53, 22)
        Me.PercTextBox.TabIndex = 3
        Me.PercTextBox.Text = "0,00"
        Me.PercTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label12.Location = New System.Drawing.Point(417, 8)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(18, 16)
        Me.Label12.TabIndex = 4
        Me.Label12.Text = "%"
        '
        'IndiceRadioButton
        '
        Me.IndiceRadioButton.AutoSize = True
        Me.IndiceRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IndiceRadioButton.Location = New System.Drawing.Point(288, 6)
        Me.IndiceRadioButton.Name = "IndiceRadioButton"
        Me.IndiceRadioButton.Size = New System.Drawing.Size(65, 20)
        Me.IndiceRadioButton.TabIndex = 2
        Me.IndiceRadioButton.TabStop = True
        Me.IndiceRadioButton.Text = "Índice"
        Me.IndiceRadioButton.UseVisualStyleBackColor = True
        '
        'PrecoFinalRadioButton
        '
        Me.PrecoFinalRadioButton.AutoSize = True
        Me.PrecoFinalRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrecoFinalRadioButton.Location = New System.Drawing.Point(141, 6)
        Me.PrecoFinalRadioButton.Name = "PrecoFinalRadioButton"
        Me.PrecoFinalRadioButton.Size = New System.Drawing.Size(118, 20)
        Me.PrecoFinalRadioButton.TabIndex = 1
        Me.PrecoFinalRadioButton.TabStop = True
        Me.PrecoFinalRadioButton.Text = "Preço Final ($)"
        Me.PrecoFinalRadioButton.UseVisualStyleBackColor = True
        '
        'DescontoRadioButton
        '
        Me.DescontoRadioButton.AutoSize = True
        Me.DescontoRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescontoRadioButton.Location = New System.Drawing.Point(4, 5)
        Me.DescontoRadioButton.Name = "DescontoRadioButton"
        Me.DescontoRadioButton.Size = New System.Drawing.Size(106, 20)
        Me.DescontoRadioButton.TabIndex = 0
        Me.DescontoRadioButton.TabStop = True
        Me.DescontoRadioButton.Text = "Desconto (%)"
        Me.DescontoRadioButton.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label11.Location = New System.Drawing.Point(329, 85)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(456, 1)
        Me.Label11.TabIndex = 41
        '
        'DescricaoTextBox
        '
        Me.DescricaoTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescricaoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.DescricaoTextBox.Enabled = False
        Me.DescricaoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescricaoTextBox.Location = New System.Drawing.Point(10, 34)
        Me.DescricaoTextBox.Name = "DescricaoTextBox"
        Me.DescricaoTextBox.Size = New System.Drawing.Size(313, 22)
        Me.DescricaoTextBox.TabIndex = 25
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(329, 125)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(456, 1)
        Me.Label3.TabIndex = 33
        '
        'LojaPanel
        '
        Me.LojaPanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LojaPanel.Controls.Add(Me.MultilojaRadioButton)
        Me.LojaPanel.Controls.Add(Me.LojaRadioButton)
        Me.LojaPanel.Enabled = False
        Me.LojaPanel.Location = New System.Drawing.Point(338, 238)
        Me.LojaPanel.Name = "LojaPanel"
        Me.LojaPanel.Size = New System.Drawing.Size(439, 28)
        Me.LojaPanel.TabIndex = 14
        '
        'MultilojaRadioButton
        '
        Me.MultilojaRadioButton.AutoSize = True
        Me.MultilojaRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MultilojaRadioButton.Location = New System.Drawing.Point(55, 5)
        Me.MultilojaRadioButton.Name = "MultilojaRadioButton"
        Me.MultilojaRadioButton.Size = New System.Drawing.Size(119, 20)
        Me.MultilojaRadioButton.TabIndex = 0
        Me.MultilojaRadioButton.TabStop = True
        Me.MultilojaRadioButton.Text = "Todas as Lojas"
        Me.MultilojaRadioButton.UseVisualStyleBackColor = True
        '
        'LojaRadioButton
        '
        Me.LojaRadioButton.AutoSize = True
        Me.LojaRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LojaRadioButton.Location = New System.Drawing.Point(232, 5)
        Me.LojaRadioButton.Name = "LojaRadioButton"
        Me.LojaRadioButton.Size = New System.Drawing.Size(127, 20)
        Me.LojaRadioButton.TabIndex = 1
        Me.LojaRadioButton.TabStop = True
        Me.LojaRadioButton.Text = "Selecionar Loja"
        Me.LojaRadioButton.UseVisualStyleBackColor = True
        '
        'StatusLabel
        '
        Me.StatusLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.StatusLabel.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.StatusLabel.Location = New System.Drawing.Point(10, 279)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(121, 24)
        Me.StatusLabel.TabIndex = 15
        Me.StatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'AtivaButton
        '
        Me.AtivaButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AtivaButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.AtivaButton.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.AtivaButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.AtivaButton.Image = CType(resources.GetObject("AtivaButton.Image"), System.Drawing.Image)
        Me.AtivaButton.Location = New System.Drawing.Point(167, 277)
        Me.AtivaButton.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.AtivaButton.Name = "AtivaButton"
        Me.AtivaButton.Size = New System.Drawing.Size(71, 27)
        Me.AtivaButton.TabIndex = 16
        Me.AtivaButton.UseVisualStyleBackColor = True
        '
        'ComboBoxeCommerce
        '
        Me.ComboBoxeCommerce.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxeCommerce.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.ComboBoxeCommerce.FormattingEnabled = True
        Me.ComboBoxeCommerce.Location = New System.Drawing.Point(427, 204)
        Me.ComboBoxeCommerce.Name = "ComboBoxeCommerce"
        Me.ComboBoxeCommerce.Size = New System.Drawing.Size(146, 24)
        Me.ComboBoxeCommerce.TabIndex = 10
        '
        'LabeleCommerce
        '
        Me.LabeleCommerce.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabeleCommerce.AutoSize = True
        Me.LabeleCommerce.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.LabeleCommerce.Location = New System.Drawing.Point(338, 207)
        Me.LabeleCommerce.Name = "LabeleCommerce"
        Me.LabeleCommerce.Size = New System.Drawing.Size(89, 16)
        Me.LabeleCommerce.TabIndex = 9
        Me.LabeleCommerce.Text = "E-Commerce"
        '
        'TextBoxECAcrescimo
        '
        Me.TextBoxECAcrescimo.BackColor = System.Drawing.Color.White
        Me.TextBoxECAcrescimo.Enabled = False
        Me.TextBoxECAcrescimo.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.TextBoxECAcrescimo.Location = New System.Drawing.Point(663, 204)
        Me.TextBoxECAcrescimo.MaxLength = 5
        Me.TextBoxECAcrescimo.Name = "TextBoxECAcrescimo"
        Me.TextBoxECAcrescimo.Size = New System.Drawing.Size(53, 22)
        Me.TextBoxECAcrescimo.TabIndex = 12
        Me.TextBoxECAcrescimo.Text = "0,00"
        Me.TextBoxECAcrescimo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabelECAcrescimoPerc
        '
        Me.LabelECAcrescimoPerc.AutoSize = True
        Me.LabelECAcrescimoPerc.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.LabelECAcrescimoPerc.Location = New System.Drawing.Point(721, 207)
        Me.LabelECAcrescimoPerc.Name = "LabelECAcrescimoPerc"
        Me.LabelECAcrescimoPerc.Size = New System.Drawing.Size(18, 16)
        Me.LabelECAcrescimoPerc.TabIndex = 13
        Me.LabelECAcrescimoPerc.Text = "%"
        '
        'LabelECAcrescimo
        '
        Me.LabelECAcrescimo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelECAcrescimo.AutoSize = True
        Me.LabelECAcrescimo.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.LabelECAcrescimo.Location = New System.Drawing.Point(581, 207)
        Me.LabelECAcrescimo.Name = "LabelECAcrescimo"
        Me.LabelECAcrescimo.Size = New System.Drawing.Size(74, 16)
        Me.LabelECAcrescimo.TabIndex = 11
        Me.LabelECAcrescimo.Text = "Acréscimo"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(13, 246)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(58, 16)
        Me.Label16.TabIndex = 45
        Me.Label16.Text = "Estoque"
        '
        'EstoqueLabel
        '
        Me.EstoqueLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EstoqueLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.EstoqueLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EstoqueLabel.ForeColor = System.Drawing.Color.Maroon
        Me.EstoqueLabel.Location = New System.Drawing.Point(104, 242)
        Me.EstoqueLabel.Name = "EstoqueLabel"
        Me.EstoqueLabel.Size = New System.Drawing.Size(216, 24)
        Me.EstoqueLabel.TabIndex = 46
        '
        'FormPrm001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(791, 566)
        Me.ControlBox = False
        Me.Controls.Add(Me.EstoqueLabel)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.LabelECAcrescimo)
        Me.Controls.Add(Me.TextBoxECAcrescimo)
        Me.Controls.Add(Me.LabeleCommerce)
        Me.Controls.Add(Me.LabelECAcrescimoPerc)
        Me.Controls.Add(Me.ComboBoxeCommerce)
        Me.Controls.Add(Me.AtivaButton)
        Me.Controls.Add(Me.StatusLabel)
        Me.Controls.Add(Me.LojaPanel)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Tabela2TextBox)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Tabela1TextBox)
        Me.Controls.Add(Me.TabelaLabel)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.LinhaLabel)
        Me.Controls.Add(Me.Atributo2Label)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.FabricanteLabel)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Atributo1Label)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.DescricaoLabel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ProdutoDataGridView)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.F7Button)
        Me.Controls.Add(Me.F6Button)
        Me.Controls.Add(Me.F5Button)
        Me.Controls.Add(Me.F4Button)
        Me.Controls.Add(Me.F3Button)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.FinalMaskedTextBox)
        Me.Controls.Add(Me.InicioMaskedTextBox)
        Me.Controls.Add(Me.VigênciaLabel)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.DescricaoTextBox)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Name = "FormPrm001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Promoção"
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.ProdutoDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.LojaPanel.ResumeLayout(False)
        Me.LojaPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
