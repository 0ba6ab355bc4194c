Partial Class FormMovimentacao
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMovimentacao))
        Me.txt_Operacao = New System.Windows.Forms.TextBox()
        Me.label2 = New System.Windows.Forms.Label()
        Me.label1 = New System.Windows.Forms.Label()
        Me.cb_Receita = New System.Windows.Forms.ComboBox()
        Me.txt_Prescritor = New System.Windows.Forms.TextBox()
        Me.txt_Especialidade = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txt_NroMovimentacao = New System.Windows.Forms.TextBox()
        Me.txt_DscMovimentacao = New System.Windows.Forms.TextBox()
        Me.txt_Produto = New System.Windows.Forms.TextBox()
        Me.txt_Codigo = New System.Windows.Forms.TextBox()
        Me.txt_Notificacao = New System.Windows.Forms.TextBox()
        Me.label26 = New System.Windows.Forms.Label()
        Me.txt_DigCR = New System.Windows.Forms.TextBox()
        Me.txt_QtdReceita = New System.Windows.Forms.TextBox()
        Me.label24 = New System.Windows.Forms.Label()
        Me.label23 = New System.Windows.Forms.Label()
        Me.label20 = New System.Windows.Forms.Label()
        Me.label19 = New System.Windows.Forms.Label()
        Me.txt_NF = New System.Windows.Forms.TextBox()
        Me.txt_Fornecedor = New System.Windows.Forms.TextBox()
        Me.txt_CR = New System.Windows.Forms.TextBox()
        Me.txt_Observacao = New System.Windows.Forms.TextBox()
        Me.label11 = New System.Windows.Forms.Label()
        Me.label10 = New System.Windows.Forms.Label()
        Me.label9 = New System.Windows.Forms.Label()
        Me.label8 = New System.Windows.Forms.Label()
        Me.label7 = New System.Windows.Forms.Label()
        Me.label14 = New System.Windows.Forms.Label()
        Me.label5 = New System.Windows.Forms.Label()
        Me.cb_Uso = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.label4 = New System.Windows.Forms.Label()
        Me.cb_Sexo = New System.Windows.Forms.ComboBox()
        Me.label31 = New System.Windows.Forms.Label()
        Me.txt_CID = New System.Windows.Forms.TextBox()
        Me.label15 = New System.Windows.Forms.Label()
        Me.label29 = New System.Windows.Forms.Label()
        Me.txt_Idade = New System.Windows.Forms.TextBox()
        Me.txt_Paciente = New System.Windows.Forms.TextBox()
        Me.label3 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txt_Telefone = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.txt_Cidade = New System.Windows.Forms.TextBox()
        Me.txt_Comprador = New System.Windows.Forms.TextBox()
        Me.txt_Bairro = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.txt_Cep = New System.Windows.Forms.TextBox()
        Me.txt_Endereco = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txt_NumEnd = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.cb_UF = New System.Windows.Forms.ComboBox()
        Me.label30 = New System.Windows.Forms.Label()
        Me.label12 = New System.Windows.Forms.Label()
        Me.label12313 = New System.Windows.Forms.Label()
        Me.cb_Orgao = New System.Windows.Forms.ComboBox()
        Me.txt_Doc = New System.Windows.Forms.TextBox()
        Me.label28 = New System.Windows.Forms.Label()
        Me.cb_Tipo = New System.Windows.Forms.ComboBox()
        Me.bt_F7 = New System.Windows.Forms.Button()
        Me.bt_F3 = New System.Windows.Forms.Button()
        Me.bt_F12 = New System.Windows.Forms.Button()
        Me.bt_F9 = New System.Windows.Forms.Button()
        Me.LV1 = New System.Windows.Forms.Label()
        Me.LV2 = New System.Windows.Forms.Label()
        Me.LH1 = New System.Windows.Forms.Label()
        Me.LH2 = New System.Windows.Forms.Label()
        Me.LH3 = New System.Windows.Forms.Label()
        Me.LH4 = New System.Windows.Forms.Label()
        Me.LH5 = New System.Windows.Forms.Label()
        Me.LH6 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.txt_Data = New System.Windows.Forms.MaskedTextBox()
        Me.label6 = New System.Windows.Forms.Label()
        Me.txt_QtdPedido = New System.Windows.Forms.TextBox()
        Me.txt_Lote = New System.Windows.Forms.TextBox()
        Me.label25 = New System.Windows.Forms.Label()
        Me.label13 = New System.Windows.Forms.Label()
        Me.txt_EstoqueIni = New System.Windows.Forms.TextBox()
        Me.label27 = New System.Windows.Forms.Label()
        Me.txt_DataRec = New System.Windows.Forms.MaskedTextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.FabricanteTextBox = New System.Windows.Forms.TextBox()
        Me.TextBoxCodMS = New System.Windows.Forms.TextBox()
        Me.LabelCodMS = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txt_Operacao
        '
        Me.txt_Operacao.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Operacao.Location = New System.Drawing.Point(328, 11)
        Me.txt_Operacao.Name = "txt_Operacao"
        Me.txt_Operacao.ReadOnly = True
        Me.txt_Operacao.Size = New System.Drawing.Size(221, 22)
        Me.txt_Operacao.TabIndex = 3
        Me.txt_Operacao.TabStop = False
        Me.txt_Operacao.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label2.Location = New System.Drawing.Point(268, 14)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(47, 16)
        Me.label2.TabIndex = 2
        Me.label2.Text = "Status"
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label1.Location = New System.Drawing.Point(23, 12)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(37, 16)
        Me.label1.TabIndex = 0
        Me.label1.Text = "Data"
        '
        'cb_Receita
        '
        Me.cb_Receita.BackColor = System.Drawing.SystemColors.Control
        Me.cb_Receita.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Receita.Enabled = False
        Me.cb_Receita.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cb_Receita.FormattingEnabled = True
        Me.cb_Receita.Location = New System.Drawing.Point(98, 179)
        Me.cb_Receita.Name = "cb_Receita"
        Me.cb_Receita.Size = New System.Drawing.Size(217, 24)
        Me.cb_Receita.TabIndex = 29
        '
        'txt_Prescritor
        '
        Me.txt_Prescritor.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_Prescritor.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Prescritor.Location = New System.Drawing.Point(98, 215)
        Me.txt_Prescritor.MaxLength = 100
        Me.txt_Prescritor.Name = "txt_Prescritor"
        Me.txt_Prescritor.Size = New System.Drawing.Size(701, 22)
        Me.txt_Prescritor.TabIndex = 36
        '
        'txt_Especialidade
        '
        Me.txt_Especialidade.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_Especialidade.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Especialidade.Location = New System.Drawing.Point(502, 251)
        Me.txt_Especialidade.MaxLength = 100
        Me.txt_Especialidade.Name = "txt_Especialidade"
        Me.txt_Especialidade.Size = New System.Drawing.Size(297, 22)
        Me.txt_Especialidade.TabIndex = 41
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(396, 253)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(97, 16)
        Me.Label17.TabIndex = 40
        Me.Label17.Text = "Especialidade"
        '
        'txt_NroMovimentacao
        '
        Me.txt_NroMovimentacao.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_NroMovimentacao.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NroMovimentacao.Location = New System.Drawing.Point(98, 89)
        Me.txt_NroMovimentacao.Name = "txt_NroMovimentacao"
        Me.txt_NroMovimentacao.ReadOnly = True
        Me.txt_NroMovimentacao.Size = New System.Drawing.Size(90, 22)
        Me.txt_NroMovimentacao.TabIndex = 13
        Me.txt_NroMovimentacao.TabStop = False
        '
        'txt_DscMovimentacao
        '
        Me.txt_DscMovimentacao.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DscMovimentacao.Location = New System.Drawing.Point(343, 87)
        Me.txt_DscMovimentacao.Name = "txt_DscMovimentacao"
        Me.txt_DscMovimentacao.ReadOnly = True
        Me.txt_DscMovimentacao.Size = New System.Drawing.Size(456, 22)
        Me.txt_DscMovimentacao.TabIndex = 15
        Me.txt_DscMovimentacao.TabStop = False
        Me.txt_DscMovimentacao.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_Produto
        '
        Me.txt_Produto.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_Produto.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Produto.Location = New System.Drawing.Point(343, 36)
        Me.txt_Produto.Name = "txt_Produto"
        Me.txt_Produto.ReadOnly = True
        Me.txt_Produto.Size = New System.Drawing.Size(456, 22)
        Me.txt_Produto.TabIndex = 7
        Me.txt_Produto.TabStop = False
        '
        'txt_Codigo
        '
        Me.txt_Codigo.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_Codigo.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Codigo.Location = New System.Drawing.Point(98, 36)
        Me.txt_Codigo.Name = "txt_Codigo"
        Me.txt_Codigo.ReadOnly = True
        Me.txt_Codigo.Size = New System.Drawing.Size(223, 22)
        Me.txt_Codigo.TabIndex = 5
        Me.txt_Codigo.TabStop = False
        '
        'txt_Notificacao
        '
        Me.txt_Notificacao.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_Notificacao.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Notificacao.Location = New System.Drawing.Point(664, 179)
        Me.txt_Notificacao.MaxLength = 50
        Me.txt_Notificacao.Name = "txt_Notificacao"
        Me.txt_Notificacao.Size = New System.Drawing.Size(135, 22)
        Me.txt_Notificacao.TabIndex = 34
        '
        'label26
        '
        Me.label26.AutoSize = True
        Me.label26.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label26.Location = New System.Drawing.Point(575, 182)
        Me.label26.Name = "label26"
        Me.label26.Size = New System.Drawing.Size(79, 16)
        Me.label26.TabIndex = 33
        Me.label26.Text = "Notificação"
        '
        'txt_DigCR
        '
        Me.txt_DigCR.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_DigCR.Enabled = False
        Me.txt_DigCR.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DigCR.Location = New System.Drawing.Point(225, 251)
        Me.txt_DigCR.MaxLength = 2
        Me.txt_DigCR.Name = "txt_DigCR"
        Me.txt_DigCR.ReadOnly = True
        Me.txt_DigCR.Size = New System.Drawing.Size(58, 22)
        Me.txt_DigCR.TabIndex = 39
        Me.txt_DigCR.TabStop = False
        '
        'txt_QtdReceita
        '
        Me.txt_QtdReceita.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_QtdReceita.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_QtdReceita.Location = New System.Drawing.Point(435, 179)
        Me.txt_QtdReceita.MaxLength = 16
        Me.txt_QtdReceita.Name = "txt_QtdReceita"
        Me.txt_QtdReceita.Size = New System.Drawing.Size(51, 22)
        Me.txt_QtdReceita.TabIndex = 32
        Me.txt_QtdReceita.TabStop = False
        Me.txt_QtdReceita.Text = "0"
        Me.txt_QtdReceita.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'label24
        '
        Me.label24.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.label24.AutoSize = True
        Me.label24.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label24.Location = New System.Drawing.Point(324, 182)
        Me.label24.Name = "label24"
        Me.label24.Size = New System.Drawing.Size(13, 19)
        Me.label24.TabIndex = 30
        Me.label24.Text = "/"
        Me.label24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'label23
        '
        Me.label23.AutoSize = True
        Me.label23.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label23.Location = New System.Drawing.Point(20, 182)
        Me.label23.Name = "label23"
        Me.label23.Size = New System.Drawing.Size(56, 16)
        Me.label23.TabIndex = 28
        Me.label23.Text = "Receita"
        '
        'label20
        '
        Me.label20.AutoSize = True
        Me.label20.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label20.Location = New System.Drawing.Point(226, 89)
        Me.label20.Name = "label20"
        Me.label20.Size = New System.Drawing.Size(101, 16)
        Me.label20.TabIndex = 14
        Me.label20.Text = "Movimentação"
        '
        'label19
        '
        Me.label19.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.label19.AutoSize = True
        Me.label19.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label19.Location = New System.Drawing.Point(324, 38)
        Me.label19.Name = "label19"
        Me.label19.Size = New System.Drawing.Size(13, 19)
        Me.label19.TabIndex = 6
        Me.label19.Text = "/"
        Me.label19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_NF
        '
        Me.txt_NF.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_NF.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NF.Location = New System.Drawing.Point(622, 115)
        Me.txt_NF.MaxLength = 50
        Me.txt_NF.Name = "txt_NF"
        Me.txt_NF.Size = New System.Drawing.Size(177, 22)
        Me.txt_NF.TabIndex = 19
        Me.txt_NF.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt_Fornecedor
        '
        Me.txt_Fornecedor.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_Fornecedor.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Fornecedor.Location = New System.Drawing.Point(98, 117)
        Me.txt_Fornecedor.MaxLength = 30
        Me.txt_Fornecedor.Name = "txt_Fornecedor"
        Me.txt_Fornecedor.Size = New System.Drawing.Size(376, 22)
        Me.txt_Fornecedor.TabIndex = 17
        '
        'txt_CR
        '
        Me.txt_CR.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_CR.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_CR.Location = New System.Drawing.Point(98, 251)
        Me.txt_CR.MaxLength = 19
        Me.txt_CR.Name = "txt_CR"
        Me.txt_CR.Size = New System.Drawing.Size(123, 22)
        Me.txt_CR.TabIndex = 38
        '
        'txt_Observacao
        '
        Me.txt_Observacao.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_Observacao.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Observacao.Location = New System.Drawing.Point(98, 283)
        Me.txt_Observacao.MaxLength = 100
        Me.txt_Observacao.Name = "txt_Observacao"
        Me.txt_Observacao.Size = New System.Drawing.Size(701, 22)
        Me.txt_Observacao.TabIndex = 43
        '
        'label11
        '
        Me.label11.AutoSize = True
        Me.label11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label11.Location = New System.Drawing.Point(532, 117)
        Me.label11.Name = "label11"
        Me.label11.Size = New System.Drawing.Size(78, 16)
        Me.label11.TabIndex = 18
        Me.label11.Text = "Nota Fiscal"
        '
        'label10
        '
        Me.label10.AutoSize = True
        Me.label10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label10.Location = New System.Drawing.Point(4, 118)
        Me.label10.Name = "label10"
        Me.label10.Size = New System.Drawing.Size(81, 16)
        Me.label10.TabIndex = 16
        Me.label10.Text = "Fornecedor"
        '
        'label9
        '
        Me.label9.AutoSize = True
        Me.label9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label9.Location = New System.Drawing.Point(24, 253)
        Me.label9.Name = "label9"
        Me.label9.Size = New System.Drawing.Size(68, 16)
        Me.label9.TabIndex = 37
        Me.label9.Text = "N.º do CR"
        '
        'label8
        '
        Me.label8.AutoSize = True
        Me.label8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label8.Location = New System.Drawing.Point(19, 221)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(69, 16)
        Me.label8.TabIndex = 35
        Me.label8.Text = "Prescritor"
        '
        'label7
        '
        Me.label7.AutoSize = True
        Me.label7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label7.Location = New System.Drawing.Point(23, 89)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(58, 16)
        Me.label7.TabIndex = 12
        Me.label7.Text = "Número"
        '
        'label14
        '
        Me.label14.AutoSize = True
        Me.label14.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label14.Location = New System.Drawing.Point(9, 286)
        Me.label14.Name = "label14"
        Me.label14.Size = New System.Drawing.Size(83, 16)
        Me.label14.TabIndex = 42
        Me.label14.Text = "Observação"
        '
        'label5
        '
        Me.label5.AutoSize = True
        Me.label5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label5.Location = New System.Drawing.Point(18, 38)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(58, 16)
        Me.label5.TabIndex = 4
        Me.label5.Text = "Produto"
        '
        'cb_Uso
        '
        Me.cb_Uso.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Uso.Font = New System.Drawing.Font("Arial", 9.7!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cb_Uso.FormattingEnabled = True
        Me.cb_Uso.Items.AddRange(New Object() {"SIM", "NÃO"})
        Me.cb_Uso.Location = New System.Drawing.Point(395, 478)
        Me.cb_Uso.Name = "cb_Uso"
        Me.cb_Uso.Size = New System.Drawing.Size(122, 24)
        Me.cb_Uso.TabIndex = 75
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(272, 482)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(109, 16)
        Me.Label16.TabIndex = 74
        Me.Label16.Text = "Uso Prolongado"
        '
        'label4
        '
        Me.label4.AutoSize = True
        Me.label4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label4.Location = New System.Drawing.Point(16, 451)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(64, 16)
        Me.label4.TabIndex = 67
        Me.label4.Text = "Paciente"
        '
        'cb_Sexo
        '
        Me.cb_Sexo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Sexo.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cb_Sexo.FormattingEnabled = True
        Me.cb_Sexo.ItemHeight = 16
        Me.cb_Sexo.Items.AddRange(New Object() {"", "MASCULINO", "FEMININO"})
        Me.cb_Sexo.Location = New System.Drawing.Point(644, 448)
        Me.cb_Sexo.Name = "cb_Sexo"
        Me.cb_Sexo.Size = New System.Drawing.Size(155, 24)
        Me.cb_Sexo.TabIndex = 70
        '
        'label31
        '
        Me.label31.AutoSize = True
        Me.label31.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label31.Location = New System.Drawing.Point(569, 451)
        Me.label31.Name = "label31"
        Me.label31.Size = New System.Drawing.Size(41, 16)
        Me.label31.TabIndex = 69
        Me.label31.Text = "Sexo"
        '
        'txt_CID
        '
        Me.txt_CID.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_CID.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_CID.Location = New System.Drawing.Point(660, 481)
        Me.txt_CID.MaxLength = 4
        Me.txt_CID.Name = "txt_CID"
        Me.txt_CID.Size = New System.Drawing.Size(139, 22)
        Me.txt_CID.TabIndex = 77
        '
        'label15
        '
        Me.label15.AutoSize = True
        Me.label15.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label15.Location = New System.Drawing.Point(157, 480)
        Me.label15.Name = "label15"
        Me.label15.Size = New System.Drawing.Size(39, 16)
        Me.label15.TabIndex = 73
        Me.label15.Text = "Anos"
        '
        'label29
        '
        Me.label29.AutoSize = True
        Me.label29.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label29.Location = New System.Drawing.Point(580, 484)
        Me.label29.Name = "label29"
        Me.label29.Size = New System.Drawing.Size(30, 16)
        Me.label29.TabIndex = 76
        Me.label29.Text = "CID"
        '
        'txt_Idade
        '
        Me.txt_Idade.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_Idade.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Idade.Location = New System.Drawing.Point(98, 478)
        Me.txt_Idade.MaxLength = 4
        Me.txt_Idade.Name = "txt_Idade"
        Me.txt_Idade.Size = New System.Drawing.Size(53, 22)
        Me.txt_Idade.TabIndex = 72
        Me.txt_Idade.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt_Paciente
        '
        Me.txt_Paciente.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_Paciente.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Paciente.Location = New System.Drawing.Point(98, 448)
        Me.txt_Paciente.MaxLength = 50
        Me.txt_Paciente.Name = "txt_Paciente"
        Me.txt_Paciente.Size = New System.Drawing.Size(381, 22)
        Me.txt_Paciente.TabIndex = 68
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label3.Location = New System.Drawing.Point(32, 484)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(44, 16)
        Me.label3.TabIndex = 71
        Me.label3.Text = "Idade"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(6, 323)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(79, 16)
        Me.Label18.TabIndex = 44
        Me.Label18.Text = "Comprador"
        '
        'txt_Telefone
        '
        Me.txt_Telefone.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_Telefone.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Telefone.Location = New System.Drawing.Point(622, 323)
        Me.txt_Telefone.MaxLength = 13
        Me.txt_Telefone.Name = "txt_Telefone"
        Me.txt_Telefone.Size = New System.Drawing.Size(177, 22)
        Me.txt_Telefone.TabIndex = 47
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.Location = New System.Drawing.Point(20, 383)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(57, 16)
        Me.Label34.TabIndex = 54
        Me.Label34.Text = "Cidade "
        '
        'txt_Cidade
        '
        Me.txt_Cidade.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_Cidade.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Cidade.Location = New System.Drawing.Point(98, 380)
        Me.txt_Cidade.MaxLength = 25
        Me.txt_Cidade.Name = "txt_Cidade"
        Me.txt_Cidade.Size = New System.Drawing.Size(247, 22)
        Me.txt_Cidade.TabIndex = 55
        '
        'txt_Comprador
        '
        Me.txt_Comprador.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_Comprador.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Comprador.Location = New System.Drawing.Point(98, 321)
        Me.txt_Comprador.MaxLength = 100
        Me.txt_Comprador.Name = "txt_Comprador"
        Me.txt_Comprador.Size = New System.Drawing.Size(373, 22)
        Me.txt_Comprador.TabIndex = 45
        '
        'txt_Bairro
        '
        Me.txt_Bairro.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_Bairro.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Bairro.Location = New System.Drawing.Point(622, 351)
        Me.txt_Bairro.MaxLength = 25
        Me.txt_Bairro.Name = "txt_Bairro"
        Me.txt_Bairro.Size = New System.Drawing.Size(177, 22)
        Me.txt_Bairro.TabIndex = 53
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(377, 383)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(34, 16)
        Me.Label33.TabIndex = 56
        Me.Label33.Text = "CEP"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(563, 351)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(51, 16)
        Me.Label32.TabIndex = 52
        Me.Label32.Text = "Bairro "
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.Location = New System.Drawing.Point(547, 323)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(63, 16)
        Me.Label35.TabIndex = 46
        Me.Label35.Text = "Telefone"
        '
        'txt_Cep
        '
        Me.txt_Cep.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_Cep.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Cep.Location = New System.Drawing.Point(420, 380)
        Me.txt_Cep.MaxLength = 8
        Me.txt_Cep.Name = "txt_Cep"
        Me.txt_Cep.Size = New System.Drawing.Size(127, 22)
        Me.txt_Cep.TabIndex = 57
        '
        'txt_Endereco
        '
        Me.txt_Endereco.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_Endereco.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Endereco.Location = New System.Drawing.Point(98, 351)
        Me.txt_Endereco.MaxLength = 25
        Me.txt_Endereco.Name = "txt_Endereco"
        Me.txt_Endereco.Size = New System.Drawing.Size(282, 22)
        Me.txt_Endereco.TabIndex = 49
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(12, 353)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(68, 16)
        Me.Label22.TabIndex = 48
        Me.Label22.Text = "Endereço"
        '
        'txt_NumEnd
        '
        Me.txt_NumEnd.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_NumEnd.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NumEnd.Location = New System.Drawing.Point(420, 351)
        Me.txt_NumEnd.MaxLength = 5
        Me.txt_NumEnd.Name = "txt_NumEnd"
        Me.txt_NumEnd.Size = New System.Drawing.Size(51, 22)
        Me.txt_NumEnd.TabIndex = 51
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(389, 353)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(22, 16)
        Me.Label21.TabIndex = 50
        Me.Label21.Text = "Nº"
        '
        'cb_UF
        '
        Me.cb_UF.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_UF.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cb_UF.FormattingEnabled = True
        Me.cb_UF.ItemHeight = 16
        Me.cb_UF.Location = New System.Drawing.Point(622, 380)
        Me.cb_UF.Name = "cb_UF"
        Me.cb_UF.Size = New System.Drawing.Size(177, 24)
        Me.cb_UF.TabIndex = 59
        '
        'label30
        '
        Me.label30.AutoSize = True
        Me.label30.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label30.Location = New System.Drawing.Point(585, 383)
        Me.label30.Name = "label30"
        Me.label30.Size = New System.Drawing.Size(25, 16)
        Me.label30.TabIndex = 58
        Me.label30.Text = "UF"
        '
        'label12
        '
        Me.label12.AutoSize = True
        Me.label12.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label12.Location = New System.Drawing.Point(6, 413)
        Me.label12.Name = "label12"
        Me.label12.Size = New System.Drawing.Size(80, 16)
        Me.label12.TabIndex = 60
        Me.label12.Text = "Documento"
        '
        'label12313
        '
        Me.label12313.AutoSize = True
        Me.label12313.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label12313.Location = New System.Drawing.Point(563, 413)
        Me.label12313.Name = "label12313"
        Me.label12313.Size = New System.Drawing.Size(47, 16)
        Me.label12313.TabIndex = 64
        Me.label12313.Text = "Orgão"
        '
        'cb_Orgao
        '
        Me.cb_Orgao.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Orgao.DropDownWidth = 235
        Me.cb_Orgao.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cb_Orgao.FormattingEnabled = True
        Me.cb_Orgao.ItemHeight = 16
        Me.cb_Orgao.Location = New System.Drawing.Point(622, 410)
        Me.cb_Orgao.Name = "cb_Orgao"
        Me.cb_Orgao.Size = New System.Drawing.Size(177, 24)
        Me.cb_Orgao.TabIndex = 65
        '
        'txt_Doc
        '
        Me.txt_Doc.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_Doc.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Doc.Location = New System.Drawing.Point(98, 410)
        Me.txt_Doc.MaxLength = 50
        Me.txt_Doc.Name = "txt_Doc"
        Me.txt_Doc.Size = New System.Drawing.Size(190, 22)
        Me.txt_Doc.TabIndex = 61
        '
        'label28
        '
        Me.label28.AutoSize = True
        Me.label28.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label28.Location = New System.Drawing.Point(375, 413)
        Me.label28.Name = "label28"
        Me.label28.Size = New System.Drawing.Size(36, 16)
        Me.label28.TabIndex = 62
        Me.label28.Text = "Tipo"
        '
        'cb_Tipo
        '
        Me.cb_Tipo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Tipo.DropDownWidth = 150
        Me.cb_Tipo.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cb_Tipo.FormattingEnabled = True
        Me.cb_Tipo.ItemHeight = 16
        Me.cb_Tipo.Location = New System.Drawing.Point(422, 410)
        Me.cb_Tipo.Name = "cb_Tipo"
        Me.cb_Tipo.Size = New System.Drawing.Size(125, 24)
        Me.cb_Tipo.TabIndex = 63
        '
        'bt_F7
        '
        Me.bt_F7.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.bt_F7.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.bt_F7.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.bt_F7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.bt_F7.Image = CType(resources.GetObject("bt_F7.Image"), System.Drawing.Image)
        Me.bt_F7.Location = New System.Drawing.Point(332, 519)
        Me.bt_F7.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.bt_F7.Name = "bt_F7"
        Me.bt_F7.Size = New System.Drawing.Size(65, 40)
        Me.bt_F7.TabIndex = 79
        Me.bt_F7.Text = "F7"
        Me.bt_F7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_F7.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.bt_F7.UseVisualStyleBackColor = True
        '
        'bt_F3
        '
        Me.bt_F3.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.bt_F3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.bt_F3.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.bt_F3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.bt_F3.Image = CType(resources.GetObject("bt_F3.Image"), System.Drawing.Image)
        Me.bt_F3.Location = New System.Drawing.Point(243, 520)
        Me.bt_F3.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.bt_F3.Name = "bt_F3"
        Me.bt_F3.Size = New System.Drawing.Size(65, 40)
        Me.bt_F3.TabIndex = 78
        Me.bt_F3.Text = "F3"
        Me.bt_F3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_F3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.bt_F3.UseVisualStyleBackColor = True
        '
        'bt_F12
        '
        Me.bt_F12.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.bt_F12.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bt_F12.Image = CType(resources.GetObject("bt_F12.Image"), System.Drawing.Image)
        Me.bt_F12.Location = New System.Drawing.Point(501, 519)
        Me.bt_F12.Name = "bt_F12"
        Me.bt_F12.Size = New System.Drawing.Size(65, 40)
        Me.bt_F12.TabIndex = 81
        Me.bt_F12.Text = " F12"
        Me.bt_F12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_F12.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.bt_F12.UseVisualStyleBackColor = True
        '
        'bt_F9
        '
        Me.bt_F9.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.bt_F9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bt_F9.Image = CType(resources.GetObject("bt_F9.Image"), System.Drawing.Image)
        Me.bt_F9.Location = New System.Drawing.Point(420, 519)
        Me.bt_F9.Name = "bt_F9"
        Me.bt_F9.Size = New System.Drawing.Size(65, 40)
        Me.bt_F9.TabIndex = 80
        Me.bt_F9.Text = "F9"
        Me.bt_F9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_F9.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.bt_F9.UseVisualStyleBackColor = True
        '
        'LV1
        '
        Me.LV1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LV1.Location = New System.Drawing.Point(3, 5)
        Me.LV1.Name = "LV1"
        Me.LV1.Size = New System.Drawing.Size(1, 560)
        Me.LV1.TabIndex = 75
        '
        'LV2
        '
        Me.LV2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LV2.Location = New System.Drawing.Point(808, 5)
        Me.LV2.Name = "LV2"
        Me.LV2.Size = New System.Drawing.Size(2, 560)
        Me.LV2.TabIndex = 86
        '
        'LH1
        '
        Me.LH1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LH1.Location = New System.Drawing.Point(2, 5)
        Me.LH1.Name = "LH1"
        Me.LH1.Size = New System.Drawing.Size(808, 1)
        Me.LH1.TabIndex = 87
        '
        'LH2
        '
        Me.LH2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LH2.Location = New System.Drawing.Point(3, 170)
        Me.LH2.Name = "LH2"
        Me.LH2.Size = New System.Drawing.Size(806, 1)
        Me.LH2.TabIndex = 85
        '
        'LH3
        '
        Me.LH3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LH3.Location = New System.Drawing.Point(2, 208)
        Me.LH3.Name = "LH3"
        Me.LH3.Size = New System.Drawing.Size(808, 1)
        Me.LH3.TabIndex = 84
        '
        'LH4
        '
        Me.LH4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LH4.Location = New System.Drawing.Point(2, 313)
        Me.LH4.Name = "LH4"
        Me.LH4.Size = New System.Drawing.Size(810, 1)
        Me.LH4.TabIndex = 83
        '
        'LH5
        '
        Me.LH5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LH5.Location = New System.Drawing.Point(0, 440)
        Me.LH5.Name = "LH5"
        Me.LH5.Size = New System.Drawing.Size(810, 1)
        Me.LH5.TabIndex = 66
        '
        'LH6
        '
        Me.LH6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LH6.Location = New System.Drawing.Point(2, 511)
        Me.LH6.Name = "LH6"
        Me.LH6.Size = New System.Drawing.Size(810, 1)
        Me.LH6.TabIndex = 82
        '
        'Label36
        '
        Me.Label36.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label36.Location = New System.Drawing.Point(2, 565)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(810, 1)
        Me.Label36.TabIndex = 88
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.Location = New System.Drawing.Point(343, 182)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(86, 16)
        Me.Label37.TabIndex = 31
        Me.Label37.Text = "Qtd. Receita"
        '
        'txt_Data
        '
        Me.txt_Data.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Data.Location = New System.Drawing.Point(98, 11)
        Me.txt_Data.Mask = "00/00/0000"
        Me.txt_Data.Name = "txt_Data"
        Me.txt_Data.Size = New System.Drawing.Size(82, 22)
        Me.txt_Data.TabIndex = 1
        Me.txt_Data.ValidatingType = GetType(Date)
        '
        'label6
        '
        Me.label6.AutoSize = True
        Me.label6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label6.Location = New System.Drawing.Point(654, 147)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(83, 16)
        Me.label6.TabIndex = 26
        Me.label6.Text = "Qtd. Pedido"
        '
        'txt_QtdPedido
        '
        Me.txt_QtdPedido.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_QtdPedido.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_QtdPedido.ForeColor = System.Drawing.Color.Red
        Me.txt_QtdPedido.Location = New System.Drawing.Point(744, 144)
        Me.txt_QtdPedido.Name = "txt_QtdPedido"
        Me.txt_QtdPedido.ReadOnly = True
        Me.txt_QtdPedido.Size = New System.Drawing.Size(55, 22)
        Me.txt_QtdPedido.TabIndex = 27
        Me.txt_QtdPedido.TabStop = False
        Me.txt_QtdPedido.Text = "0"
        Me.txt_QtdPedido.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt_Lote
        '
        Me.txt_Lote.Enabled = False
        Me.txt_Lote.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Lote.Location = New System.Drawing.Point(98, 144)
        Me.txt_Lote.MaxLength = 13
        Me.txt_Lote.Name = "txt_Lote"
        Me.txt_Lote.Size = New System.Drawing.Size(139, 22)
        Me.txt_Lote.TabIndex = 21
        '
        'label25
        '
        Me.label25.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.label25.AutoSize = True
        Me.label25.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label25.Location = New System.Drawing.Point(40, 147)
        Me.label25.Name = "label25"
        Me.label25.Size = New System.Drawing.Size(36, 16)
        Me.label25.TabIndex = 20
        Me.label25.Text = "Lote"
        Me.label25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'label13
        '
        Me.label13.AutoSize = True
        Me.label13.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label13.Location = New System.Drawing.Point(269, 147)
        Me.label13.Name = "label13"
        Me.label13.Size = New System.Drawing.Size(101, 16)
        Me.label13.TabIndex = 22
        Me.label13.Text = "Estoque Inicial"
        '
        'txt_EstoqueIni
        '
        Me.txt_EstoqueIni.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_EstoqueIni.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_EstoqueIni.Location = New System.Drawing.Point(376, 145)
        Me.txt_EstoqueIni.MaxLength = 30
        Me.txt_EstoqueIni.Name = "txt_EstoqueIni"
        Me.txt_EstoqueIni.Size = New System.Drawing.Size(92, 22)
        Me.txt_EstoqueIni.TabIndex = 23
        Me.txt_EstoqueIni.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'label27
        '
        Me.label27.AutoSize = True
        Me.label27.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label27.Location = New System.Drawing.Point(474, 147)
        Me.label27.Name = "label27"
        Me.label27.Size = New System.Drawing.Size(37, 16)
        Me.label27.TabIndex = 24
        Me.label27.Text = "Data"
        '
        'txt_DataRec
        '
        Me.txt_DataRec.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DataRec.Location = New System.Drawing.Point(517, 145)
        Me.txt_DataRec.Mask = "00/00/0000"
        Me.txt_DataRec.Name = "txt_DataRec"
        Me.txt_DataRec.Size = New System.Drawing.Size(93, 22)
        Me.txt_DataRec.TabIndex = 25
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.Location = New System.Drawing.Point(11, 64)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(76, 16)
        Me.Label38.TabIndex = 8
        Me.Label38.Text = "Fabricante"
        '
        'FabricanteTextBox
        '
        Me.FabricanteTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.FabricanteTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FabricanteTextBox.Location = New System.Drawing.Point(98, 62)
        Me.FabricanteTextBox.Name = "FabricanteTextBox"
        Me.FabricanteTextBox.ReadOnly = True
        Me.FabricanteTextBox.Size = New System.Drawing.Size(402, 22)
        Me.FabricanteTextBox.TabIndex = 9
        Me.FabricanteTextBox.TabStop = False
        '
        'TextBoxCodMS
        '
        Me.TextBoxCodMS.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxCodMS.Location = New System.Drawing.Point(578, 62)
        Me.TextBoxCodMS.Name = "TextBoxCodMS"
        Me.TextBoxCodMS.ReadOnly = True
        Me.TextBoxCodMS.Size = New System.Drawing.Size(221, 22)
        Me.TextBoxCodMS.TabIndex = 11
        Me.TextBoxCodMS.TabStop = False
        '
        'LabelCodMS
        '
        Me.LabelCodMS.AutoSize = True
        Me.LabelCodMS.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCodMS.Location = New System.Drawing.Point(538, 65)
        Me.LabelCodMS.Name = "LabelCodMS"
        Me.LabelCodMS.Size = New System.Drawing.Size(28, 16)
        Me.LabelCodMS.TabIndex = 10
        Me.LabelCodMS.Text = "MS"
        '
        'FormMovimentacao
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(816, 573)
        Me.ControlBox = False
        Me.Controls.Add(Me.TextBoxCodMS)
        Me.Controls.Add(Me.LabelCodMS)
        Me.Controls.Add(Me.Label38)
        Me.Controls.Add(Me.FabricanteTextBox)
        Me.Controls.Add(Me.txt_Data)
        Me.Controls.Add(Me.Label37)
        Me.Controls.Add(Me.Label36)
        Me.Controls.Add(Me.LH6)
        Me.Controls.Add(Me.LH5)
        Me.Controls.Add(Me.LH4)
        Me.Controls.Add(Me.LH3)
        Me.Controls.Add(Me.LH2)
        Me.Controls.Add(Me.LH1)
        Me.Controls.Add(Me.LV2)
        Me.Controls.Add(Me.LV1)
        Me.Controls.Add(Me.cb_Uso)
        Me.Controls.Add(Me.bt_F7)
        Me.Controls.Add(Me.label4)
        Me.Controls.Add(Me.bt_F3)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.bt_F12)
        Me.Controls.Add(Me.cb_Sexo)
        Me.Controls.Add(Me.bt_F9)
        Me.Controls.Add(Me.label31)
        Me.Controls.Add(Me.label12313)
        Me.Controls.Add(Me.txt_CID)
        Me.Controls.Add(Me.label15)
        Me.Controls.Add(Me.cb_UF)
        Me.Controls.Add(Me.txt_Idade)
        Me.Controls.Add(Me.cb_Orgao)
        Me.Controls.Add(Me.txt_Cep)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.label29)
        Me.Controls.Add(Me.label28)
        Me.Controls.Add(Me.label30)
        Me.Controls.Add(Me.cb_Tipo)
        Me.Controls.Add(Me.txt_Paciente)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.txt_Cidade)
        Me.Controls.Add(Me.Label34)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.txt_DataRec)
        Me.Controls.Add(Me.label12)
        Me.Controls.Add(Me.txt_Bairro)
        Me.Controls.Add(Me.txt_Doc)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.txt_Telefone)
        Me.Controls.Add(Me.txt_Especialidade)
        Me.Controls.Add(Me.label27)
        Me.Controls.Add(Me.txt_Prescritor)
        Me.Controls.Add(Me.txt_NumEnd)
        Me.Controls.Add(Me.txt_Endereco)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.txt_Comprador)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.txt_EstoqueIni)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.label13)
        Me.Controls.Add(Me.Label35)
        Me.Controls.Add(Me.cb_Receita)
        Me.Controls.Add(Me.label25)
        Me.Controls.Add(Me.txt_Lote)
        Me.Controls.Add(Me.txt_Operacao)
        Me.Controls.Add(Me.txt_NF)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.label11)
        Me.Controls.Add(Me.txt_Fornecedor)
        Me.Controls.Add(Me.label10)
        Me.Controls.Add(Me.txt_Observacao)
        Me.Controls.Add(Me.txt_DigCR)
        Me.Controls.Add(Me.txt_Notificacao)
        Me.Controls.Add(Me.label14)
        Me.Controls.Add(Me.label26)
        Me.Controls.Add(Me.txt_QtdPedido)
        Me.Controls.Add(Me.txt_CR)
        Me.Controls.Add(Me.txt_DscMovimentacao)
        Me.Controls.Add(Me.txt_NroMovimentacao)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.label9)
        Me.Controls.Add(Me.txt_QtdReceita)
        Me.Controls.Add(Me.label5)
        Me.Controls.Add(Me.label24)
        Me.Controls.Add(Me.label8)
        Me.Controls.Add(Me.txt_Produto)
        Me.Controls.Add(Me.txt_Codigo)
        Me.Controls.Add(Me.label19)
        Me.Controls.Add(Me.label23)
        Me.Controls.Add(Me.label7)
        Me.Controls.Add(Me.label20)
        Me.Controls.Add(Me.label6)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "FormMovimentacao"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Digitação de Controlados"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
