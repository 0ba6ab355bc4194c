Partial Class FrmSel001
    Inherits System.Windows.Forms.Form

    'OBSERVAÇÃO: O procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSel001))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.F5Button = New System.Windows.Forms.Button()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F8Button = New System.Windows.Forms.Button()
        Me.F7Button = New System.Windows.Forms.Button()
        Me.DiaLabel = New System.Windows.Forms.Label()
        Me.TipoLabel = New System.Windows.Forms.Label()
        Me.EmbalagemLabel = New System.Windows.Forms.Label()
        Me.MinimoLabel1 = New System.Windows.Forms.Label()
        Me.SelecaoLabel = New System.Windows.Forms.Label()
        Me.TipoTextBox = New System.Windows.Forms.TextBox()
        Me.MinimoTextBox = New System.Windows.Forms.TextBox()
        Me.EmbalagemTextBox = New System.Windows.Forms.TextBox()
        Me.DiaTextBox = New System.Windows.Forms.TextBox()
        Me.AteMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.VendasMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.DescricaodeTextBox = New System.Windows.Forms.TextBox()
        Me.descricaoateTextBox = New System.Windows.Forms.TextBox()
        Me.FabricanteTextBox = New System.Windows.Forms.TextBox()
        Me.DescricaoLabel = New System.Windows.Forms.Label()
        Me.AteLabel = New System.Windows.Forms.Label()
        Me.FabricanteLabel = New System.Windows.Forms.Label()
        Me.LinhaLabel = New System.Windows.Forms.Label()
        Me.Atributo2ComboBox = New System.Windows.Forms.ComboBox()
        Me.LinhaComboBox = New System.Windows.Forms.ComboBox()
        Me.Atributo1ComboBox = New System.Windows.Forms.ComboBox()
        Me.Atributo1Label = New System.Windows.Forms.Label()
        Me.Atributo2Label = New System.Windows.Forms.Label()
        Me.CurvaValorComboBox = New System.Windows.Forms.ComboBox()
        Me.CurvaqtdeComboBox = New System.Windows.Forms.ComboBox()
        Me.KitComboBox = New System.Windows.Forms.ComboBox()
        Me.CurvaQtdeLabel = New System.Windows.Forms.Label()
        Me.CurvaValorLabel = New System.Windows.Forms.Label()
        Me.KitLabel = New System.Windows.Forms.Label()
        Me.EnderecoComboBox = New System.Windows.Forms.ComboBox()
        Me.TipoComboBox = New System.Windows.Forms.ComboBox()
        Me.GrupoComboBox = New System.Windows.Forms.ComboBox()
        Me.TipoLLabel = New System.Windows.Forms.Label()
        Me.GrupoLabel = New System.Windows.Forms.Label()
        Me.EnderecoLabel = New System.Windows.Forms.Label()
        Me.TributacaoLabel = New System.Windows.Forms.Label()
        Me.ClassificacaoLabel = New System.Windows.Forms.Label()
        Me.TributacaoComboBox = New System.Windows.Forms.ComboBox()
        Me.ClassificacaoComboBox = New System.Windows.Forms.ComboBox()
        Me.TributacaoTextBox = New System.Windows.Forms.TextBox()
        Me.ValorIpiTextBox = New System.Windows.Forms.TextBox()
        Me.IpiLabel = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.SituacaoLabel = New System.Windows.Forms.Label()
        Me.StatusComboBox = New System.Windows.Forms.ComboBox()
        Me.SituacaoComboBox = New System.Windows.Forms.ComboBox()
        Me.VencimentoMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.VencimentoLabel = New System.Windows.Forms.Label()
        Me.RankingLabel = New System.Windows.Forms.Label()
        Me.RankingdeTextBox = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.RankingAteTextBox = New System.Windows.Forms.TextBox()
        Me.QtdeLabel = New System.Windows.Forms.Label()
        Me.ValorLabel = New System.Windows.Forms.Label()
        Me.ValorateTextBox = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ValordeTextBox = New System.Windows.Forms.TextBox()
        Me.PrecoateTextBox = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.PrecodeTextBox = New System.Windows.Forms.TextBox()
        Me.PrecoLabel = New System.Windows.Forms.Label()
        Me.EstoqueateTextBox = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.EstoquedeTextBox = New System.Windows.Forms.TextBox()
        Me.EstoqueLabel = New System.Windows.Forms.Label()
        Me.MenorLabel = New System.Windows.Forms.Label()
        Me.MaiorLabel = New System.Windows.Forms.Label()
        Me.MenorTextBox = New System.Windows.Forms.TextBox()
        Me.MaiorTextBox = New System.Windows.Forms.TextBox()
        Me.MenorItemLabel = New System.Windows.Forms.Label()
        Me.MaiorItemLabel = New System.Windows.Forms.Label()
        Me.DataAteMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.DatadeMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.DadosPanel = New System.Windows.Forms.Panel()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.TotalLabel = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.GravadoLabel = New System.Windows.Forms.Label()
        Me.LidosLabel = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SubstanciaLabel = New System.Windows.Forms.Label()
        Me.SubstanciaTextBox = New System.Windows.Forms.TextBox()
        Me.F6Button = New System.Windows.Forms.Button()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.MsgNDiasLabel = New System.Windows.Forms.Label()
        Me.DiasNVdaTextBox = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.OrcamentosRadioButton = New System.Windows.Forms.RadioButton()
        Me.VendasRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.DiasCpaTextBox = New System.Windows.Forms.TextBox()
        Me.MsgNCpaDiasLabel = New System.Windows.Forms.Label()
        Me.NDiasLabel = New System.Windows.Forms.Label()
        Me.DiasLabel = New System.Windows.Forms.Label()
        Me.NovoCheckBox = New System.Windows.Forms.CheckBox()
        Me.DadosPanel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(775, 2)
        Me.Label1.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(8, 557)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(775, 2)
        Me.Label2.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(8, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(2, 551)
        Me.Label3.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(782, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 551)
        Me.Label4.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(9, 513)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(775, 2)
        Me.Label5.TabIndex = 4
        '
        'Label6
        '
        Me.Label6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(8, 81)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(775, 2)
        Me.Label6.TabIndex = 5
        '
        'F5Button
        '
        Me.F5Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F5Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F5Button.Image = CType(resources.GetObject("F5Button.Image"), System.Drawing.Image)
        Me.F5Button.Location = New System.Drawing.Point(59, 522)
        Me.F5Button.Name = "F5Button"
        Me.F5Button.Size = New System.Drawing.Size(108, 30)
        Me.F5Button.TabIndex = 42
        Me.F5Button.Text = "F5 Promoção"
        Me.F5Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F5Button.UseVisualStyleBackColor = True
        '
        'F12Button
        '
        Me.F12Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.Location = New System.Drawing.Point(622, 522)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(108, 30)
        Me.F12Button.TabIndex = 47
        Me.F12Button.Text = "F12"
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.Location = New System.Drawing.Point(508, 522)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(108, 30)
        Me.F9Button.TabIndex = 46
        Me.F9Button.Text = "F9"
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F8Button
        '
        Me.F8Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F8Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F8Button.Image = CType(resources.GetObject("F8Button.Image"), System.Drawing.Image)
        Me.F8Button.Location = New System.Drawing.Point(398, 522)
        Me.F8Button.Name = "F8Button"
        Me.F8Button.Size = New System.Drawing.Size(108, 30)
        Me.F8Button.TabIndex = 45
        Me.F8Button.Text = "F8 Soma"
        Me.F8Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F8Button.UseVisualStyleBackColor = True
        '
        'F7Button
        '
        Me.F7Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F7Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F7Button.Image = CType(resources.GetObject("F7Button.Image"), System.Drawing.Image)
        Me.F7Button.Location = New System.Drawing.Point(284, 522)
        Me.F7Button.Name = "F7Button"
        Me.F7Button.Size = New System.Drawing.Size(108, 30)
        Me.F7Button.TabIndex = 44
        Me.F7Button.Text = "F7"
        Me.F7Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F7Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F7Button.UseVisualStyleBackColor = True
        '
        'DiaLabel
        '
        Me.DiaLabel.AutoSize = True
        Me.DiaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DiaLabel.Location = New System.Drawing.Point(17, 54)
        Me.DiaLabel.Name = "DiaLabel"
        Me.DiaLabel.Size = New System.Drawing.Size(29, 16)
        Me.DiaLabel.TabIndex = 12
        Me.DiaLabel.Text = "Dia"
        '
        'TipoLabel
        '
        Me.TipoLabel.AutoSize = True
        Me.TipoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TipoLabel.Location = New System.Drawing.Point(17, 19)
        Me.TipoLabel.Name = "TipoLabel"
        Me.TipoLabel.Size = New System.Drawing.Size(36, 16)
        Me.TipoLabel.TabIndex = 13
        Me.TipoLabel.Text = "Tipo"
        '
        'EmbalagemLabel
        '
        Me.EmbalagemLabel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.EmbalagemLabel.AutoSize = True
        Me.EmbalagemLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EmbalagemLabel.Location = New System.Drawing.Point(316, 54)
        Me.EmbalagemLabel.Name = "EmbalagemLabel"
        Me.EmbalagemLabel.Size = New System.Drawing.Size(84, 16)
        Me.EmbalagemLabel.TabIndex = 15
        Me.EmbalagemLabel.Text = "Embalagem"
        '
        'MinimoLabel1
        '
        Me.MinimoLabel1.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.MinimoLabel1.AutoSize = True
        Me.MinimoLabel1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimoLabel1.Location = New System.Drawing.Point(112, 54)
        Me.MinimoLabel1.Name = "MinimoLabel1"
        Me.MinimoLabel1.Size = New System.Drawing.Size(55, 16)
        Me.MinimoLabel1.TabIndex = 17
        Me.MinimoLabel1.Text = "Minimo"
        '
        'SelecaoLabel
        '
        Me.SelecaoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SelecaoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SelecaoLabel.Location = New System.Drawing.Point(111, 16)
        Me.SelecaoLabel.Name = "SelecaoLabel"
        Me.SelecaoLabel.Size = New System.Drawing.Size(442, 25)
        Me.SelecaoLabel.TabIndex = 1
        Me.SelecaoLabel.Text = "Seleção Manual"
        Me.SelecaoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TipoTextBox
        '
        Me.TipoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TipoTextBox.Location = New System.Drawing.Point(59, 16)
        Me.TipoTextBox.Name = "TipoTextBox"
        Me.TipoTextBox.Size = New System.Drawing.Size(44, 22)
        Me.TipoTextBox.TabIndex = 0
        Me.TipoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'MinimoTextBox
        '
        Me.MinimoTextBox.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.MinimoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimoTextBox.Location = New System.Drawing.Point(180, 51)
        Me.MinimoTextBox.MaxLength = 100
        Me.MinimoTextBox.Name = "MinimoTextBox"
        Me.MinimoTextBox.Size = New System.Drawing.Size(90, 22)
        Me.MinimoTextBox.TabIndex = 2
        Me.MinimoTextBox.Text = "100"
        Me.MinimoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'EmbalagemTextBox
        '
        Me.EmbalagemTextBox.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.EmbalagemTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EmbalagemTextBox.Location = New System.Drawing.Point(407, 48)
        Me.EmbalagemTextBox.MaxLength = 100
        Me.EmbalagemTextBox.Name = "EmbalagemTextBox"
        Me.EmbalagemTextBox.Size = New System.Drawing.Size(90, 22)
        Me.EmbalagemTextBox.TabIndex = 3
        Me.EmbalagemTextBox.Text = "100"
        Me.EmbalagemTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DiaTextBox
        '
        Me.DiaTextBox.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.DiaTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DiaTextBox.Location = New System.Drawing.Point(59, 51)
        Me.DiaTextBox.MaxLength = 3
        Me.DiaTextBox.Name = "DiaTextBox"
        Me.DiaTextBox.Size = New System.Drawing.Size(42, 22)
        Me.DiaTextBox.TabIndex = 1
        Me.DiaTextBox.Text = "0"
        Me.DiaTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'AteMaskedTextBox
        '
        Me.AteMaskedTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AteMaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AteMaskedTextBox.Location = New System.Drawing.Point(694, 51)
        Me.AteMaskedTextBox.Mask = "00/00/0000"
        Me.AteMaskedTextBox.Name = "AteMaskedTextBox"
        Me.AteMaskedTextBox.Size = New System.Drawing.Size(80, 22)
        Me.AteMaskedTextBox.TabIndex = 6
        Me.AteMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.AteMaskedTextBox.ValidatingType = GetType(Date)
        '
        'VendasMaskedTextBox
        '
        Me.VendasMaskedTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VendasMaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VendasMaskedTextBox.Location = New System.Drawing.Point(566, 51)
        Me.VendasMaskedTextBox.Mask = "00/00/0000"
        Me.VendasMaskedTextBox.Name = "VendasMaskedTextBox"
        Me.VendasMaskedTextBox.Size = New System.Drawing.Size(80, 22)
        Me.VendasMaskedTextBox.TabIndex = 5
        Me.VendasMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.VendasMaskedTextBox.ValidatingType = GetType(Date)
        '
        'DescricaodeTextBox
        '
        Me.DescricaodeTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescricaodeTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescricaodeTextBox.Location = New System.Drawing.Point(130, 91)
        Me.DescricaodeTextBox.MaxLength = 50
        Me.DescricaodeTextBox.Name = "DescricaodeTextBox"
        Me.DescricaodeTextBox.Size = New System.Drawing.Size(282, 22)
        Me.DescricaodeTextBox.TabIndex = 7
        '
        'descricaoateTextBox
        '
        Me.descricaoateTextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.descricaoateTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.descricaoateTextBox.Location = New System.Drawing.Point(472, 91)
        Me.descricaoateTextBox.MaxLength = 50
        Me.descricaoateTextBox.Name = "descricaoateTextBox"
        Me.descricaoateTextBox.Size = New System.Drawing.Size(304, 22)
        Me.descricaoateTextBox.TabIndex = 8
        '
        'FabricanteTextBox
        '
        Me.FabricanteTextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.FabricanteTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FabricanteTextBox.Location = New System.Drawing.Point(472, 122)
        Me.FabricanteTextBox.MaxLength = 50
        Me.FabricanteTextBox.Name = "FabricanteTextBox"
        Me.FabricanteTextBox.Size = New System.Drawing.Size(303, 22)
        Me.FabricanteTextBox.TabIndex = 10
        '
        'DescricaoLabel
        '
        Me.DescricaoLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DescricaoLabel.AutoSize = True
        Me.DescricaoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescricaoLabel.Location = New System.Drawing.Point(11, 95)
        Me.DescricaoLabel.Name = "DescricaoLabel"
        Me.DescricaoLabel.Size = New System.Drawing.Size(90, 16)
        Me.DescricaoLabel.TabIndex = 31
        Me.DescricaoLabel.Text = "Descrição de"
        '
        'AteLabel
        '
        Me.AteLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.AteLabel.AutoSize = True
        Me.AteLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AteLabel.Location = New System.Drawing.Point(421, 94)
        Me.AteLabel.Name = "AteLabel"
        Me.AteLabel.Size = New System.Drawing.Size(29, 16)
        Me.AteLabel.TabIndex = 32
        Me.AteLabel.Text = "Até"
        '
        'FabricanteLabel
        '
        Me.FabricanteLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.FabricanteLabel.AutoSize = True
        Me.FabricanteLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FabricanteLabel.Location = New System.Drawing.Point(375, 125)
        Me.FabricanteLabel.Name = "FabricanteLabel"
        Me.FabricanteLabel.Size = New System.Drawing.Size(76, 16)
        Me.FabricanteLabel.TabIndex = 33
        Me.FabricanteLabel.Text = "Fabricante"
        '
        'LinhaLabel
        '
        Me.LinhaLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LinhaLabel.AutoSize = True
        Me.LinhaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinhaLabel.Location = New System.Drawing.Point(12, 158)
        Me.LinhaLabel.Name = "LinhaLabel"
        Me.LinhaLabel.Size = New System.Drawing.Size(44, 16)
        Me.LinhaLabel.TabIndex = 35
        Me.LinhaLabel.Text = "Linha"
        '
        'Atributo2ComboBox
        '
        Me.Atributo2ComboBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Atributo2ComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.Atributo2ComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.Atributo2ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Atributo2ComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Atributo2ComboBox.FormattingEnabled = True
        Me.Atributo2ComboBox.Location = New System.Drawing.Point(604, 155)
        Me.Atributo2ComboBox.Name = "Atributo2ComboBox"
        Me.Atributo2ComboBox.Size = New System.Drawing.Size(172, 24)
        Me.Atributo2ComboBox.TabIndex = 13
        '
        'LinhaComboBox
        '
        Me.LinhaComboBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LinhaComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.LinhaComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.LinhaComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LinhaComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinhaComboBox.FormattingEnabled = True
        Me.LinhaComboBox.Location = New System.Drawing.Point(74, 155)
        Me.LinhaComboBox.Name = "LinhaComboBox"
        Me.LinhaComboBox.Size = New System.Drawing.Size(180, 24)
        Me.LinhaComboBox.TabIndex = 11
        '
        'Atributo1ComboBox
        '
        Me.Atributo1ComboBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Atributo1ComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.Atributo1ComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.Atributo1ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Atributo1ComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Atributo1ComboBox.FormattingEnabled = True
        Me.Atributo1ComboBox.Location = New System.Drawing.Point(343, 155)
        Me.Atributo1ComboBox.Name = "Atributo1ComboBox"
        Me.Atributo1ComboBox.Size = New System.Drawing.Size(172, 24)
        Me.Atributo1ComboBox.TabIndex = 12
        '
        'Atributo1Label
        '
        Me.Atributo1Label.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Atributo1Label.AutoSize = True
        Me.Atributo1Label.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Atributo1Label.Location = New System.Drawing.Point(258, 159)
        Me.Atributo1Label.Name = "Atributo1Label"
        Me.Atributo1Label.Size = New System.Drawing.Size(69, 16)
        Me.Atributo1Label.TabIndex = 43
        Me.Atributo1Label.Text = "Atributo 1"
        '
        'Atributo2Label
        '
        Me.Atributo2Label.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Atributo2Label.AutoSize = True
        Me.Atributo2Label.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Atributo2Label.Location = New System.Drawing.Point(520, 159)
        Me.Atributo2Label.Name = "Atributo2Label"
        Me.Atributo2Label.Size = New System.Drawing.Size(69, 16)
        Me.Atributo2Label.TabIndex = 44
        Me.Atributo2Label.Text = "Atributo 2"
        '
        'CurvaValorComboBox
        '
        Me.CurvaValorComboBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CurvaValorComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.CurvaValorComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.CurvaValorComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CurvaValorComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CurvaValorComboBox.FormattingEnabled = True
        Me.CurvaValorComboBox.Location = New System.Drawing.Point(471, 191)
        Me.CurvaValorComboBox.Name = "CurvaValorComboBox"
        Me.CurvaValorComboBox.Size = New System.Drawing.Size(59, 24)
        Me.CurvaValorComboBox.TabIndex = 15
        '
        'CurvaqtdeComboBox
        '
        Me.CurvaqtdeComboBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.CurvaqtdeComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.CurvaqtdeComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.CurvaqtdeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CurvaqtdeComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CurvaqtdeComboBox.FormattingEnabled = True
        Me.CurvaqtdeComboBox.Location = New System.Drawing.Point(148, 191)
        Me.CurvaqtdeComboBox.Name = "CurvaqtdeComboBox"
        Me.CurvaqtdeComboBox.Size = New System.Drawing.Size(55, 24)
        Me.CurvaqtdeComboBox.TabIndex = 14
        '
        'KitComboBox
        '
        Me.KitComboBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.KitComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.KitComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.KitComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.KitComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KitComboBox.FormattingEnabled = True
        Me.KitComboBox.Location = New System.Drawing.Point(680, 191)
        Me.KitComboBox.Name = "KitComboBox"
        Me.KitComboBox.Size = New System.Drawing.Size(94, 24)
        Me.KitComboBox.TabIndex = 16
        '
        'CurvaQtdeLabel
        '
        Me.CurvaQtdeLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.CurvaQtdeLabel.AutoSize = True
        Me.CurvaQtdeLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CurvaQtdeLabel.Location = New System.Drawing.Point(9, 196)
        Me.CurvaQtdeLabel.Name = "CurvaQtdeLabel"
        Me.CurvaQtdeLabel.Size = New System.Drawing.Size(110, 16)
        Me.CurvaQtdeLabel.TabIndex = 48
        Me.CurvaQtdeLabel.Text = "Curva ABC Qtde"
        '
        'CurvaValorLabel
        '
        Me.CurvaValorLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CurvaValorLabel.AutoSize = True
        Me.CurvaValorLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CurvaValorLabel.Location = New System.Drawing.Point(327, 195)
        Me.CurvaValorLabel.Name = "CurvaValorLabel"
        Me.CurvaValorLabel.Size = New System.Drawing.Size(113, 16)
        Me.CurvaValorLabel.TabIndex = 49
        Me.CurvaValorLabel.Text = "Curva ABC Valor"
        '
        'KitLabel
        '
        Me.KitLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.KitLabel.AutoSize = True
        Me.KitLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KitLabel.Location = New System.Drawing.Point(641, 194)
        Me.KitLabel.Name = "KitLabel"
        Me.KitLabel.Size = New System.Drawing.Size(25, 16)
        Me.KitLabel.TabIndex = 50
        Me.KitLabel.Text = "Kit"
        '
        'EnderecoComboBox
        '
        Me.EnderecoComboBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.EnderecoComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.EnderecoComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.EnderecoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.EnderecoComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EnderecoComboBox.FormattingEnabled = True
        Me.EnderecoComboBox.Location = New System.Drawing.Point(358, 228)
        Me.EnderecoComboBox.Name = "EnderecoComboBox"
        Me.EnderecoComboBox.Size = New System.Drawing.Size(172, 24)
        Me.EnderecoComboBox.TabIndex = 18
        '
        'TipoComboBox
        '
        Me.TipoComboBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.TipoComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.TipoComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.TipoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TipoComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TipoComboBox.FormattingEnabled = True
        Me.TipoComboBox.Location = New System.Drawing.Point(74, 228)
        Me.TipoComboBox.Name = "TipoComboBox"
        Me.TipoComboBox.Size = New System.Drawing.Size(180, 24)
        Me.TipoComboBox.TabIndex = 17
        '
        'GrupoComboBox
        '
        Me.GrupoComboBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.GrupoComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.GrupoComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.GrupoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GrupoComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrupoComboBox.FormattingEnabled = True
        Me.GrupoComboBox.Location = New System.Drawing.Point(604, 228)
        Me.GrupoComboBox.Name = "GrupoComboBox"
        Me.GrupoComboBox.Size = New System.Drawing.Size(172, 24)
        Me.GrupoComboBox.TabIndex = 19
        '
        'TipoLLabel
        '
        Me.TipoLLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.TipoLLabel.AutoSize = True
        Me.TipoLLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TipoLLabel.Location = New System.Drawing.Point(11, 234)
        Me.TipoLLabel.Name = "TipoLLabel"
        Me.TipoLLabel.Size = New System.Drawing.Size(36, 16)
        Me.TipoLLabel.TabIndex = 54
        Me.TipoLLabel.Text = "Tipo"
        '
        'GrupoLabel
        '
        Me.GrupoLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.GrupoLabel.AutoSize = True
        Me.GrupoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrupoLabel.Location = New System.Drawing.Point(543, 233)
        Me.GrupoLabel.Name = "GrupoLabel"
        Me.GrupoLabel.Size = New System.Drawing.Size(47, 16)
        Me.GrupoLabel.TabIndex = 55
        Me.GrupoLabel.Text = "Grupo"
        '
        'EnderecoLabel
        '
        Me.EnderecoLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.EnderecoLabel.AutoSize = True
        Me.EnderecoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EnderecoLabel.Location = New System.Drawing.Point(263, 232)
        Me.EnderecoLabel.Name = "EnderecoLabel"
        Me.EnderecoLabel.Size = New System.Drawing.Size(68, 16)
        Me.EnderecoLabel.TabIndex = 56
        Me.EnderecoLabel.Text = "Endereço"
        '
        'TributacaoLabel
        '
        Me.TributacaoLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.TributacaoLabel.AutoSize = True
        Me.TributacaoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TributacaoLabel.Location = New System.Drawing.Point(263, 274)
        Me.TributacaoLabel.Name = "TributacaoLabel"
        Me.TributacaoLabel.Size = New System.Drawing.Size(75, 16)
        Me.TributacaoLabel.TabIndex = 60
        Me.TributacaoLabel.Text = "Tributação"
        '
        'ClassificacaoLabel
        '
        Me.ClassificacaoLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ClassificacaoLabel.AutoSize = True
        Me.ClassificacaoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ClassificacaoLabel.Location = New System.Drawing.Point(11, 274)
        Me.ClassificacaoLabel.Name = "ClassificacaoLabel"
        Me.ClassificacaoLabel.Size = New System.Drawing.Size(91, 16)
        Me.ClassificacaoLabel.TabIndex = 59
        Me.ClassificacaoLabel.Text = "Classificação"
        '
        'TributacaoComboBox
        '
        Me.TributacaoComboBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.TributacaoComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.TributacaoComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.TributacaoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TributacaoComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TributacaoComboBox.FormattingEnabled = True
        Me.TributacaoComboBox.Location = New System.Drawing.Point(358, 270)
        Me.TributacaoComboBox.Name = "TributacaoComboBox"
        Me.TributacaoComboBox.Size = New System.Drawing.Size(172, 24)
        Me.TributacaoComboBox.TabIndex = 21
        '
        'ClassificacaoComboBox
        '
        Me.ClassificacaoComboBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ClassificacaoComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.ClassificacaoComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ClassificacaoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ClassificacaoComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ClassificacaoComboBox.FormattingEnabled = True
        Me.ClassificacaoComboBox.Location = New System.Drawing.Point(122, 270)
        Me.ClassificacaoComboBox.Name = "ClassificacaoComboBox"
        Me.ClassificacaoComboBox.Size = New System.Drawing.Size(132, 24)
        Me.ClassificacaoComboBox.TabIndex = 20
        '
        'TributacaoTextBox
        '
        Me.TributacaoTextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.TributacaoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TributacaoTextBox.Location = New System.Drawing.Point(550, 271)
        Me.TributacaoTextBox.MaxLength = 5
        Me.TributacaoTextBox.Name = "TributacaoTextBox"
        Me.TributacaoTextBox.Size = New System.Drawing.Size(48, 22)
        Me.TributacaoTextBox.TabIndex = 22
        Me.TributacaoTextBox.Text = "0,00"
        Me.TributacaoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ValorIpiTextBox
        '
        Me.ValorIpiTextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ValorIpiTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ValorIpiTextBox.Location = New System.Drawing.Point(706, 270)
        Me.ValorIpiTextBox.MaxLength = 5
        Me.ValorIpiTextBox.Name = "ValorIpiTextBox"
        Me.ValorIpiTextBox.Size = New System.Drawing.Size(48, 22)
        Me.ValorIpiTextBox.TabIndex = 23
        Me.ValorIpiTextBox.Text = "0,00"
        Me.ValorIpiTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'IpiLabel
        '
        Me.IpiLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.IpiLabel.AutoSize = True
        Me.IpiLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IpiLabel.Location = New System.Drawing.Point(598, 275)
        Me.IpiLabel.Name = "IpiLabel"
        Me.IpiLabel.Size = New System.Drawing.Size(84, 16)
        Me.IpiLabel.TabIndex = 63
        Me.IpiLabel.Text = "%   Valor IPI"
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(755, 275)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(25, 19)
        Me.Label7.TabIndex = 64
        Me.Label7.Text = "%"
        '
        'StatusLabel
        '
        Me.StatusLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusLabel.Location = New System.Drawing.Point(284, 312)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(47, 16)
        Me.StatusLabel.TabIndex = 68
        Me.StatusLabel.Text = "Status"
        '
        'SituacaoLabel
        '
        Me.SituacaoLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.SituacaoLabel.AutoSize = True
        Me.SituacaoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SituacaoLabel.Location = New System.Drawing.Point(12, 312)
        Me.SituacaoLabel.Name = "SituacaoLabel"
        Me.SituacaoLabel.Size = New System.Drawing.Size(64, 16)
        Me.SituacaoLabel.TabIndex = 67
        Me.SituacaoLabel.Text = "Situação"
        '
        'StatusComboBox
        '
        Me.StatusComboBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.StatusComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.StatusComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.StatusComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StatusComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusComboBox.FormattingEnabled = True
        Me.StatusComboBox.Location = New System.Drawing.Point(358, 309)
        Me.StatusComboBox.Name = "StatusComboBox"
        Me.StatusComboBox.Size = New System.Drawing.Size(160, 24)
        Me.StatusComboBox.TabIndex = 25
        '
        'SituacaoComboBox
        '
        Me.SituacaoComboBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.SituacaoComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.SituacaoComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.SituacaoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SituacaoComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SituacaoComboBox.FormattingEnabled = True
        Me.SituacaoComboBox.Location = New System.Drawing.Point(87, 306)
        Me.SituacaoComboBox.Name = "SituacaoComboBox"
        Me.SituacaoComboBox.Size = New System.Drawing.Size(180, 24)
        Me.SituacaoComboBox.TabIndex = 24
        '
        'VencimentoMaskedTextBox
        '
        Me.VencimentoMaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.VencimentoMaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VencimentoMaskedTextBox.Location = New System.Drawing.Point(704, 309)
        Me.VencimentoMaskedTextBox.Mask = "00/0000"
        Me.VencimentoMaskedTextBox.Name = "VencimentoMaskedTextBox"
        Me.VencimentoMaskedTextBox.Size = New System.Drawing.Size(70, 22)
        Me.VencimentoMaskedTextBox.TabIndex = 26
        Me.VencimentoMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'VencimentoLabel
        '
        Me.VencimentoLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.VencimentoLabel.AutoSize = True
        Me.VencimentoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VencimentoLabel.Location = New System.Drawing.Point(543, 312)
        Me.VencimentoLabel.Name = "VencimentoLabel"
        Me.VencimentoLabel.Size = New System.Drawing.Size(155, 16)
        Me.VencimentoLabel.TabIndex = 70
        Me.VencimentoLabel.Text = "Vencimento (mm/aaaa)"
        '
        'RankingLabel
        '
        Me.RankingLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.RankingLabel.AutoSize = True
        Me.RankingLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RankingLabel.Location = New System.Drawing.Point(12, 352)
        Me.RankingLabel.Name = "RankingLabel"
        Me.RankingLabel.Size = New System.Drawing.Size(84, 16)
        Me.RankingLabel.TabIndex = 71
        Me.RankingLabel.Text = "Ranking de "
        '
        'RankingdeTextBox
        '
        Me.RankingdeTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.RankingdeTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RankingdeTextBox.Location = New System.Drawing.Point(115, 349)
        Me.RankingdeTextBox.MaxLength = 5
        Me.RankingdeTextBox.Name = "RankingdeTextBox"
        Me.RankingdeTextBox.Size = New System.Drawing.Size(48, 22)
        Me.RankingdeTextBox.TabIndex = 27
        Me.RankingdeTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label8
        '
        Me.Label8.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(169, 353)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(29, 16)
        Me.Label8.TabIndex = 73
        Me.Label8.Text = "Até"
        '
        'RankingAteTextBox
        '
        Me.RankingAteTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.RankingAteTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RankingAteTextBox.Location = New System.Drawing.Point(203, 349)
        Me.RankingAteTextBox.MaxLength = 5
        Me.RankingAteTextBox.Name = "RankingAteTextBox"
        Me.RankingAteTextBox.Size = New System.Drawing.Size(48, 22)
        Me.RankingAteTextBox.TabIndex = 28
        Me.RankingAteTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'QtdeLabel
        '
        Me.QtdeLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.QtdeLabel.AutoSize = True
        Me.QtdeLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QtdeLabel.ForeColor = System.Drawing.Color.Navy
        Me.QtdeLabel.Location = New System.Drawing.Point(255, 352)
        Me.QtdeLabel.Name = "QtdeLabel"
        Me.QtdeLabel.Size = New System.Drawing.Size(38, 16)
        Me.QtdeLabel.TabIndex = 75
        Me.QtdeLabel.Text = "Qtde"
        '
        'ValorLabel
        '
        Me.ValorLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ValorLabel.AutoSize = True
        Me.ValorLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ValorLabel.ForeColor = System.Drawing.Color.Navy
        Me.ValorLabel.Location = New System.Drawing.Point(453, 353)
        Me.ValorLabel.Name = "ValorLabel"
        Me.ValorLabel.Size = New System.Drawing.Size(41, 16)
        Me.ValorLabel.TabIndex = 79
        Me.ValorLabel.Text = "Valor"
        '
        'ValorateTextBox
        '
        Me.ValorateTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ValorateTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ValorateTextBox.Location = New System.Drawing.Point(400, 349)
        Me.ValorateTextBox.MaxLength = 5
        Me.ValorateTextBox.Name = "ValorateTextBox"
        Me.ValorateTextBox.Size = New System.Drawing.Size(48, 22)
        Me.ValorateTextBox.TabIndex = 30
        Me.ValorateTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label10
        '
        Me.Label10.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(366, 353)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(29, 16)
        Me.Label10.TabIndex = 77
        Me.Label10.Text = "Até"
        '
        'ValordeTextBox
        '
        Me.ValordeTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ValordeTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ValordeTextBox.Location = New System.Drawing.Point(313, 350)
        Me.ValordeTextBox.MaxLength = 5
        Me.ValordeTextBox.Name = "ValordeTextBox"
        Me.ValordeTextBox.Size = New System.Drawing.Size(48, 22)
        Me.ValordeTextBox.TabIndex = 29
        Me.ValordeTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PrecoateTextBox
        '
        Me.PrecoateTextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.PrecoateTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrecoateTextBox.Location = New System.Drawing.Point(688, 350)
        Me.PrecoateTextBox.MaxLength = 100
        Me.PrecoateTextBox.Name = "PrecoateTextBox"
        Me.PrecoateTextBox.Size = New System.Drawing.Size(88, 22)
        Me.PrecoateTextBox.TabIndex = 32
        Me.PrecoateTextBox.Text = "0,00"
        Me.PrecoateTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label9
        '
        Me.Label9.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(654, 353)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(29, 16)
        Me.Label9.TabIndex = 82
        Me.Label9.Text = "Até"
        '
        'PrecodeTextBox
        '
        Me.PrecodeTextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.PrecodeTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrecodeTextBox.Location = New System.Drawing.Point(562, 350)
        Me.PrecodeTextBox.MaxLength = 100
        Me.PrecodeTextBox.Name = "PrecodeTextBox"
        Me.PrecodeTextBox.Size = New System.Drawing.Size(88, 22)
        Me.PrecodeTextBox.TabIndex = 31
        Me.PrecodeTextBox.Text = "0,00"
        Me.PrecodeTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PrecoLabel
        '
        Me.PrecoLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.PrecoLabel.AutoSize = True
        Me.PrecoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrecoLabel.Location = New System.Drawing.Point(512, 353)
        Me.PrecoLabel.Name = "PrecoLabel"
        Me.PrecoLabel.Size = New System.Drawing.Size(45, 16)
        Me.PrecoLabel.TabIndex = 80
        Me.PrecoLabel.Text = "Preço"
        '
        'EstoqueateTextBox
        '
        Me.EstoqueateTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.EstoqueateTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EstoqueateTextBox.Location = New System.Drawing.Point(255, 384)
        Me.EstoqueateTextBox.MaxLength = 100
        Me.EstoqueateTextBox.Name = "EstoqueateTextBox"
        Me.EstoqueateTextBox.Size = New System.Drawing.Size(87, 22)
        Me.EstoqueateTextBox.TabIndex = 34
        Me.EstoqueateTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label11
        '
        Me.Label11.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(213, 388)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(29, 16)
        Me.Label11.TabIndex = 86
        Me.Label11.Text = "Até"
        '
        'EstoquedeTextBox
        '
        Me.EstoquedeTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.EstoquedeTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EstoquedeTextBox.Location = New System.Drawing.Point(115, 384)
        Me.EstoquedeTextBox.MaxLength = 100
        Me.EstoquedeTextBox.Name = "EstoquedeTextBox"
        Me.EstoquedeTextBox.Size = New System.Drawing.Size(87, 22)
        Me.EstoquedeTextBox.TabIndex = 33
        Me.EstoquedeTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'EstoqueLabel
        '
        Me.EstoqueLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.EstoqueLabel.AutoSize = True
        Me.EstoqueLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EstoqueLabel.Location = New System.Drawing.Point(12, 387)
        Me.EstoqueLabel.Name = "EstoqueLabel"
        Me.EstoqueLabel.Size = New System.Drawing.Size(82, 16)
        Me.EstoqueLabel.TabIndex = 84
        Me.EstoqueLabel.Text = "Estoque de "
        '
        'MenorLabel
        '
        Me.MenorLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.MenorLabel.AutoSize = True
        Me.MenorLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MenorLabel.Location = New System.Drawing.Point(356, 387)
        Me.MenorLabel.Name = "MenorLabel"
        Me.MenorLabel.Size = New System.Drawing.Size(84, 16)
        Me.MenorLabel.TabIndex = 88
        Me.MenorLabel.Text = "Menor ou = "
        '
        'MaiorLabel
        '
        Me.MaiorLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.MaiorLabel.AutoSize = True
        Me.MaiorLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaiorLabel.Location = New System.Drawing.Point(574, 389)
        Me.MaiorLabel.Name = "MaiorLabel"
        Me.MaiorLabel.Size = New System.Drawing.Size(76, 16)
        Me.MaiorLabel.TabIndex = 89
        Me.MaiorLabel.Text = "Maior ou ="
        '
        'MenorTextBox
        '
        Me.MenorTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.MenorTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MenorTextBox.Location = New System.Drawing.Point(459, 382)
        Me.MenorTextBox.MaxLength = 5
        Me.MenorTextBox.Name = "MenorTextBox"
        Me.MenorTextBox.Size = New System.Drawing.Size(48, 22)
        Me.MenorTextBox.TabIndex = 35
        Me.MenorTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'MaiorTextBox
        '
        Me.MaiorTextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.MaiorTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaiorTextBox.Location = New System.Drawing.Point(668, 384)
        Me.MaiorTextBox.MaxLength = 5
        Me.MaiorTextBox.Name = "MaiorTextBox"
        Me.MaiorTextBox.Size = New System.Drawing.Size(48, 22)
        Me.MaiorTextBox.TabIndex = 36
        Me.MaiorTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'MenorItemLabel
        '
        Me.MenorItemLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.MenorItemLabel.AutoSize = True
        Me.MenorItemLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MenorItemLabel.ForeColor = System.Drawing.Color.Navy
        Me.MenorItemLabel.Location = New System.Drawing.Point(517, 388)
        Me.MenorItemLabel.Name = "MenorItemLabel"
        Me.MenorItemLabel.Size = New System.Drawing.Size(38, 16)
        Me.MenorItemLabel.TabIndex = 92
        Me.MenorItemLabel.Text = "Itens"
        '
        'MaiorItemLabel
        '
        Me.MaiorItemLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.MaiorItemLabel.AutoSize = True
        Me.MaiorItemLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaiorItemLabel.ForeColor = System.Drawing.Color.Navy
        Me.MaiorItemLabel.Location = New System.Drawing.Point(724, 387)
        Me.MaiorItemLabel.Name = "MaiorItemLabel"
        Me.MaiorItemLabel.Size = New System.Drawing.Size(38, 16)
        Me.MaiorItemLabel.TabIndex = 93
        Me.MaiorItemLabel.Text = "Itens"
        '
        'DataAteMaskedTextBox
        '
        Me.DataAteMaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DataAteMaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataAteMaskedTextBox.Location = New System.Drawing.Point(256, 418)
        Me.DataAteMaskedTextBox.Mask = "00/00/0000"
        Me.DataAteMaskedTextBox.Name = "DataAteMaskedTextBox"
        Me.DataAteMaskedTextBox.Size = New System.Drawing.Size(100, 22)
        Me.DataAteMaskedTextBox.TabIndex = 38
        Me.DataAteMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.DataAteMaskedTextBox.ValidatingType = GetType(Date)
        '
        'DatadeMaskedTextBox
        '
        Me.DatadeMaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DatadeMaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DatadeMaskedTextBox.Location = New System.Drawing.Point(116, 417)
        Me.DatadeMaskedTextBox.Mask = "00/00/0000"
        Me.DatadeMaskedTextBox.Name = "DatadeMaskedTextBox"
        Me.DatadeMaskedTextBox.Size = New System.Drawing.Size(100, 22)
        Me.DatadeMaskedTextBox.TabIndex = 37
        Me.DatadeMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.DatadeMaskedTextBox.ValidatingType = GetType(Date)
        '
        'Label12
        '
        Me.Label12.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(12, 421)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(98, 16)
        Me.Label12.TabIndex = 94
        Me.Label12.Text = "Data do Preço"
        '
        'DadosPanel
        '
        Me.DadosPanel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.DadosPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DadosPanel.Controls.Add(Me.TextBox7)
        Me.DadosPanel.Controls.Add(Me.TotalLabel)
        Me.DadosPanel.Controls.Add(Me.Label14)
        Me.DadosPanel.Controls.Add(Me.GravadoLabel)
        Me.DadosPanel.Controls.Add(Me.LidosLabel)
        Me.DadosPanel.Controls.Add(Me.Label13)
        Me.DadosPanel.Enabled = False
        Me.DadosPanel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DadosPanel.Location = New System.Drawing.Point(380, 448)
        Me.DadosPanel.Name = "DadosPanel"
        Me.DadosPanel.Size = New System.Drawing.Size(395, 53)
        Me.DadosPanel.TabIndex = 97
        Me.DadosPanel.Visible = False
        '
        'TextBox7
        '
        Me.TextBox7.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.TextBox7.Enabled = False
        Me.TextBox7.ForeColor = System.Drawing.Color.Red
        Me.TextBox7.Location = New System.Drawing.Point(321, 16)
        Me.TextBox7.MaxLength = 5
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(67, 22)
        Me.TextBox7.TabIndex = 102
        Me.TextBox7.Text = "0"
        Me.TextBox7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TotalLabel
        '
        Me.TotalLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.TotalLabel.AutoSize = True
        Me.TotalLabel.ForeColor = System.Drawing.Color.Navy
        Me.TotalLabel.Location = New System.Drawing.Point(276, 17)
        Me.TotalLabel.Name = "TotalLabel"
        Me.TotalLabel.Size = New System.Drawing.Size(39, 16)
        Me.TotalLabel.TabIndex = 101
        Me.TotalLabel.Text = "Total"
        '
        'Label14
        '
        Me.Label14.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label14.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label14.Location = New System.Drawing.Point(201, 17)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(63, 21)
        Me.Label14.TabIndex = 100
        Me.Label14.Text = "0"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'GravadoLabel
        '
        Me.GravadoLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.GravadoLabel.AutoSize = True
        Me.GravadoLabel.ForeColor = System.Drawing.Color.Navy
        Me.GravadoLabel.Location = New System.Drawing.Point(127, 18)
        Me.GravadoLabel.Name = "GravadoLabel"
        Me.GravadoLabel.Size = New System.Drawing.Size(68, 16)
        Me.GravadoLabel.TabIndex = 99
        Me.GravadoLabel.Text = "Gravados"
        '
        'LidosLabel
        '
        Me.LidosLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LidosLabel.AutoSize = True
        Me.LidosLabel.ForeColor = System.Drawing.Color.Navy
        Me.LidosLabel.Location = New System.Drawing.Point(3, 16)
        Me.LidosLabel.Name = "LidosLabel"
        Me.LidosLabel.Size = New System.Drawing.Size(42, 16)
        Me.LidosLabel.TabIndex = 98
        Me.LidosLabel.Text = "Lidos"
        '
        'Label13
        '
        Me.Label13.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label13.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label13.Location = New System.Drawing.Point(51, 17)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(63, 21)
        Me.Label13.TabIndex = 20
        Me.Label13.Text = "0"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Timer1
        '
        Me.Timer1.Interval = 200
        '
        'SubstanciaLabel
        '
        Me.SubstanciaLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.SubstanciaLabel.AutoSize = True
        Me.SubstanciaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SubstanciaLabel.Location = New System.Drawing.Point(11, 125)
        Me.SubstanciaLabel.Name = "SubstanciaLabel"
        Me.SubstanciaLabel.Size = New System.Drawing.Size(78, 16)
        Me.SubstanciaLabel.TabIndex = 99
        Me.SubstanciaLabel.Text = "Substância"
        '
        'SubstanciaTextBox
        '
        Me.SubstanciaTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SubstanciaTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SubstanciaTextBox.Location = New System.Drawing.Point(130, 122)
        Me.SubstanciaTextBox.MaxLength = 30
        Me.SubstanciaTextBox.Name = "SubstanciaTextBox"
        Me.SubstanciaTextBox.Size = New System.Drawing.Size(239, 22)
        Me.SubstanciaTextBox.TabIndex = 9
        '
        'F6Button
        '
        Me.F6Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F6Button.Enabled = False
        Me.F6Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F6Button.Image = CType(resources.GetObject("F6Button.Image"), System.Drawing.Image)
        Me.F6Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F6Button.Location = New System.Drawing.Point(170, 522)
        Me.F6Button.Name = "F6Button"
        Me.F6Button.Size = New System.Drawing.Size(108, 30)
        Me.F6Button.TabIndex = 43
        Me.F6Button.Text = "F6"
        Me.F6Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F6Button.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(656, 54)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(29, 16)
        Me.Label17.TabIndex = 102
        Me.Label17.Text = "Até"
        '
        'Label15
        '
        Me.Label15.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(221, 422)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(29, 16)
        Me.Label15.TabIndex = 103
        Me.Label15.Text = "Até"
        '
        'MsgNDiasLabel
        '
        Me.MsgNDiasLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.MsgNDiasLabel.AutoSize = True
        Me.MsgNDiasLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MsgNDiasLabel.ForeColor = System.Drawing.Color.DarkRed
        Me.MsgNDiasLabel.Location = New System.Drawing.Point(12, 453)
        Me.MsgNDiasLabel.Name = "MsgNDiasLabel"
        Me.MsgNDiasLabel.Size = New System.Drawing.Size(224, 16)
        Me.MsgNDiasLabel.TabIndex = 104
        Me.MsgNDiasLabel.Text = "Produtos Não Vendidos a Mais de "
        Me.MsgNDiasLabel.Visible = False
        '
        'DiasNVdaTextBox
        '
        Me.DiasNVdaTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.DiasNVdaTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DiasNVdaTextBox.Location = New System.Drawing.Point(258, 450)
        Me.DiasNVdaTextBox.MaxLength = 5
        Me.DiasNVdaTextBox.Name = "DiasNVdaTextBox"
        Me.DiasNVdaTextBox.Size = New System.Drawing.Size(60, 22)
        Me.DiasNVdaTextBox.TabIndex = 40
        Me.DiasNVdaTextBox.Text = "0"
        Me.DiasNVdaTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.DiasNVdaTextBox.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.OrcamentosRadioButton)
        Me.Panel1.Controls.Add(Me.VendasRadioButton)
        Me.Panel1.Location = New System.Drawing.Point(566, 16)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(210, 28)
        Me.Panel1.TabIndex = 4
        '
        'OrcamentosRadioButton
        '
        Me.OrcamentosRadioButton.AutoSize = True
        Me.OrcamentosRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OrcamentosRadioButton.Location = New System.Drawing.Point(102, 4)
        Me.OrcamentosRadioButton.Name = "OrcamentosRadioButton"
        Me.OrcamentosRadioButton.Size = New System.Drawing.Size(102, 20)
        Me.OrcamentosRadioButton.TabIndex = 1
        Me.OrcamentosRadioButton.TabStop = True
        Me.OrcamentosRadioButton.Text = "Orçamentos"
        Me.OrcamentosRadioButton.UseVisualStyleBackColor = True
        '
        'VendasRadioButton
        '
        Me.VendasRadioButton.AutoSize = True
        Me.VendasRadioButton.Checked = True
        Me.VendasRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VendasRadioButton.Location = New System.Drawing.Point(7, 4)
        Me.VendasRadioButton.Name = "VendasRadioButton"
        Me.VendasRadioButton.Size = New System.Drawing.Size(72, 20)
        Me.VendasRadioButton.TabIndex = 0
        Me.VendasRadioButton.TabStop = True
        Me.VendasRadioButton.Text = "Vendas"
        Me.VendasRadioButton.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(272, 54)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(18, 16)
        Me.Label16.TabIndex = 106
        Me.Label16.Text = "%"
        '
        'Label18
        '
        Me.Label18.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(499, 51)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(18, 16)
        Me.Label18.TabIndex = 107
        Me.Label18.Text = "%"
        '
        'DiasCpaTextBox
        '
        Me.DiasCpaTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.DiasCpaTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DiasCpaTextBox.Location = New System.Drawing.Point(258, 482)
        Me.DiasCpaTextBox.MaxLength = 5
        Me.DiasCpaTextBox.Name = "DiasCpaTextBox"
        Me.DiasCpaTextBox.Size = New System.Drawing.Size(60, 22)
        Me.DiasCpaTextBox.TabIndex = 41
        Me.DiasCpaTextBox.Text = "0"
        Me.DiasCpaTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.DiasCpaTextBox.Visible = False
        '
        'MsgNCpaDiasLabel
        '
        Me.MsgNCpaDiasLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.MsgNCpaDiasLabel.AutoSize = True
        Me.MsgNCpaDiasLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MsgNCpaDiasLabel.ForeColor = System.Drawing.Color.DarkRed
        Me.MsgNCpaDiasLabel.Location = New System.Drawing.Point(12, 485)
        Me.MsgNCpaDiasLabel.Name = "MsgNCpaDiasLabel"
        Me.MsgNCpaDiasLabel.Size = New System.Drawing.Size(238, 16)
        Me.MsgNCpaDiasLabel.TabIndex = 108
        Me.MsgNCpaDiasLabel.Text = "Produtos Não Comprados a Mais de "
        Me.MsgNCpaDiasLabel.Visible = False
        '
        'NDiasLabel
        '
        Me.NDiasLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.NDiasLabel.AutoSize = True
        Me.NDiasLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NDiasLabel.ForeColor = System.Drawing.Color.DarkRed
        Me.NDiasLabel.Location = New System.Drawing.Point(324, 453)
        Me.NDiasLabel.Name = "NDiasLabel"
        Me.NDiasLabel.Size = New System.Drawing.Size(35, 16)
        Me.NDiasLabel.TabIndex = 110
        Me.NDiasLabel.Text = "Dias"
        Me.NDiasLabel.Visible = False
        '
        'DiasLabel
        '
        Me.DiasLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.DiasLabel.AutoSize = True
        Me.DiasLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DiasLabel.ForeColor = System.Drawing.Color.DarkRed
        Me.DiasLabel.Location = New System.Drawing.Point(324, 485)
        Me.DiasLabel.Name = "DiasLabel"
        Me.DiasLabel.Size = New System.Drawing.Size(35, 16)
        Me.DiasLabel.TabIndex = 111
        Me.DiasLabel.Text = "Dias"
        Me.DiasLabel.Visible = False
        '
        'NovoCheckBox
        '
        Me.NovoCheckBox.AutoSize = True
        Me.NovoCheckBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NovoCheckBox.Location = New System.Drawing.Point(379, 418)
        Me.NovoCheckBox.Name = "NovoCheckBox"
        Me.NovoCheckBox.Size = New System.Drawing.Size(265, 20)
        Me.NovoCheckBox.TabIndex = 39
        Me.NovoCheckBox.Text = "Produtos Novos, Até 0 Dias, Estoque 0"
        Me.NovoCheckBox.UseVisualStyleBackColor = True
        Me.NovoCheckBox.Visible = False
        '
        'FrmSel001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(792, 566)
        Me.Controls.Add(Me.NovoCheckBox)
        Me.Controls.Add(Me.DiasLabel)
        Me.Controls.Add(Me.NDiasLabel)
        Me.Controls.Add(Me.DiasCpaTextBox)
        Me.Controls.Add(Me.MsgNCpaDiasLabel)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.DiasNVdaTextBox)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.SubstanciaLabel)
        Me.Controls.Add(Me.SubstanciaTextBox)
        Me.Controls.Add(Me.DadosPanel)
        Me.Controls.Add(Me.DataAteMaskedTextBox)
        Me.Controls.Add(Me.DatadeMaskedTextBox)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.MaiorItemLabel)
        Me.Controls.Add(Me.MenorItemLabel)
        Me.Controls.Add(Me.MaiorTextBox)
        Me.Controls.Add(Me.MenorTextBox)
        Me.Controls.Add(Me.MaiorLabel)
        Me.Controls.Add(Me.MenorLabel)
        Me.Controls.Add(Me.EstoqueateTextBox)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.EstoquedeTextBox)
        Me.Controls.Add(Me.EstoqueLabel)
        Me.Controls.Add(Me.PrecoateTextBox)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.PrecodeTextBox)
        Me.Controls.Add(Me.PrecoLabel)
        Me.Controls.Add(Me.ValorLabel)
        Me.Controls.Add(Me.ValorateTextBox)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.ValordeTextBox)
        Me.Controls.Add(Me.QtdeLabel)
        Me.Controls.Add(Me.RankingAteTextBox)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.RankingdeTextBox)
        Me.Controls.Add(Me.RankingLabel)
        Me.Controls.Add(Me.VencimentoLabel)
        Me.Controls.Add(Me.VencimentoMaskedTextBox)
        Me.Controls.Add(Me.StatusLabel)
        Me.Controls.Add(Me.SituacaoLabel)
        Me.Controls.Add(Me.StatusComboBox)
        Me.Controls.Add(Me.SituacaoComboBox)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.IpiLabel)
        Me.Controls.Add(Me.ValorIpiTextBox)
        Me.Controls.Add(Me.TributacaoTextBox)
        Me.Controls.Add(Me.TributacaoLabel)
        Me.Controls.Add(Me.ClassificacaoLabel)
        Me.Controls.Add(Me.TributacaoComboBox)
        Me.Controls.Add(Me.ClassificacaoComboBox)
        Me.Controls.Add(Me.EnderecoLabel)
        Me.Controls.Add(Me.GrupoLabel)
        Me.Controls.Add(Me.TipoLLabel)
        Me.Controls.Add(Me.EnderecoComboBox)
        Me.Controls.Add(Me.TipoComboBox)
        Me.Controls.Add(Me.GrupoComboBox)
        Me.Controls.Add(Me.KitLabel)
        Me.Controls.Add(Me.CurvaValorLabel)
        Me.Controls.Add(Me.CurvaQtdeLabel)
        Me.Controls.Add(Me.CurvaValorComboBox)
        Me.Controls.Add(Me.CurvaqtdeComboBox)
        Me.Controls.Add(Me.KitComboBox)
        Me.Controls.Add(Me.Atributo2Label)
        Me.Controls.Add(Me.Atributo1Label)
        Me.Controls.Add(Me.Atributo1ComboBox)
        Me.Controls.Add(Me.LinhaComboBox)
        Me.Controls.Add(Me.Atributo2ComboBox)
        Me.Controls.Add(Me.LinhaLabel)
        Me.Controls.Add(Me.FabricanteLabel)
        Me.Controls.Add(Me.AteLabel)
        Me.Controls.Add(Me.DescricaoLabel)
        Me.Controls.Add(Me.FabricanteTextBox)
        Me.Controls.Add(Me.descricaoateTextBox)
        Me.Controls.Add(Me.DescricaodeTextBox)
        Me.Controls.Add(Me.VendasMaskedTextBox)
        Me.Controls.Add(Me.AteMaskedTextBox)
        Me.Controls.Add(Me.DiaTextBox)
        Me.Controls.Add(Me.EmbalagemTextBox)
        Me.Controls.Add(Me.MinimoTextBox)
        Me.Controls.Add(Me.TipoTextBox)
        Me.Controls.Add(Me.SelecaoLabel)
        Me.Controls.Add(Me.MinimoLabel1)
        Me.Controls.Add(Me.EmbalagemLabel)
        Me.Controls.Add(Me.TipoLabel)
        Me.Controls.Add(Me.DiaLabel)
        Me.Controls.Add(Me.F6Button)
        Me.Controls.Add(Me.F7Button)
        Me.Controls.Add(Me.F8Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F5Button)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MsgNDiasLabel)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "FrmSel001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Seleção de Produtos"
        Me.DadosPanel.ResumeLayout(False)
        Me.DadosPanel.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
