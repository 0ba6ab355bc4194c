Partial Class FormSistema
    Inherits System.Windows.Forms.Form

    'NOTA: o procedimento a seguir é exigido pelo Windows Form Designer
    'Ele pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSistema))
        Me.Label31.TabIndex = 30
        Me.Label31.Text = "Compras"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label33.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(9, 225)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(140, 17)
        Me.Label33.TabIndex = 15
        Me.Label33.Text = "Executável"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label34.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.Location = New System.Drawing.Point(9, 201)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(140, 17)
        Me.Label34.TabIndex = 13
        Me.Label34.Text = "Diretório"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label30.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label30.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(9, 174)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(361, 17)
        Me.Label30.TabIndex = 12
        Me.Label30.Text = "Boleto"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label27.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(9, 38)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(140, 17)
        Me.Label27.TabIndex = 1
        Me.Label27.Text = "Principal"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label28.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label28.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.Location = New System.Drawing.Point(9, 11)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(361, 17)
        Me.Label28.TabIndex = 0
        Me.Label28.Text = "Arquivo Texto"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label26.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label26.Location = New System.Drawing.Point(748, 5)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(2, 459)
        Me.Label26.TabIndex = 65
        Me.Label25.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label25.Location = New System.Drawing.Point(5, 5)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(2, 459)
        Me.Label25.TabIndex = 64
        Me.Label13.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label13.Location = New System.Drawing.Point(5, 461)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(745, 2)
        Me.Label13.TabIndex = 63
        Me.Label12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label12.Location = New System.Drawing.Point(5, 4)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(745, 2)
        Me.Label12.TabIndex = 62
        '
        'Comissao
        '
        Me.Comissao.Controls.Add(Me.Label141)
        Me.Comissao.Controls.Add(Me.DescontoAteTextBox)
        Me.Comissao.Controls.Add(Me.MargemAteTextBox)
        Me.Comissao.Controls.Add(Me.PerComissaoETextBox)
        Me.Comissao.Controls.Add(Me.PerComissaoDTextBox)
        Me.Comissao.Controls.Add(Me.DescontoDeTextBox)
        Me.Comissao.Controls.Add(Me.PerComissaoMTextBox)
        Me.Comissao.Controls.Add(Me.MargemDeTextBox)
        Me.Comissao.Controls.Add(Me.Label140)
        Me.Comissao.Controls.Add(Me.Label139)
        Me.Comissao.Controls.Add(Me.Label136)
        Me.Comissao.Controls.Add(Me.EnderecoDataGridView)
        Me.Comissao.Controls.Add(Me.DescontoDataGridView)
        Me.Comissao.Controls.Add(Me.MargemDataGridView)
        Me.Comissao.Controls.Add(Me.EnderecoComboBox)
        Me.Comissao.Controls.Add(Me.Label134)
        Me.Comissao.Controls.Add(Me.Label135)
        Me.Comissao.Controls.Add(Me.ComissaoELabel)
        Me.Comissao.Controls.Add(Me.Label142)
        Me.Comissao.Controls.Add(Me.Label143)
        Me.Comissao.Controls.Add(Me.ComissaoDLabel)
        Me.Comissao.Controls.Add(Me.Label152)
        Me.Comissao.Controls.Add(Me.Label153)
        Me.Comissao.Controls.Add(Me.ComissaoMLabel)
        Me.Comissao.Controls.Add(Me.Label155)
        Me.Comissao.Controls.Add(Me.Label156)
        Me.Comissao.Controls.Add(Me.Label157)
        Me.Comissao.Controls.Add(Me.Label158)
        Me.Comissao.Controls.Add(Me.Label159)
        Me.Comissao.Controls.Add(Me.AddEnderButton)
        Me.Comissao.Controls.Add(Me.AddDescButton)
        Me.Comissao.Controls.Add(Me.AddMargemButton)
        Me.Comissao.Location = New System.Drawing.Point(4, 24)
        Me.Comissao.Name = "Comissao"
        Me.Comissao.Padding = New System.Windows.Forms.Padding(3)
        Me.Comissao.Size = New System.Drawing.Size(755, 468)
        Me.Comissao.TabIndex = 2
        Me.Comissao.Text = "Comissão"
        Me.Comissao.UseVisualStyleBackColor = True
        '
        'Label141
        '
        Me.Label141.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label141.Location = New System.Drawing.Point(175, 287)
        Me.Label141.Name = "Label141"
        Me.Label141.Size = New System.Drawing.Size(55, 17)
        Me.Label141.TabIndex = 14
        Me.Label141.Text = "Até"
        Me.Label141.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DescontoAteTextBox
        '
        Me.DescontoAteTextBox.Location = New System.Drawing.Point(236, 285)
        Me.DescontoAteTextBox.MaxLength = 30
        Me.DescontoAteTextBox.Name = "DescontoAteTextBox"
        Me.DescontoAteTextBox.Size = New System.Drawing.Size(134, 21)
        Me.DescontoAteTextBox.TabIndex = 15
        '
        'MargemAteTextBox
        '
        Me.MargemAteTextBox.Location = New System.Drawing.Point(236, 56)
        Me.MargemAteTextBox.MaxLength = 30
        Me.MargemAteTextBox.Name = "MargemAteTextBox"
        Me.MargemAteTextBox.Size = New System.Drawing.Size(134, 21)
        Me.MargemAteTextBox.TabIndex = 5
        '
        'PerComissaoETextBox
        '
        Me.PerComissaoETextBox.Location = New System.Drawing.Point(608, 66)
        Me.PerComissaoETextBox.MaxLength = 10
        Me.PerComissaoETextBox.Name = "PerComissaoETextBox"
        Me.PerComissaoETextBox.Size = New System.Drawing.Size(134, 21)
        Me.PerComissaoETextBox.TabIndex = 24
        '
        'PerComissaoDTextBox
        '
        Me.PerComissaoDTextBox.Location = New System.Drawing.Point(236, 310)
        Me.PerComissaoDTextBox.MaxLength = 10
        Me.PerComissaoDTextBox.Name = "PerComissaoDTextBox"
        Me.PerComissaoDTextBox.Size = New System.Drawing.Size(134, 21)
        Me.PerComissaoDTextBox.TabIndex = 17
        '
        'DescontoDeTextBox
        '
        Me.DescontoDeTextBox.Location = New System.Drawing.Point(236, 263)
        Me.DescontoDeTextBox.MaxLength = 30
        Me.DescontoDeTextBox.Name = "DescontoDeTextBox"
        Me.DescontoDeTextBox.Size = New System.Drawing.Size(134, 21)
        Me.DescontoDeTextBox.TabIndex = 13
        '
        'PerComissaoMTextBox
        '
        Me.PerComissaoMTextBox.Location = New System.Drawing.Point(236, 81)
        Me.PerComissaoMTextBox.MaxLength = 10
        Me.PerComissaoMTextBox.Name = "PerComissaoMTextBox"
        Me.PerComissaoMTextBox.Size = New System.Drawing.Size(134, 21)
        Me.PerComissaoMTextBox.TabIndex = 7
        '
        'MargemDeTextBox
        '
        Me.MargemDeTextBox.Location = New System.Drawing.Point(236, 34)
        Me.MargemDeTextBox.MaxLength = 30
        Me.MargemDeTextBox.Name = "MargemDeTextBox"
        Me.MargemDeTextBox.Size = New System.Drawing.Size(134, 21)
        Me.MargemDeTextBox.TabIndex = 3
        '
        'Label140
        '
        Me.Label140.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label140.Location = New System.Drawing.Point(175, 265)
        Me.Label140.Name = "Label140"
        Me.Label140.Size = New System.Drawing.Size(55, 17)
        Me.Label140.TabIndex = 12
        Me.Label140.Text = "De"
        Me.Label140.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label139
        '
        Me.Label139.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label139.Location = New System.Drawing.Point(175, 58)
        Me.Label139.Name = "Label139"
        Me.Label139.Size = New System.Drawing.Size(55, 17)
        Me.Label139.TabIndex = 4
        Me.Label139.Text = "Até"
        Me.Label139.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label136
        '
        Me.Label136.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label136.Location = New System.Drawing.Point(175, 36)
        Me.Label136.Name = "Label136"
        Me.Label136.Size = New System.Drawing.Size(55, 17)
        Me.Label136.TabIndex = 2
        Me.Label136.Text = "De"
        Me.Label136.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'EnderecoDataGridView
        '
        Me.EnderecoDataGridView.AllowUserToAddRows = False
        Me.EnderecoDataGridView.AllowUserToDeleteRows = False
        Me.EnderecoDataGridView.AllowUserToResizeRows = False
        Me.EnderecoDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.EnderecoDataGridView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.EnderecoDataGridView.CausesValidation = False
        Me.EnderecoDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.EnderecoDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6})
        Me.EnderecoDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.EnderecoDataGridView.Location = New System.Drawing.Point(450, 129)
        Me.EnderecoDataGridView.Name = "EnderecoDataGridView"
        Me.EnderecoDataGridView.RowHeadersVisible = False
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EnderecoDataGridView.RowsDefaultCellStyle = DataGridViewCellStyle13
        Me.EnderecoDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.EnderecoDataGridView.Size = New System.Drawing.Size(235, 94)
        Me.EnderecoDataGridView.TabIndex = 26
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "DSC_SECAO"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.Visible = False
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "Cod. Endereço"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.Width = 115
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "Per. Comissão"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.Width = 115
        '
        'DescontoDataGridView
        '
        Me.DescontoDataGridView.AllowUserToAddRows = False
        Me.DescontoDataGridView.AllowUserToDeleteRows = False
        Me.DescontoDataGridView.AllowUserToResizeRows = False
        Me.DescontoDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.DescontoDataGridView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DescontoDataGridView.CausesValidation = False
        Me.DescontoDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DescontoDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3})
        Me.DescontoDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.DescontoDataGridView.Location = New System.Drawing.Point(55, 361)
        Me.DescontoDataGridView.Name = "DescontoDataGridView"
        Me.DescontoDataGridView.RowHeadersVisible = False
        DataGridViewCellStyle18.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescontoDataGridView.RowsDefaultCellStyle = DataGridViewCellStyle18
        Me.DescontoDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DescontoDataGridView.Size = New System.Drawing.Size(235, 94)
        Me.DescontoDataGridView.TabIndex = 19
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "DSC_SECAO"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Visible = False
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Desconto"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Width = 115
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Per. Comissão"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.Width = 115
        '
        'MargemDataGridView
        '
        Me.MargemDataGridView.AllowUserToAddRows = False
        Me.MargemDataGridView.AllowUserToDeleteRows = False
        Me.MargemDataGridView.AllowUserToResizeRows = False
        Me.MargemDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.MargemDataGridView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.MargemDataGridView.CausesValidation = False
        Me.MargemDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.MargemDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DSC_SECAO, Me.DSC_CHAVE, Me.DSC_VALOR})
        Me.MargemDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.MargemDataGridView.Location = New System.Drawing.Point(55, 132)
        Me.MargemDataGridView.Name = "MargemDataGridView"
        Me.MargemDataGridView.RowHeadersVisible = False
        DataGridViewCellStyle15.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MargemDataGridView.RowsDefaultCellStyle = DataGridViewCellStyle15
        Me.MargemDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.MargemDataGridView.Size = New System.Drawing.Size(235, 94)
        Me.MargemDataGridView.TabIndex = 9
        '
        'DSC_SECAO
        '
        Me.DSC_SECAO.HeaderText = "DSC_SECAO"
        Me.DSC_SECAO.Name = "DSC_SECAO"
        Me.DSC_SECAO.Visible = False
        '
        'DSC_CHAVE
        '
        Me.DSC_CHAVE.HeaderText = "Margem"
        Me.DSC_CHAVE.Name = "DSC_CHAVE"
        Me.DSC_CHAVE.Width = 115
        '
        'DSC_VALOR
        '
        Me.DSC_VALOR.HeaderText = "Per. Comissão"
        Me.DSC_VALOR.Name = "DSC_VALOR"
        Me.DSC_VALOR.Width = 115
        '
        'EnderecoComboBox
        '
        Me.EnderecoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.EnderecoComboBox.FormattingEnabled = True
        Me.EnderecoComboBox.Location = New System.Drawing.Point(608, 39)
        Me.EnderecoComboBox.Name = "EnderecoComboBox"
        Me.EnderecoComboBox.Size = New System.Drawing.Size(134, 23)
        Me.EnderecoComboBox.TabIndex = 22
        '
        'Label134
        '
        Me.Label134.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label134.Location = New System.Drawing.Point(385, 68)
        Me.Label134.Name = "Label134"
        Me.Label134.Size = New System.Drawing.Size(217, 17)
        Me.Label134.TabIndex = 23
        Me.Label134.Text = "Percentual"
        Me.Label134.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label135
        '
        Me.Label135.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label135.Location = New System.Drawing.Point(385, 41)
        Me.Label135.Name = "Label135"
        Me.Label135.Size = New System.Drawing.Size(217, 17)
        Me.Label135.TabIndex = 21
        Me.Label135.Text = "Endereço"
        Me.Label135.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ComissaoELabel
        '
        Me.ComissaoELabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ComissaoELabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComissaoELabel.Location = New System.Drawing.Point(385, 11)
        Me.ComissaoELabel.Name = "ComissaoELabel"
        Me.ComissaoELabel.Size = New System.Drawing.Size(357, 17)
        Me.ComissaoELabel.TabIndex = 20
        Me.ComissaoELabel.Text = "Comissão - Endereço"
        Me.ComissaoELabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label142
        '
        Me.Label142.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label142.Location = New System.Drawing.Point(13, 312)
        Me.Label142.Name = "Label142"
        Me.Label142.Size = New System.Drawing.Size(217, 17)
        Me.Label142.TabIndex = 16
        Me.Label142.Text = "Percentual"
        Me.Label142.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label143
        '
        Me.Label143.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label143.Location = New System.Drawing.Point(13, 265)
        Me.Label143.Name = "Label143"
        Me.Label143.Size = New System.Drawing.Size(155, 17)
        Me.Label143.TabIndex = 11
        Me.Label143.Text = "Desconto"
        Me.Label143.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ComissaoDLabel
        '
        Me.ComissaoDLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ComissaoDLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComissaoDLabel.Location = New System.Drawing.Point(13, 240)
        Me.ComissaoDLabel.Name = "ComissaoDLabel"
        Me.ComissaoDLabel.Size = New System.Drawing.Size(357, 17)
        Me.ComissaoDLabel.TabIndex = 10
        Me.ComissaoDLabel.Text = "Comissão - Desconto"
        Me.ComissaoDLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label152
        '
        Me.Label152.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label152.Location = New System.Drawing.Point(13, 83)
        Me.Label152.Name = "Label152"
        Me.Label152.Size = New System.Drawing.Size(217, 17)
        Me.Label152.TabIndex = 6
        Me.Label152.Text = "Percentual"
        Me.Label152.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label153
        '
        Me.Label153.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label153.Location = New System.Drawing.Point(13, 36)
        Me.Label153.Name = "Label153"
        Me.Label153.Size = New System.Drawing.Size(96, 17)
        Me.Label153.TabIndex = 1
        Me.Label153.Text = "Margem"
        Me.Label153.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ComissaoMLabel
        '
        Me.ComissaoMLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ComissaoMLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComissaoMLabel.Location = New System.Drawing.Point(13, 11)
        Me.ComissaoMLabel.Name = "ComissaoMLabel"
        Me.ComissaoMLabel.Size = New System.Drawing.Size(357, 17)
        Me.ComissaoMLabel.TabIndex = 0
        Me.ComissaoMLabel.Text = "Comissão - Margem"
        Me.ComissaoMLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label155
        '
        Me.Label155.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label155.Location = New System.Drawing.Point(748, 4)
        Me.Label155.Name = "Label155"
        Me.Label155.Size = New System.Drawing.Size(2, 459)
        Me.Label155.TabIndex = 27
        '
        'Label156
        '
        Me.Label156.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label156.Location = New System.Drawing.Point(5, 4)
        Me.Label156.Name = "Label156"
        Me.Label156.Size = New System.Drawing.Size(2, 459)
        Me.Label156.TabIndex = 28
        '
        'Label157
        '
        Me.Label157.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label157.Location = New System.Drawing.Point(5, 461)
        Me.Label157.Name = "Label157"
        Me.Label157.Size = New System.Drawing.Size(745, 2)
        Me.Label157.TabIndex = 29
        '
        'Label158
        '
        Me.Label158.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label158.Location = New System.Drawing.Point(5, 4)
        Me.Label158.Name = "Label158"
        Me.Label158.Size = New System.Drawing.Size(745, 2)
        Me.Label158.TabIndex = 30
        '
        'Label159
        '
        Me.Label159.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label159.Location = New System.Drawing.Point(376, 5)
        Me.Label159.Name = "Label159"
        Me.Label159.Size = New System.Drawing.Size(2, 459)
        Me.Label159.TabIndex = 31
        '
        'AddEnderButton
        '
        Me.AddEnderButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.AddEnderButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.AddEnderButton.Image = CType(resources.GetObject("AddEnderButton.Image"), System.Drawing.Image)
        Me.AddEnderButton.Location = New System.Drawing.Point(639, 95)
        Me.AddEnderButton.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.AddEnderButton.Name = "AddEnderButton"
        Me.AddEnderButton.Size = New System.Drawing.Size(103, 27)
        Me.AddEnderButton.TabIndex = 25
        Me.AddEnderButton.Text = "Adiciona"
        Me.AddEnderButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.AddEnderButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.AddEnderButton.UseVisualStyleBackColor = True
        '
        'AddDescButton
        '
        Me.AddDescButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.AddDescButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.AddDescButton.Image = CType(resources.GetObject("AddDescButton.Image"), System.Drawing.Image)
        Me.AddDescButton.Location = New System.Drawing.Point(267, 333)
        Me.AddDescButton.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.AddDescButton.Name = "AddDescButton"
        Me.AddDescButton.Size = New System.Drawing.Size(103, 27)
        Me.AddDescButton.TabIndex = 18
        Me.AddDescButton.Text = "Adiciona"
        Me.AddDescButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.AddDescButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.AddDescButton.UseVisualStyleBackColor = True
        '
        'AddMargemButton
        '
        Me.AddMargemButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.AddMargemButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.AddMargemButton.Image = CType(resources.GetObject("AddMargemButton.Image"), System.Drawing.Image)
        Me.AddMargemButton.Location = New System.Drawing.Point(267, 104)
        Me.AddMargemButton.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.AddMargemButton.Name = "AddMargemButton"
        Me.AddMargemButton.Size = New System.Drawing.Size(103, 27)
        Me.AddMargemButton.TabIndex = 8
        Me.AddMargemButton.Text = "Adiciona"
        Me.AddMargemButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.AddMargemButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.AddMargemButton.UseVisualStyleBackColor = True
        '
        'cobranca
        '
        Me.cobranca.Controls.Add(Me.DiretorioDefaultTextBox)
        Me.cobranca.Controls.Add(Me.Label125)
        Me.cobranca.Controls.Add(Me.Label126)
        Me.cobranca.Controls.Add(Me.Label124)
        Me.cobranca.Controls.Add(Me.Label123)
        Me.cobranca.Controls.Add(Me.Label117)
        Me.cobranca.Controls.Add(Me.Label121)
        Me.cobranca.Controls.Add(Me.Label122)
        Me.cobranca.Location = New System.Drawing.Point(4, 24)
        Me.cobranca.Name = "cobranca"
        Me.cobranca.Padding = New System.Windows.Forms.Padding(3)
        Me.cobranca.Size = New System.Drawing.Size(755, 468)
        Me.cobranca.TabIndex = 1
        Me.cobranca.Text = "Cobrança"
        Me.cobranca.UseVisualStyleBackColor = True
        '
        'DiretorioDefaultTextBox
        '
        Me.DiretorioDefaultTextBox.Location = New System.Drawing.Point(235, 33)
        Me.DiretorioDefaultTextBox.MaxLength = 200
        Me.DiretorioDefaultTextBox.Name = "DiretorioDefaultTextBox"
        Me.DiretorioDefaultTextBox.Size = New System.Drawing.Size(134, 21)
        Me.DiretorioDefaultTextBox.TabIndex = 2
        '
        'Label125
        '
        Me.Label125.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label125.Location = New System.Drawing.Point(12, 34)
        Me.Label125.Name = "Label125"
        Me.Label125.Size = New System.Drawing.Size(217, 17)
        Me.Label125.TabIndex = 1
        Me.Label125.Text = "Diretório Default"
        Me.Label125.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label126
        '
        Me.Label126.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label126.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label126.Location = New System.Drawing.Point(12, 10)
        Me.Label126.Name = "Label126"
        Me.Label126.Size = New System.Drawing.Size(357, 17)
        Me.Label126.TabIndex = 0
        Me.Label126.Text = "Diretório"
        Me.Label126.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label124
        '
        Me.Label124.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label124.Location = New System.Drawing.Point(5, 463)
        Me.Label124.Name = "Label124"
        Me.Label124.Size = New System.Drawing.Size(745, 2)
        Me.Label124.TabIndex = 7
        '
        'Label123
        '
        Me.Label123.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label123.Location = New System.Drawing.Point(747, 5)
        Me.Label123.Name = "Label123"
        Me.Label123.Size = New System.Drawing.Size(2, 459)
        Me.Label123.TabIndex = 6
        '
        'Label117
        '
        Me.Label117.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label117.Location = New System.Drawing.Point(376, 5)
        Me.Label117.Name = "Label117"
        Me.Label117.Size = New System.Drawing.Size(2, 459)
        Me.Label117.TabIndex = 5
        '
        'Label121
        '
        Me.Label121.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label121.Location = New System.Drawing.Point(5, 5)
        Me.Label121.Name = "Label121"
        Me.Label121.Size = New System.Drawing.Size(2, 459)
        Me.Label121.TabIndex = 3
        '
        'Label122
        '
        Me.Label122.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label122.Location = New System.Drawing.Point(5, 4)
        Me.Label122.Name = "Label122"
        Me.Label122.Size = New System.Drawing.Size(745, 2)
        Me.Label122.TabIndex = 4
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.Checkout)
        Me.TabControl1.Controls.Add(Me.cobranca)
        Me.TabControl1.Controls.Add(Me.Comissao)
        Me.TabControl1.Controls.Add(Me.Apotheke)
        Me.TabControl1.Controls.Add(Me.Apotheke1)
        Me.TabControl1.Controls.Add(Me.Apotheke2)
        Me.TabControl1.Controls.Add(Me.Apotheke3)
        Me.TabControl1.Controls.Add(Me.Apotheke4)
        Me.TabControl1.Controls.Add(Me.Online)
        Me.TabControl1.Controls.Add(Me.Obdalin)
        Me.TabControl1.Controls.Add(Me.Valnevik)
        Me.TabControl1.Controls.Add(Me.Terminal)
        Me.TabControl1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.Location = New System.Drawing.Point(9, 10)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(763, 496)
        Me.TabControl1.TabIndex = 1
        '
        'Apotheke1
        '
        Me.Apotheke1.Controls.Add(Me.Label364)
        Me.Apotheke1.Controls.Add(Me.Label21)
        Me.Apotheke1.Controls.Add(Me.Label20)
        Me.Apotheke1.Controls.Add(Me.Label19)
        Me.Apotheke1.Controls.Add(Me.ProdutoQuantidadeTextBox)
        Me.Apotheke1.Controls.Add(Me.ResponsavelPorTotalTextBox)
        Me.Apotheke1.Controls.Add(Me.TaxadeVendaTextBox)
        Me.Apotheke1.Controls.Add(Me.FormadePagamentoTextBox)
        Me.Apotheke1.Controls.Add(Me.EnderecoProdutoTextBox)
        Me.Apotheke1.Controls.Add(Me.DiferenciadaPeloDescontoTextBox)
        Me.Apotheke1.Controls.Add(Me.DataVendaCartaoTextBox)
        Me.Apotheke1.Controls.Add(Me.ComissaoSobrePromocaoTextBox)
        Me.Apotheke1.Controls.Add(Me.ComissaoMargemTextBox)
        Me.Apotheke1.Controls.Add(Me.Label73)
        Me.Apotheke1.Controls.Add(Me.Label63)
        Me.Apotheke1.Controls.Add(Me.Label64)
        Me.Apotheke1.Controls.Add(Me.Label17)
        Me.Apotheke1.Controls.Add(Me.Label22)
        Me.Apotheke1.Controls.Add(Me.Label45)
        Me.Apotheke1.Controls.Add(Me.Label46)
        Me.Apotheke1.Controls.Add(Me.Label50)
        Me.Apotheke1.Controls.Add(Me.Label61)
        Me.Apotheke1.Controls.Add(Me.Label62)
        Me.Apotheke1.Controls.Add(Me.Label321)
        Me.Apotheke1.Controls.Add(Me.RelObsTextBox)
        Me.Apotheke1.Controls.Add(Me.Label322)
        Me.Apotheke1.Controls.Add(Me.Label319)
        Me.Apotheke1.Controls.Add(Me.EspecialTextBox)
        Me.Apotheke1.Controls.Add(Me.Label320)
        Me.Apotheke1.Controls.Add(Me.Label248)
        Me.Apotheke1.Controls.Add(Me.Label246)
        Me.Apotheke1.Controls.Add(Me.ExpDescricaoTextBox)
        Me.Apotheke1.Controls.Add(Me.Label232)
        Me.Apotheke1.Controls.Add(Me.ExpQtdTextBox)
        Me.Apotheke1.Controls.Add(Me.Label215)
        Me.Apotheke1.Controls.Add(Me.Label216)
        Me.Apotheke1.Controls.Add(Me.TraceEtqTextBox)
        Me.Apotheke1.Controls.Add(Me.Label214)
        Me.Apotheke1.Controls.Add(Me.DescLinhaTextBox)
        Me.Apotheke1.Controls.Add(Me.DescMargemTextBox)
        Me.Apotheke1.Controls.Add(Me.DescSobreCustoTextBox)
        Me.Apotheke1.Controls.Add(Me.Label169)
        Me.Apotheke1.Controls.Add(Me.Label182)
        Me.Apotheke1.Controls.Add(Me.Label183)
        Me.Apotheke1.Controls.Add(Me.Label184)
        Me.Apotheke1.Controls.Add(Me.DespesasTextBox)
        Me.Apotheke1.Controls.Add(Me.Label190)
        Me.Apotheke1.Controls.Add(Me.ModeloTextBox)
        Me.Apotheke1.Controls.Add(Me.SerieTextBox)
        Me.Apotheke1.Controls.Add(Me.ConvenioNotaTextBox)
        Me.Apotheke1.Controls.Add(Me.Label128)
        Me.Apotheke1.Controls.Add(Me.Label127)
        Me.Apotheke1.Controls.Add(Me.Label58)
        Me.Apotheke1.Controls.Add(Me.Label59)
        Me.Apotheke1.Controls.Add(Me.EtiquetaSaidaTextBox)
        Me.Apotheke1.Controls.Add(Me.DuracaoVencidosTextBox)
        Me.Apotheke1.Controls.Add(Me.DuracaoVencerTextBox)
        Me.Apotheke1.Controls.Add(Me.CustoCfopTextBox)
        Me.Apotheke1.Controls.Add(Me.CustoPonderadoTextBox)
        Me.Apotheke1.Controls.Add(Me.CurvasValoresTextBox)
        Me.Apotheke1.Controls.Add(Me.Label115)
        Me.Apotheke1.Controls.Add(Me.Label116)
        Me.Apotheke1.Controls.Add(Me.Label47)
        Me.Apotheke1.Controls.Add(Me.Label48)
        Me.Apotheke1.Controls.Add(Me.Label49)
        Me.Apotheke1.Controls.Add(Me.Label51)
        Me.Apotheke1.Controls.Add(Me.Label52)
        Me.Apotheke1.Controls.Add(Me.Label53)
        Me.Apotheke1.Controls.Add(Me.Label55)
        Me.Apotheke1.Controls.Add(Me.Label56)
        Me.Apotheke1.Controls.Add(Me.Label98)
        Me.Apotheke1.Controls.Add(Me.Label66)
        Me.Apotheke1.Controls.Add(Me.Label67)
        Me.Apotheke1.Controls.Add(Me.Label68)
        Me.Apotheke1.Location = New System.Drawing.Point(4, 24)
        Me.Apotheke1.Name = "Apotheke1"
        Me.Apotheke1.Size = New System.Drawing.Size(755, 468)
        Me.Apotheke1.TabIndex = 4
        Me.Apotheke1.Text = "Empresa 2"
        Me.Apotheke1.UseVisualStyleBackColor = True
        '
        'Label364
        '
        Me.Label364.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label364.Location = New System.Drawing.Point(622, 395)
        Me.Label364.Name = "Label364"
        Me.Label364.Size = New System.Drawing.Size(34, 17)
        Me.Label364.TabIndex = 63
        Me.Label364.Text = "(S/N)"
        Me.Label364.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label21
        '
        Me.Label21.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(251, 220)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(34, 17)
        Me.Label21.TabIndex = 19
        Me.Label21.Text = "(S/N)"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label20
        '
        Me.Label20.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(251, 90)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(34, 17)
        Me.Label20.TabIndex = 8
        Me.Label20.Text = "(S/N)"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label19
        '
        Me.Label19.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(251, 38)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(34, 17)
        Me.Label19.TabIndex = 3
        Me.Label19.Text = "(S/N)"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ProdutoQuantidadeTextBox
        '
        Me.ProdutoQuantidadeTextBox.Location = New System.Drawing.Point(214, 192)
        Me.ProdutoQuantidadeTextBox.MaxLength = 200
        Me.ProdutoQuantidadeTextBox.Name = "ProdutoQuantidadeTextBox"
        Me.ProdutoQuantidadeTextBox.Size = New System.Drawing.Size(157, 21)
        Me.ProdutoQuantidadeTextBox.TabIndex = 16
        '
        'ResponsavelPorTotalTextBox
        '
        Me.ResponsavelPorTotalTextBox.Location = New System.Drawing.Point(214, 244)
        Me.ResponsavelPorTotalTextBox.MaxLength = 200
        Me.ResponsavelPorTotalTextBox.Name = "ResponsavelPorTotalTextBox"
        Me.ResponsavelPorTotalTextBox.Size = New System.Drawing.Size(157, 21)
        Me.ResponsavelPorTotalTextBox.TabIndex = 21
        '
        'TaxadeVendaTextBox
        '
        Me.TaxadeVendaTextBox.Enabled = False
        Me.TaxadeVendaTextBox.Location = New System.Drawing.Point(214, 218)
        Me.TaxadeVendaTextBox.MaxLength = 1
        Me.TaxadeVendaTextBox.Name = "TaxadeVendaTextBox"
        Me.TaxadeVendaTextBox.Size = New System.Drawing.Size(29, 21)
        Me.TaxadeVendaTextBox.TabIndex = 18
        Me.TaxadeVendaTextBox.Text = "N"
        Me.TaxadeVendaTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'FormadePagamentoTextBox
        '
        Me.FormadePagamentoTextBox.Location = New System.Drawing.Point(214, 166)
        Me.FormadePagamentoTextBox.MaxLength = 200
        Me.FormadePagamentoTextBox.Name = "FormadePagamentoTextBox"
        Me.FormadePagamentoTextBox.Size = New System.Drawing.Size(157, 21)
        Me.FormadePagamentoTextBox.TabIndex = 14
        '
        'EnderecoProdutoTextBox
        '
        Me.EnderecoProdutoTextBox.Location = New System.Drawing.Point(214, 140)
        Me.EnderecoProdutoTextBox.MaxLength = 200
        Me.EnderecoProdutoTextBox.Name = "EnderecoProdutoTextBox"
        Me.EnderecoProdutoTextBox.Size = New System.Drawing.Size(157, 21)
        Me.EnderecoProdutoTextBox.TabIndex = 12
        '
        'DiferenciadaPeloDescontoTextBox
        '
        Me.DiferenciadaPeloDescontoTextBox.Location = New System.Drawing.Point(214, 114)
        Me.DiferenciadaPeloDescontoTextBox.MaxLength = 200
        Me.DiferenciadaPeloDescontoTextBox.Name = "DiferenciadaPeloDescontoTextBox"
        Me.DiferenciadaPeloDescontoTextBox.Size = New System.Drawing.Size(158, 21)
        Me.DiferenciadaPeloDescontoTextBox.TabIndex = 10
        '
        'DataVendaCartaoTextBox
        '
        Me.DataVendaCartaoTextBox.Enabled = False
        Me.DataVendaCartaoTextBox.Location = New System.Drawing.Point(214, 88)
        Me.DataVendaCartaoTextBox.MaxLength = 1
        Me.DataVendaCartaoTextBox.Name = "DataVendaCartaoTextBox"
        Me.DataVendaCartaoTextBox.Size = New System.Drawing.Size(29, 21)
        Me.DataVendaCartaoTextBox.TabIndex = 7
        Me.DataVendaCartaoTextBox.Text = "N"
        Me.DataVendaCartaoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ComissaoSobrePromocaoTextBox
        '
        Me.ComissaoSobrePromocaoTextBox.Location = New System.Drawing.Point(214, 62)
        Me.ComissaoSobrePromocaoTextBox.MaxLength = 200
        Me.ComissaoSobrePromocaoTextBox.Name = "ComissaoSobrePromocaoTextBox"
        Me.ComissaoSobrePromocaoTextBox.Size = New System.Drawing.Size(157, 21)
        Me.ComissaoSobrePromocaoTextBox.TabIndex = 5
        '
        'ComissaoMargemTextBox
        '
        Me.ComissaoMargemTextBox.Location = New System.Drawing.Point(214, 36)
        Me.ComissaoMargemTextBox.MaxLength = 1
        Me.ComissaoMargemTextBox.Name = "ComissaoMargemTextBox"
        Me.ComissaoMargemTextBox.Size = New System.Drawing.Size(29, 21)
        Me.ComissaoMargemTextBox.TabIndex = 2
        Me.ComissaoMargemTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label73
        '
        Me.Label73.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label73.Location = New System.Drawing.Point(13, 195)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(192, 17)
        Me.Label73.TabIndex = 15
        Me.Label73.Text = "Produto x Quantidade"
        Me.Label73.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label63
        '
        Me.Label63.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label63.Location = New System.Drawing.Point(13, 246)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(192, 17)
        Me.Label63.TabIndex = 20
        Me.Label63.Text = "Responsável por Total"
        Me.Label63.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label64
        '
        Me.Label64.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label64.Location = New System.Drawing.Point(13, 220)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(192, 17)
        Me.Label64.TabIndex = 17
        Me.Label64.Text = "Taxa de Venda em Cartão"
        Me.Label64.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(13, 168)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(192, 17)
        Me.Label17.TabIndex = 13
        Me.Label17.Text = "Forma de Pagamentos"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label22
        '
        Me.Label22.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(13, 142)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(192, 17)
        Me.Label22.TabIndex = 11
        Me.Label22.Text = "Endereço de Produto"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label45
        '
        Me.Label45.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label45.Location = New System.Drawing.Point(13, 116)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(194, 17)
        Me.Label45.TabIndex = 9
        Me.Label45.Text = "Diferenciada Pelo Desconto"
        Me.Label45.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label46
        '
        Me.Label46.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label46.Location = New System.Drawing.Point(13, 90)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(192, 17)
        Me.Label46.TabIndex = 6
        Me.Label46.Text = "Data da Venda em Cartão"
        Me.Label46.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label50
        '
        Me.Label50.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label50.Location = New System.Drawing.Point(13, 64)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(194, 17)
        Me.Label50.TabIndex = 4
        Me.Label50.Text = "Comissão Sobre Promoção"
        Me.Label50.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label61
        '
        Me.Label61.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label61.Location = New System.Drawing.Point(13, 38)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(191, 17)
        Me.Label61.TabIndex = 1
        Me.Label61.Text = "Margem de Produto "
        Me.Label61.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label62
        '
        Me.Label62.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label62.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label62.Location = New System.Drawing.Point(13, 13)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(358, 17)
        Me.Label62.TabIndex = 0
        Me.Label62.Text = "Comissão"
        Me.Label62.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label321
        '
        Me.Label321.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label321.Location = New System.Drawing.Point(622, 443)
        Me.Label321.Name = "Label321"
        Me.Label321.Size = New System.Drawing.Size(34, 17)
        Me.Label321.TabIndex = 69
        Me.Label321.Text = "(S/N)"
        Me.Label321.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RelObsTextBox
        '
        Me.RelObsTextBox.Location = New System.Drawing.Point(585, 441)
        Me.RelObsTextBox.MaxLength = 1
        Me.RelObsTextBox.Name = "RelObsTextBox"
        Me.RelObsTextBox.Size = New System.Drawing.Size(36, 21)
        Me.RelObsTextBox.TabIndex = 68
        Me.RelObsTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label322
        '
        Me.Label322.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label322.Location = New System.Drawing.Point(385, 443)
        Me.Label322.Name = "Label322"
        Me.Label322.Size = New System.Drawing.Size(192, 17)
        Me.Label322.TabIndex = 67
        Me.Label322.Text = "Relatório com Observação"
        Me.Label322.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label319
        '
        Me.Label319.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label319.Location = New System.Drawing.Point(622, 419)
        Me.Label319.Name = "Label319"
        Me.Label319.Size = New System.Drawing.Size(34, 17)
        Me.Label319.TabIndex = 66
        Me.Label319.Text = "(S/N)"
        Me.Label319.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'EspecialTextBox
        '
        Me.EspecialTextBox.Location = New System.Drawing.Point(585, 417)
        Me.EspecialTextBox.MaxLength = 1
        Me.EspecialTextBox.Name = "EspecialTextBox"
        Me.EspecialTextBox.Size = New System.Drawing.Size(36, 21)
        Me.EspecialTextBox.TabIndex = 65
        Me.EspecialTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label320
        '
        Me.Label320.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label320.Location = New System.Drawing.Point(385, 419)
        Me.Label320.Name = "Label320"
        Me.Label320.Size = New System.Drawing.Size(192, 17)
        Me.Label320.TabIndex = 64
        Me.Label320.Text = "Especial"
        Me.Label320.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label248
        '
        Me.Label248.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label248.Location = New System.Drawing.Point(703, 114)
        Me.Label248.Name = "Label248"
        Me.Label248.Size = New System.Drawing.Size(34, 17)
        Me.Label248.TabIndex = 42
        Me.Label248.Text = "(S/N)"
        Me.Label248.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label246
        '
        Me.Label246.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label246.Location = New System.Drawing.Point(622, 372)
        Me.Label246.Name = "Label246"
        Me.Label246.Size = New System.Drawing.Size(34, 17)
        Me.Label246.TabIndex = 60
        Me.Label246.Text = "(S/N)"
        Me.Label246.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ExpDescricaoTextBox
        '
        Me.ExpDescricaoTextBox.Location = New System.Drawing.Point(585, 393)
        Me.ExpDescricaoTextBox.MaxLength = 200
        Me.ExpDescricaoTextBox.Name = "ExpDescricaoTextBox"
        Me.ExpDescricaoTextBox.Size = New System.Drawing.Size(36, 21)
        Me.ExpDescricaoTextBox.TabIndex = 62
        '
        'Label232
        '
        Me.Label232.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label232.Location = New System.Drawing.Point(385, 395)
        Me.Label232.Name = "Label232"
        Me.Label232.Size = New System.Drawing.Size(192, 17)
        Me.Label232.TabIndex = 61
        Me.Label232.Text = "Descrição Técnica"
        Me.Label232.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ExpQtdTextBox
        '
        Me.ExpQtdTextBox.Location = New System.Drawing.Point(585, 370)
        Me.ExpQtdTextBox.MaxLength = 1
        Me.ExpQtdTextBox.Name = "ExpQtdTextBox"
        Me.ExpQtdTextBox.Size = New System.Drawing.Size(36, 21)
        Me.ExpQtdTextBox.TabIndex = 59
        Me.ExpQtdTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label215
        '
        Me.Label215.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label215.Location = New System.Drawing.Point(385, 372)
        Me.Label215.Name = "Label215"
        Me.Label215.Size = New System.Drawing.Size(192, 17)
        Me.Label215.TabIndex = 58
        Me.Label215.Text = "Quantidade"
        Me.Label215.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label216
        '
        Me.Label216.BackColor = System.Drawing.Color.Transparent
        Me.Label216.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label216.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label216.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label216.Location = New System.Drawing.Point(385, 348)
        Me.Label216.Name = "Label216"
        Me.Label216.Size = New System.Drawing.Size(357, 17)
        Me.Label216.TabIndex = 57
        Me.Label216.Text = "Expedição"
        Me.Label216.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TraceEtqTextBox
        '
        Me.TraceEtqTextBox.Location = New System.Drawing.Point(585, 319)
        Me.TraceEtqTextBox.MaxLength = 200
        Me.TraceEtqTextBox.Name = "TraceEtqTextBox"
        Me.TraceEtqTextBox.Size = New System.Drawing.Size(157, 21)
        Me.TraceEtqTextBox.TabIndex = 56
        '
        'Label214
        '
        Me.Label214.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label214.Location = New System.Drawing.Point(385, 321)
        Me.Label214.Name = "Label214"
        Me.Label214.Size = New System.Drawing.Size(192, 17)
        Me.Label214.TabIndex = 55
        Me.Label214.Text = "Trace (S/N)"
        Me.Label214.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DescLinhaTextBox
        '
        Me.DescLinhaTextBox.Location = New System.Drawing.Point(648, 166)
        Me.DescLinhaTextBox.MaxLength = 200
        Me.DescLinhaTextBox.Name = "DescLinhaTextBox"
        Me.DescLinhaTextBox.Size = New System.Drawing.Size(93, 21)
        Me.DescLinhaTextBox.TabIndex = 46
        '
        'DescMargemTextBox
        '
        Me.DescMargemTextBox.Location = New System.Drawing.Point(648, 139)
        Me.DescMargemTextBox.MaxLength = 200
        Me.DescMargemTextBox.Name = "DescMargemTextBox"
        Me.DescMargemTextBox.Size = New System.Drawing.Size(93, 21)
        Me.DescMargemTextBox.TabIndex = 44
        '
        'DescSobreCustoTextBox
        '
        Me.DescSobreCustoTextBox.Location = New System.Drawing.Point(648, 114)
        Me.DescSobreCustoTextBox.MaxLength = 1
        Me.DescSobreCustoTextBox.Name = "DescSobreCustoTextBox"
        Me.DescSobreCustoTextBox.Size = New System.Drawing.Size(44, 21)
        Me.DescSobreCustoTextBox.TabIndex = 41
        Me.DescSobreCustoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label169
        '
        Me.Label169.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label169.Location = New System.Drawing.Point(385, 168)
        Me.Label169.Name = "Label169"
        Me.Label169.Size = New System.Drawing.Size(192, 17)
        Me.Label169.TabIndex = 45
        Me.Label169.Text = "Exceto para Linhas (Código)"
        Me.Label169.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label182
        '
        Me.Label182.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label182.Location = New System.Drawing.Point(385, 141)
        Me.Label182.Name = "Label182"
        Me.Label182.Size = New System.Drawing.Size(192, 17)
        Me.Label182.TabIndex = 43
        Me.Label182.Text = "Margem Sobre Custo (%)"
        Me.Label182.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label183
        '
        Me.Label183.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label183.Location = New System.Drawing.Point(385, 116)
        Me.Label183.Name = "Label183"
        Me.Label183.Size = New System.Drawing.Size(255, 17)
        Me.Label183.TabIndex = 40
        Me.Label183.Text = "Limitador de Desconto Sobre Custo"
        Me.Label183.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label184
        '
        Me.Label184.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label184.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label184.Location = New System.Drawing.Point(385, 90)
        Me.Label184.Name = "Label184"
        Me.Label184.Size = New System.Drawing.Size(358, 17)
        Me.Label184.TabIndex = 39
        Me.Label184.Text = "Desconto"
        Me.Label184.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DespesasTextBox
        '
        Me.DespesasTextBox.Location = New System.Drawing.Point(214, 385)
        Me.DespesasTextBox.MaxLength = 200
        Me.DespesasTextBox.Name = "DespesasTextBox"
        Me.DespesasTextBox.Size = New System.Drawing.Size(157, 21)
        Me.DespesasTextBox.TabIndex = 30
        '
        'Label190
        '
        Me.Label190.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label190.Location = New System.Drawing.Point(13, 387)
        Me.Label190.Name = "Label190"
        Me.Label190.Size = New System.Drawing.Size(192, 17)
        Me.Label190.TabIndex = 29
        Me.Label190.Text = "Despesas"
        Me.Label190.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ModeloTextBox
        '
        Me.ModeloTextBox.Location = New System.Drawing.Point(214, 358)
        Me.ModeloTextBox.MaxLength = 200
        Me.ModeloTextBox.Name = "ModeloTextBox"
        Me.ModeloTextBox.Size = New System.Drawing.Size(157, 21)
        Me.ModeloTextBox.TabIndex = 28
        '
        'SerieTextBox
        '
        Me.SerieTextBox.Location = New System.Drawing.Point(214, 332)
        Me.SerieTextBox.MaxLength = 200
        Me.SerieTextBox.Name = "SerieTextBox"
        Me.SerieTextBox.Size = New System.Drawing.Size(157, 21)
        Me.SerieTextBox.TabIndex = 26
        '
        'ConvenioNotaTextBox
        '
        Me.ConvenioNotaTextBox.Location = New System.Drawing.Point(214, 306)
        Me.ConvenioNotaTextBox.MaxLength = 200
        Me.ConvenioNotaTextBox.Name = "ConvenioNotaTextBox"
        Me.ConvenioNotaTextBox.Size = New System.Drawing.Size(157, 21)
        Me.ConvenioNotaTextBox.TabIndex = 24
        '
        'Label128
        '
        Me.Label128.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label128.Location = New System.Drawing.Point(13, 360)
        Me.Label128.Name = "Label128"
        Me.Label128.Size = New System.Drawing.Size(192, 17)
        Me.Label128.TabIndex = 27
        Me.Label128.Text = "Modelo"
        Me.Label128.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label127
        '
        Me.Label127.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label127.Location = New System.Drawing.Point(13, 334)
        Me.Label127.Name = "Label127"
        Me.Label127.Size = New System.Drawing.Size(192, 17)
        Me.Label127.TabIndex = 25
        Me.Label127.Text = "Série"
        Me.Label127.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label58
        '
        Me.Label58.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label58.Location = New System.Drawing.Point(13, 308)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(192, 17)
        Me.Label58.TabIndex = 23
        Me.Label58.Text = "Nota Fiscal"
        Me.Label58.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label59
        '
        Me.Label59.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label59.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label59.Location = New System.Drawing.Point(13, 282)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(358, 17)
        Me.Label59.TabIndex = 22
        Me.Label59.Text = "Convênio"
        Me.Label59.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'EtiquetaSaidaTextBox
        '
        Me.EtiquetaSaidaTextBox.Location = New System.Drawing.Point(585, 295)
        Me.EtiquetaSaidaTextBox.MaxLength = 200
        Me.EtiquetaSaidaTextBox.Name = "EtiquetaSaidaTextBox"
        Me.EtiquetaSaidaTextBox.Size = New System.Drawing.Size(157, 21)
        Me.EtiquetaSaidaTextBox.TabIndex = 54
        '
        'DuracaoVencidosTextBox
        '
        Me.DuracaoVencidosTextBox.Location = New System.Drawing.Point(585, 243)
        Me.DuracaoVencidosTextBox.MaxLength = 200
        Me.DuracaoVencidosTextBox.Name = "DuracaoVencidosTextBox"
        Me.DuracaoVencidosTextBox.Size = New System.Drawing.Size(157, 21)
        Me.DuracaoVencidosTextBox.TabIndex = 51
        '
        'DuracaoVencerTextBox
        '
        Me.DuracaoVencerTextBox.Location = New System.Drawing.Point(585, 218)
        Me.DuracaoVencerTextBox.MaxLength = 200
        Me.DuracaoVencerTextBox.Name = "DuracaoVencerTextBox"
        Me.DuracaoVencerTextBox.Size = New System.Drawing.Size(157, 21)
        Me.DuracaoVencerTextBox.TabIndex = 49
        '
        'CustoCfopTextBox
        '
        Me.CustoCfopTextBox.Location = New System.Drawing.Point(585, 59)
        Me.CustoCfopTextBox.MaxLength = 200
        Me.CustoCfopTextBox.Name = "CustoCfopTextBox"
        Me.CustoCfopTextBox.Size = New System.Drawing.Size(157, 21)
        Me.CustoCfopTextBox.TabIndex = 38
        '
        'CustoPonderadoTextBox
        '
        Me.CustoPonderadoTextBox.Location = New System.Drawing.Point(585, 34)
        Me.CustoPonderadoTextBox.MaxLength = 200
        Me.CustoPonderadoTextBox.Name = "CustoPonderadoTextBox"
        Me.CustoPonderadoTextBox.Size = New System.Drawing.Size(157, 21)
        Me.CustoPonderadoTextBox.TabIndex = 36
        '
        'CurvasValoresTextBox
        '
        Me.CurvasValoresTextBox.Location = New System.Drawing.Point(214, 437)
        Me.CurvasValoresTextBox.MaxLength = 200
        Me.CurvasValoresTextBox.Name = "CurvasValoresTextBox"
        Me.CurvasValoresTextBox.Size = New System.Drawing.Size(157, 21)
        Me.CurvasValoresTextBox.TabIndex = 33
        '
        'Label115
        '
        Me.Label115.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label115.Location = New System.Drawing.Point(385, 297)
        Me.Label115.Name = "Label115"
        Me.Label115.Size = New System.Drawing.Size(192, 17)
        Me.Label115.TabIndex = 53
        Me.Label115.Text = "Saída da Impressora"
        Me.Label115.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label116
        '
        Me.Label116.BackColor = System.Drawing.Color.Transparent
        Me.Label116.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label116.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label116.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label116.Location = New System.Drawing.Point(385, 273)
        Me.Label116.Name = "Label116"
        Me.Label116.Size = New System.Drawing.Size(357, 17)
        Me.Label116.TabIndex = 52
    End Sub
End Class
