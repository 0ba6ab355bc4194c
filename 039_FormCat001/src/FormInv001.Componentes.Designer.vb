Partial Class FormInv001
    Inherits System.Windows.Forms.Form

    'NOTA: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormInv001))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ProdutoDataGridView = New System.Windows.Forms.DataGridView()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.F12ConfirmaButton = New System.Windows.Forms.Button()
        Me.F9SairButton = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ProdutoLabel = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Atributo1Label = New System.Windows.Forms.Label()
        Me.EnderecoLabel = New System.Windows.Forms.Label()
        Me.Atributo2Label = New System.Windows.Forms.Label()
        Me.EstoqueLabel = New System.Windows.Forms.Label()
        Me.EstLabel = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.MinLabel = New System.Windows.Forms.Label()
        Me.DemLabel = New System.Windows.Forms.Label()
        Me.EstDemCheckBox = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.VencCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.TotInfLabel = New System.Windows.Forms.Label()
        Me.VlrInformadoLabel = New System.Windows.Forms.Label()
        Me.TotCatLabel = New System.Windows.Forms.Label()
        Me.QtdTextBox = New System.Windows.Forms.TextBox()
        Me.MinTextBox = New System.Windows.Forms.TextBox()
        Me.DemTextBox = New System.Windows.Forms.TextBox()
        Me.VlrEstoqueLabel = New System.Windows.Forms.Label()
        Me.CatalogoTextBox = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.PaginaComboBox = New System.Windows.Forms.ComboBox()
        Me.CodProdutoTextBox = New System.Windows.Forms.TextBox()
        Me.CodProdutoLabel = New System.Windows.Forms.Label()
        Me.AtalhoLabel = New System.Windows.Forms.Label()
        Me.TimerBkp = New System.Windows.Forms.Timer(Me.components)
        Me.VlrDiferencaLabel = New System.Windows.Forms.Label()
        Me.DifLabel = New System.Windows.Forms.Label()
        Me.ExcluirButton = New System.Windows.Forms.Button()
        Me.MsgLabel = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.ProdutoDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(7, 553)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(771, 2)
        Me.Label1.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(7, 168)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(2, 387)
        Me.Label3.TabIndex = 2
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(7, 508)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(771, 2)
        Me.Label5.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(776, 168)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 387)
        Me.Label4.TabIndex = 19
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(197, 9)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(2, 155)
        Me.Label7.TabIndex = 20
        '
        'Label8
        '
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.Location = New System.Drawing.Point(202, 9)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(2, 155)
        Me.Label8.TabIndex = 21
        '
        'ProdutoDataGridView
        '
        Me.ProdutoDataGridView.AllowUserToAddRows = False
        Me.ProdutoDataGridView.AllowUserToDeleteRows = False
        Me.ProdutoDataGridView.AllowUserToResizeRows = False
        Me.ProdutoDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProdutoDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.ProdutoDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.ProdutoDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ProdutoDataGridView.Location = New System.Drawing.Point(14, 173)
        Me.ProdutoDataGridView.Name = "ProdutoDataGridView"
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ProdutoDataGridView.RowHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.ProdutoDataGridView.RowHeadersVisible = False
        Me.ProdutoDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ProdutoDataGridView.Size = New System.Drawing.Size(755, 329)
        Me.ProdutoDataGridView.TabIndex = 12
        '
        'Label9
        '
        Me.Label9.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label9.Location = New System.Drawing.Point(776, 9)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(2, 155)
        Me.Label9.TabIndex = 22
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(19, 112)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(80, 42)
        Me.F9Button.TabIndex = 3
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F12Button
        '
        Me.F12Button.Enabled = False
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(101, 112)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(80, 42)
        Me.F12Button.TabIndex = 4
        Me.F12Button.Text = " F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(7, 9)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(2, 155)
        Me.Label6.TabIndex = 18
        '
        'F12ConfirmaButton
        '
        Me.F12ConfirmaButton.Enabled = False
        Me.F12ConfirmaButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12ConfirmaButton.Image = CType(resources.GetObject("F12ConfirmaButton.Image"), System.Drawing.Image)
        Me.F12ConfirmaButton.Location = New System.Drawing.Point(226, 127)
        Me.F12ConfirmaButton.Name = "F12ConfirmaButton"
        Me.F12ConfirmaButton.Size = New System.Drawing.Size(110, 27)
        Me.F12ConfirmaButton.TabIndex = 10
        Me.F12ConfirmaButton.Text = " F12"
        Me.F12ConfirmaButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12ConfirmaButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12ConfirmaButton.UseVisualStyleBackColor = True
        '
        'F9SairButton
        '
        Me.F9SairButton.Enabled = False
        Me.F9SairButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9SairButton.Image = CType(resources.GetObject("F9SairButton.Image"), System.Drawing.Image)
        Me.F9SairButton.Location = New System.Drawing.Point(342, 127)
        Me.F9SairButton.Name = "F9SairButton"
        Me.F9SairButton.Size = New System.Drawing.Size(110, 27)
        Me.F9SairButton.TabIndex = 11
        Me.F9SairButton.Text = "F9"
        Me.F9SairButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9SairButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9SairButton.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Black
        Me.Label10.Location = New System.Drawing.Point(16, 25)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(107, 20)
        Me.Label10.TabIndex = 28
        Me.Label10.Text = "No. Catálogo"
        '
        'ProdutoLabel
        '
        Me.ProdutoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ProdutoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProdutoLabel.Location = New System.Drawing.Point(306, 38)
        Me.ProdutoLabel.Name = "ProdutoLabel"
        Me.ProdutoLabel.Size = New System.Drawing.Size(454, 19)
        Me.ProdutoLabel.TabIndex = 80
        '
        'Label11
        '
        Me.Label11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label11.Location = New System.Drawing.Point(9, 9)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(188, 2)
        Me.Label11.TabIndex = 83
        '
        'Label13
        '
        Me.Label13.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label13.Location = New System.Drawing.Point(8, 162)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(189, 2)
        Me.Label13.TabIndex = 84
        '
        'Label14
        '
        Me.Label14.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label14.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label14.Location = New System.Drawing.Point(202, 162)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(574, 2)
        Me.Label14.TabIndex = 85
        '
        'Label15
        '
        Me.Label15.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label15.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label15.Location = New System.Drawing.Point(202, 9)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(574, 2)
        Me.Label15.TabIndex = 86
        '
        'Label16
        '
        Me.Label16.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label16.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(213, 122)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(251, 35)
        Me.Label16.TabIndex = 87
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.Black
        Me.Label17.Location = New System.Drawing.Point(210, 39)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(107, 20)
        Me.Label17.TabIndex = 88
        Me.Label17.Text = "Produto"
        '
        'Label18
        '
        Me.Label18.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.Black
        Me.Label18.Location = New System.Drawing.Point(210, 59)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(107, 20)
        Me.Label18.TabIndex = 89
        Me.Label18.Text = "Atributo 1"
        '
        'Label19
        '
        Me.Label19.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.Black
        Me.Label19.Location = New System.Drawing.Point(210, 77)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(107, 20)
        Me.Label19.TabIndex = 90
        Me.Label19.Text = "Endereço"
        '
        'Atributo1Label
        '
        Me.Atributo1Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Atributo1Label.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Atributo1Label.Location = New System.Drawing.Point(306, 58)
        Me.Atributo1Label.Name = "Atributo1Label"
        Me.Atributo1Label.Size = New System.Drawing.Size(148, 19)
        Me.Atributo1Label.TabIndex = 91
        '
        'EnderecoLabel
        '
        Me.EnderecoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.EnderecoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EnderecoLabel.Location = New System.Drawing.Point(306, 76)
        Me.EnderecoLabel.Name = "EnderecoLabel"
        Me.EnderecoLabel.Size = New System.Drawing.Size(148, 19)
        Me.EnderecoLabel.TabIndex = 92
        '
        'Atributo2Label
        '
        Me.Atributo2Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Atributo2Label.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Atributo2Label.Location = New System.Drawing.Point(604, 58)
        Me.Atributo2Label.Name = "Atributo2Label"
        Me.Atributo2Label.Size = New System.Drawing.Size(156, 19)
        Me.Atributo2Label.TabIndex = 93
        '
        'EstoqueLabel
        '
        Me.EstoqueLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.EstoqueLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EstoqueLabel.Location = New System.Drawing.Point(604, 76)
        Me.EstoqueLabel.Name = "EstoqueLabel"
        Me.EstoqueLabel.Size = New System.Drawing.Size(156, 19)
        Me.EstoqueLabel.TabIndex = 94
        Me.EstoqueLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'EstLabel
        '
        Me.EstLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EstLabel.ForeColor = System.Drawing.Color.Black
        Me.EstLabel.Location = New System.Drawing.Point(502, 77)
        Me.EstLabel.Name = "EstLabel"
        Me.EstLabel.Size = New System.Drawing.Size(96, 20)
        Me.EstLabel.TabIndex = 95
        Me.EstLabel.Text = "Estoque Atual"
        '
        'Label25
        '
        Me.Label25.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.Color.Black
        Me.Label25.Location = New System.Drawing.Point(526, 59)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(72, 20)
        Me.Label25.TabIndex = 96
        Me.Label25.Text = "Atributo 2"
        '
        'Label26
        '
        Me.Label26.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.ForeColor = System.Drawing.Color.Black
        Me.Label26.Location = New System.Drawing.Point(210, 101)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(92, 20)
        Me.Label26.TabIndex = 97
        Me.Label26.Text = "Quantidade"
        '
        'MinLabel
        '
        Me.MinLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinLabel.ForeColor = System.Drawing.Color.Black
        Me.MinLabel.Location = New System.Drawing.Point(413, 101)
        Me.MinLabel.Name = "MinLabel"
        Me.MinLabel.Size = New System.Drawing.Size(60, 20)
        Me.MinLabel.TabIndex = 99
        Me.MinLabel.Text = "Mínimo"
        '
        'DemLabel
        '
        Me.DemLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DemLabel.ForeColor = System.Drawing.Color.Black
        Me.DemLabel.Location = New System.Drawing.Point(591, 101)
        Me.DemLabel.Name = "DemLabel"
        Me.DemLabel.Size = New System.Drawing.Size(73, 20)
        Me.DemLabel.TabIndex = 101
        Me.DemLabel.Text = "Demanda"
        '
        'EstDemCheckBox
        '
        Me.EstDemCheckBox.AutoSize = True
        Me.EstDemCheckBox.Enabled = False
        Me.EstDemCheckBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EstDemCheckBox.Location = New System.Drawing.Point(3, 2)
        Me.EstDemCheckBox.Name = "EstDemCheckBox"
        Me.EstDemCheckBox.Size = New System.Drawing.Size(129, 19)
        Me.EstDemCheckBox.TabIndex = 0
        Me.EstDemCheckBox.Text = "Estoque/D&emanda"
        Me.EstDemCheckBox.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.VencCheckBox)
        Me.Panel1.Controls.Add(Me.EstDemCheckBox)
        Me.Panel1.Location = New System.Drawing.Point(479, 129)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(281, 28)
        Me.Panel1.TabIndex = 9
        '
        'VencCheckBox
        '
        Me.VencCheckBox.AutoSize = True
        Me.VencCheckBox.Enabled = False
        Me.VencCheckBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VencCheckBox.Location = New System.Drawing.Point(150, 3)
        Me.VencCheckBox.Name = "VencCheckBox"
        Me.VencCheckBox.Size = New System.Drawing.Size(128, 19)
        Me.VencCheckBox.TabIndex = 1
        Me.VencCheckBox.Text = "&Vencimento (Mês)"
        Me.VencCheckBox.UseVisualStyleBackColor = True
        '
        'Label32
        '
        Me.Label32.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label32.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label32.Location = New System.Drawing.Point(7, 168)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(771, 2)
        Me.Label32.TabIndex = 107
        '
        'TotInfLabel
        '
        Me.TotInfLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TotInfLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TotInfLabel.ForeColor = System.Drawing.Color.Black
        Me.TotInfLabel.Location = New System.Drawing.Point(5, 521)
        Me.TotInfLabel.Name = "TotInfLabel"
        Me.TotInfLabel.Size = New System.Drawing.Size(147, 20)
        Me.TotInfLabel.TabIndex = 108
        Me.TotInfLabel.Text = "Total  Informado"
        '
        'VlrInformadoLabel
        '
        Me.VlrInformadoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.VlrInformadoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VlrInformadoLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VlrInformadoLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.VlrInformadoLabel.Location = New System.Drawing.Point(140, 515)
        Me.VlrInformadoLabel.Name = "VlrInformadoLabel"
        Me.VlrInformadoLabel.Size = New System.Drawing.Size(123, 31)
        Me.VlrInformadoLabel.TabIndex = 109
        Me.VlrInformadoLabel.Text = "0,00"
        Me.VlrInformadoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TotCatLabel
        '
        Me.TotCatLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TotCatLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TotCatLabel.ForeColor = System.Drawing.Color.Black
        Me.TotCatLabel.Location = New System.Drawing.Point(501, 521)
        Me.TotCatLabel.Name = "TotCatLabel"
        Me.TotCatLabel.Size = New System.Drawing.Size(151, 20)
        Me.TotCatLabel.TabIndex = 111
        Me.TotCatLabel.Text = "Total  do Catálogo"
        Me.TotCatLabel.Visible = False
        '
        'QtdTextBox
        '
        Me.QtdTextBox.Enabled = False
        Me.QtdTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.QtdTextBox.Location = New System.Drawing.Point(306, 98)
        Me.QtdTextBox.Name = "QtdTextBox"
        Me.QtdTextBox.Size = New System.Drawing.Size(82, 22)
        Me.QtdTextBox.TabIndex = 6
        Me.QtdTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'MinTextBox
        '
        Me.MinTextBox.Enabled = False
        Me.MinTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.MinTextBox.Location = New System.Drawing.Point(479, 98)
        Me.MinTextBox.Name = "MinTextBox"
        Me.MinTextBox.Size = New System.Drawing.Size(90, 22)
        Me.MinTextBox.TabIndex = 7
        Me.MinTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DemTextBox
        '
        Me.DemTextBox.Enabled = False
        Me.DemTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.DemTextBox.Location = New System.Drawing.Point(667, 98)
        Me.DemTextBox.Name = "DemTextBox"
        Me.DemTextBox.Size = New System.Drawing.Size(90, 22)
        Me.DemTextBox.TabIndex = 8
        Me.DemTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'VlrEstoqueLabel
        '
        Me.VlrEstoqueLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VlrEstoqueLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VlrEstoqueLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VlrEstoqueLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.VlrEstoqueLabel.Location = New System.Drawing.Point(648, 515)
        Me.VlrEstoqueLabel.Name = "VlrEstoqueLabel"
        Me.VlrEstoqueLabel.Size = New System.Drawing.Size(122, 31)
        Me.VlrEstoqueLabel.TabIndex = 116
        Me.VlrEstoqueLabel.Text = "0,00"
        Me.VlrEstoqueLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.VlrEstoqueLabel.Visible = False
        '
        'CatalogoTextBox
        '
        Me.CatalogoTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.CatalogoTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.CatalogoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.CatalogoTextBox.FormattingEnabled = True
        Me.CatalogoTextBox.Location = New System.Drawing.Point(109, 21)
        Me.CatalogoTextBox.Name = "CatalogoTextBox"
        Me.CatalogoTextBox.Size = New System.Drawing.Size(72, 24)
        Me.CatalogoTextBox.TabIndex = 0
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.Black
        Me.Label12.Location = New System.Drawing.Point(16, 54)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(107, 20)
        Me.Label12.TabIndex = 119
        Me.Label12.Text = "No. Página"
        '
        'PaginaComboBox
        '
        Me.PaginaComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.PaginaComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.PaginaComboBox.Enabled = False
        Me.PaginaComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.PaginaComboBox.FormattingEnabled = True
        Me.PaginaComboBox.Location = New System.Drawing.Point(109, 51)
        Me.PaginaComboBox.Name = "PaginaComboBox"
        Me.PaginaComboBox.Size = New System.Drawing.Size(72, 24)
        Me.PaginaComboBox.TabIndex = 1
        '
        'CodProdutoTextBox
        '
        Me.CodProdutoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CodProdutoTextBox.Enabled = False
        Me.CodProdutoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.CodProdutoTextBox.Location = New System.Drawing.Point(306, 16)
        Me.CodProdutoTextBox.MaxLength = 30
        Me.CodProdutoTextBox.Name = "CodProdutoTextBox"
        Me.CodProdutoTextBox.Size = New System.Drawing.Size(219, 22)
        Me.CodProdutoTextBox.TabIndex = 5
        '
        'CodProdutoLabel
        '
        Me.CodProdutoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CodProdutoLabel.ForeColor = System.Drawing.Color.Black
        Me.CodProdutoLabel.Location = New System.Drawing.Point(210, 19)
        Me.CodProdutoLabel.Name = "CodProdutoLabel"
        Me.CodProdutoLabel.Size = New System.Drawing.Size(90, 20)
        Me.CodProdutoLabel.TabIndex = 123
        Me.CodProdutoLabel.Text = "Código"
        '
        'AtalhoLabel
        '
        Me.AtalhoLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AtalhoLabel.ForeColor = System.Drawing.Color.Black
        Me.AtalhoLabel.Location = New System.Drawing.Point(717, 18)
        Me.AtalhoLabel.Name = "AtalhoLabel"
        Me.AtalhoLabel.Size = New System.Drawing.Size(46, 20)
        Me.AtalhoLabel.TabIndex = 124
        Me.AtalhoLabel.Text = "Alt+P"
        '
        'TimerBkp
        '
        Me.TimerBkp.Interval = 10000
        '
        'VlrDiferencaLabel
        '
        Me.VlrDiferencaLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VlrDiferencaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VlrDiferencaLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VlrDiferencaLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.VlrDiferencaLabel.Location = New System.Drawing.Point(372, 515)
        Me.VlrDiferencaLabel.Name = "VlrDiferencaLabel"
        Me.VlrDiferencaLabel.Size = New System.Drawing.Size(123, 31)
        Me.VlrDiferencaLabel.TabIndex = 128
        Me.VlrDiferencaLabel.Text = "0,00"
        Me.VlrDiferencaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.VlrDiferencaLabel.Visible = False
        '
        'DifLabel
        '
        Me.DifLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DifLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DifLabel.ForeColor = System.Drawing.Color.Black
        Me.DifLabel.Location = New System.Drawing.Point(294, 521)
        Me.DifLabel.Name = "DifLabel"
        Me.DifLabel.Size = New System.Drawing.Size(86, 20)
        Me.DifLabel.TabIndex = 127
        Me.DifLabel.Text = "Total  Dif."
        Me.DifLabel.Visible = False
        '
        'ExcluirButton
        '
        Me.ExcluirButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ExcluirButton.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.ExcluirButton.Image = CType(resources.GetObject("ExcluirButton.Image"), System.Drawing.Image)
        Me.ExcluirButton.Location = New System.Drawing.Point(140, 82)
        Me.ExcluirButton.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.ExcluirButton.Name = "ExcluirButton"
        Me.ExcluirButton.Size = New System.Drawing.Size(41, 28)
        Me.ExcluirButton.TabIndex = 2
        Me.ExcluirButton.UseVisualStyleBackColor = True
        Me.ExcluirButton.Visible = False
        '
        'MsgLabel
        '
        Me.MsgLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MsgLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.MsgLabel.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MsgLabel.ForeColor = System.Drawing.Color.Red
        Me.MsgLabel.Location = New System.Drawing.Point(14, 173)
        Me.MsgLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.MsgLabel.Name = "MsgLabel"
        Me.MsgLabel.Size = New System.Drawing.Size(755, 44)
        Me.MsgLabel.TabIndex = 131
        Me.MsgLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.MsgLabel.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 5000
        '
        'FormInv001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.ControlBox = False
        Me.Controls.Add(Me.MsgLabel)
        Me.Controls.Add(Me.ExcluirButton)
        Me.Controls.Add(Me.VlrDiferencaLabel)
        Me.Controls.Add(Me.DifLabel)
        Me.Controls.Add(Me.AtalhoLabel)
        Me.Controls.Add(Me.CodProdutoTextBox)
        Me.Controls.Add(Me.PaginaComboBox)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.CatalogoTextBox)
        Me.Controls.Add(Me.VlrEstoqueLabel)
        Me.Controls.Add(Me.DemTextBox)
        Me.Controls.Add(Me.MinTextBox)
        Me.Controls.Add(Me.QtdTextBox)
        Me.Controls.Add(Me.VlrInformadoLabel)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.DemLabel)
        Me.Controls.Add(Me.MinLabel)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.ProdutoLabel)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.EstLabel)
        Me.Controls.Add(Me.EstoqueLabel)
        Me.Controls.Add(Me.Atributo2Label)
        Me.Controls.Add(Me.EnderecoLabel)
        Me.Controls.Add(Me.Atributo1Label)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.F12ConfirmaButton)
        Me.Controls.Add(Me.F9SairButton)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.ProdutoDataGridView)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.CodProdutoLabel)
        Me.Controls.Add(Me.TotInfLabel)
        Me.Controls.Add(Me.TotCatLabel)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "FormInv001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Inventário de Produto(s)"
        CType(Me.ProdutoDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


End Class
