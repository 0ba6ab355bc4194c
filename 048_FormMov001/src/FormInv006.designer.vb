Partial Class FormInv006
    Inherits System.Windows.Forms.Form

    'O Windows Form Designer exige o seguinte procedimento
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormInv006))
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F7Button = New System.Windows.Forms.Button()
        Me.F6Button = New System.Windows.Forms.Button()
        Me.DescricaoLabel = New System.Windows.Forms.Label()
        Me.CodigoTextBox = New System.Windows.Forms.TextBox()
        Me.HistoricoTextBox = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.MovimentoLabel = New System.Windows.Forms.Label()
        Me.OcorrenciaComboBox = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ProdMovDataGridView = New System.Windows.Forms.DataGridView()
        Me.LoteTextBox = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.QtdeTextBox = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.DescricaoTextBox = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.OperacaoTextBox = New System.Windows.Forms.TextBox()
        Me.IndiceFiscalTextBox = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.AliquotaTextBox = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.DescontoTextBox = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.PrecoTextBox = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.F2Button = New System.Windows.Forms.Button()
        Me.SerieTextBox = New System.Windows.Forms.TextBox()
        Me.SerieLabel = New System.Windows.Forms.Label()
        Me.DespesasTextBox = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.EstoqueLabel = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.BaseSTTextBox = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        CType(Me.ProdMovDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(422, 507)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(100, 35)
        Me.F12Button.TabIndex = 18
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(306, 507)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(100, 35)
        Me.F9Button.TabIndex = 17
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F7Button
        '
        Me.F7Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F7Button.Image = CType(resources.GetObject("F7Button.Image"), System.Drawing.Image)
        Me.F7Button.Location = New System.Drawing.Point(179, 507)
        Me.F7Button.Name = "F7Button"
        Me.F7Button.Size = New System.Drawing.Size(100, 35)
        Me.F7Button.TabIndex = 16
        Me.F7Button.Text = "F7"
        Me.F7Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F7Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F7Button.UseVisualStyleBackColor = True
        '
        'F6Button
        '
        Me.F6Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F6Button.Image = CType(resources.GetObject("F6Button.Image"), System.Drawing.Image)
        Me.F6Button.Location = New System.Drawing.Point(57, 507)
        Me.F6Button.Name = "F6Button"
        Me.F6Button.Size = New System.Drawing.Size(100, 35)
        Me.F6Button.TabIndex = 15
        Me.F6Button.Text = "F6 - Carga"
        Me.F6Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F6Button.UseVisualStyleBackColor = True
        '
        'DescricaoLabel
        '
        Me.DescricaoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DescricaoLabel.Location = New System.Drawing.Point(278, 75)
        Me.DescricaoLabel.Name = "DescricaoLabel"
        Me.DescricaoLabel.Size = New System.Drawing.Size(492, 25)
        Me.DescricaoLabel.TabIndex = 43
        '
        'CodigoTextBox
        '
        Me.CodigoTextBox.Location = New System.Drawing.Point(17, 74)
        Me.CodigoTextBox.Name = "CodigoTextBox"
        Me.CodigoTextBox.Size = New System.Drawing.Size(135, 26)
        Me.CodigoTextBox.TabIndex = 2
        Me.CodigoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'HistoricoTextBox
        '
        Me.HistoricoTextBox.Location = New System.Drawing.Point(484, 12)
        Me.HistoricoTextBox.MaxLength = 50
        Me.HistoricoTextBox.Multiline = True
        Me.HistoricoTextBox.Name = "HistoricoTextBox"
        Me.HistoricoTextBox.Size = New System.Drawing.Size(286, 56)
        Me.HistoricoTextBox.TabIndex = 1
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(402, 29)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(78, 19)
        Me.Label12.TabIndex = 42
        Me.Label12.Text = "Histórico"
        '
        'MovimentoLabel
        '
        Me.MovimentoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.MovimentoLabel.Location = New System.Drawing.Point(310, 26)
        Me.MovimentoLabel.Name = "MovimentoLabel"
        Me.MovimentoLabel.Size = New System.Drawing.Size(86, 25)
        Me.MovimentoLabel.TabIndex = 41
        Me.MovimentoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'OcorrenciaComboBox
        '
        Me.OcorrenciaComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.OcorrenciaComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.OcorrenciaComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OcorrenciaComboBox.FormattingEnabled = True
        Me.OcorrenciaComboBox.Location = New System.Drawing.Point(110, 26)
        Me.OcorrenciaComboBox.Name = "OcorrenciaComboBox"
        Me.OcorrenciaComboBox.Size = New System.Drawing.Size(193, 27)
        Me.OcorrenciaComboBox.TabIndex = 0
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(13, 29)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(93, 19)
        Me.Label11.TabIndex = 40
        Me.Label11.Text = "Ocorrência"
        '
        'Label10
        '
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label10.Location = New System.Drawing.Point(8, 107)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(770, 2)
        Me.Label10.TabIndex = 39
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(8, 491)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(770, 2)
        Me.Label5.TabIndex = 38
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(8, 554)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(770, 2)
        Me.Label4.TabIndex = 37
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(7, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(770, 2)
        Me.Label3.TabIndex = 36
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(776, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(2, 550)
        Me.Label2.TabIndex = 33
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(7, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(2, 550)
        Me.Label1.TabIndex = 32
        '
        'ProdMovDataGridView
        '
        Me.ProdMovDataGridView.AllowUserToAddRows = False
        Me.ProdMovDataGridView.AllowUserToDeleteRows = False
        Me.ProdMovDataGridView.AllowUserToOrderColumns = True
        Me.ProdMovDataGridView.AllowUserToResizeRows = False
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProdMovDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle5
        Me.ProdMovDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.ProdMovDataGridView.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ProdMovDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ProdMovDataGridView.Enabled = False
        Me.ProdMovDataGridView.GridColor = System.Drawing.Color.Silver
        Me.ProdMovDataGridView.Location = New System.Drawing.Point(15, 212)
        Me.ProdMovDataGridView.MultiSelect = False
        Me.ProdMovDataGridView.Name = "ProdMovDataGridView"
        Me.ProdMovDataGridView.ReadOnly = True
        Me.ProdMovDataGridView.RowHeadersVisible = False
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProdMovDataGridView.RowsDefaultCellStyle = DataGridViewCellStyle6
        Me.ProdMovDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.ProdMovDataGridView.Size = New System.Drawing.Size(755, 272)
        Me.ProdMovDataGridView.TabIndex = 14
        '
        'LoteTextBox
        '
        Me.LoteTextBox.Location = New System.Drawing.Point(15, 173)
        Me.LoteTextBox.Name = "LoteTextBox"
        Me.LoteTextBox.Size = New System.Drawing.Size(89, 26)
        Me.LoteTextBox.TabIndex = 6
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(19, 151)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(43, 19)
        Me.Label14.TabIndex = 103
        Me.Label14.Text = "Lote"
        '
        'QtdeTextBox
        '
        Me.QtdeTextBox.Location = New System.Drawing.Point(517, 115)
        Me.QtdeTextBox.Name = "QtdeTextBox"
        Me.QtdeTextBox.Size = New System.Drawing.Size(77, 26)
        Me.QtdeTextBox.TabIndex = 5
        Me.QtdeTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(467, 118)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(45, 19)
        Me.Label13.TabIndex = 102
        Me.Label13.Text = "Qtde"
        '
        'DescricaoTextBox
        '
        Me.DescricaoTextBox.Location = New System.Drawing.Point(112, 115)
        Me.DescricaoTextBox.Name = "DescricaoTextBox"
        Me.DescricaoTextBox.Size = New System.Drawing.Size(349, 26)
        Me.DescricaoTextBox.TabIndex = 4
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(18, 119)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(86, 19)
        Me.Label6.TabIndex = 100
        Me.Label6.Text = "Descrição"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(600, 498)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(149, 19)
        Me.Label49.TabIndex = 96
        Me.Label49.Text = "Valor da Operação"
        '
        'OperacaoTextBox
        '
        Me.OperacaoTextBox.Enabled = False
        Me.OperacaoTextBox.Location = New System.Drawing.Point(596, 523)
        Me.OperacaoTextBox.Name = "OperacaoTextBox"
        Me.OperacaoTextBox.Size = New System.Drawing.Size(163, 26)
        Me.OperacaoTextBox.TabIndex = 18
        Me.OperacaoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'IndiceFiscalTextBox
        '
        Me.IndiceFiscalTextBox.Enabled = False
        Me.IndiceFiscalTextBox.Location = New System.Drawing.Point(388, 173)
        Me.IndiceFiscalTextBox.Name = "IndiceFiscalTextBox"
        Me.IndiceFiscalTextBox.Size = New System.Drawing.Size(85, 26)
        Me.IndiceFiscalTextBox.TabIndex = 10
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(387, 148)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(86, 19)
        Me.Label29.TabIndex = 111
        Me.Label29.Text = "Índ. Fiscal"
        '
        'AliquotaTextBox
        '
        Me.AliquotaTextBox.Enabled = False
        Me.AliquotaTextBox.Location = New System.Drawing.Point(299, 173)
        Me.AliquotaTextBox.Name = "AliquotaTextBox"
        Me.AliquotaTextBox.Size = New System.Drawing.Size(84, 26)
        Me.AliquotaTextBox.TabIndex = 9
        Me.AliquotaTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(301, 148)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(72, 19)
        Me.Label28.TabIndex = 110
        Me.Label28.Text = "Alíquota"
        '
        'DescontoTextBox
        '
        Me.DescontoTextBox.Enabled = False
        Me.DescontoTextBox.Location = New System.Drawing.Point(203, 173)
        Me.DescontoTextBox.Name = "DescontoTextBox"
        Me.DescontoTextBox.Size = New System.Drawing.Size(92, 26)
        Me.DescontoTextBox.TabIndex = 8
        Me.DescontoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(203, 148)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(82, 19)
        Me.Label27.TabIndex = 109
        Me.Label27.Text = "Desc. (%)"
        '
        'PrecoTextBox
        '
        Me.PrecoTextBox.Enabled = False
        Me.PrecoTextBox.Location = New System.Drawing.Point(110, 173)
        Me.PrecoTextBox.Name = "PrecoTextBox"
        Me.PrecoTextBox.Size = New System.Drawing.Size(87, 26)
        Me.PrecoTextBox.TabIndex = 7
        Me.PrecoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(115, 148)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(54, 19)
        Me.Label26.TabIndex = 108
        Me.Label26.Text = "Preço"
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(7, 205)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(770, 2)
        Me.Label7.TabIndex = 112
        '
        'F2Button
        '
        Me.F2Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F2Button.Image = CType(resources.GetObject("F2Button.Image"), System.Drawing.Image)
        Me.F2Button.Location = New System.Drawing.Point(663, 164)
        Me.F2Button.Name = "F2Button"
        Me.F2Button.Size = New System.Drawing.Size(102, 34)
        Me.F2Button.TabIndex = 13
        Me.F2Button.Text = "F2- Verifica"
        Me.F2Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F2Button.UseVisualStyleBackColor = True
        '
        'SerieTextBox
        '
        Me.SerieTextBox.Enabled = False
        Me.SerieTextBox.Location = New System.Drawing.Point(219, 73)
        Me.SerieTextBox.Name = "SerieTextBox"
        Me.SerieTextBox.Size = New System.Drawing.Size(51, 26)
        Me.SerieTextBox.TabIndex = 3
        '
        'SerieLabel
        '
        Me.SerieLabel.AutoSize = True
        Me.SerieLabel.Enabled = False
        Me.SerieLabel.Location = New System.Drawing.Point(164, 66)
        Me.SerieLabel.Name = "SerieLabel"
        Me.SerieLabel.Size = New System.Drawing.Size(0, 19)
        Me.SerieLabel.TabIndex = 115
        '
        'DespesasTextBox
        '
        Me.DespesasTextBox.Enabled = False
        Me.DespesasTextBox.Location = New System.Drawing.Point(479, 173)
        Me.DespesasTextBox.Name = "DespesasTextBox"
        Me.DespesasTextBox.Size = New System.Drawing.Size(87, 26)
        Me.DespesasTextBox.TabIndex = 11
        Me.DespesasTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(475, 151)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(85, 19)
        Me.Label8.TabIndex = 117
        Me.Label8.Text = "Despesas"
        '
        'EstoqueLabel
        '
        Me.EstoqueLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.EstoqueLabel.Location = New System.Drawing.Point(682, 115)
        Me.EstoqueLabel.Name = "EstoqueLabel"
        Me.EstoqueLabel.Size = New System.Drawing.Size(86, 25)
        Me.EstoqueLabel.TabIndex = 118
        Me.EstoqueLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(602, 118)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(73, 19)
        Me.Label9.TabIndex = 119
        Me.Label9.Text = "Estoque"
        '
        'BaseSTTextBox
        '
        Me.BaseSTTextBox.Enabled = False
        Me.BaseSTTextBox.Location = New System.Drawing.Point(571, 172)
        Me.BaseSTTextBox.Name = "BaseSTTextBox"
        Me.BaseSTTextBox.Size = New System.Drawing.Size(87, 26)
        Me.BaseSTTextBox.TabIndex = 12
        Me.BaseSTTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(567, 150)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(73, 19)
        Me.Label15.TabIndex = 121
        Me.Label15.Text = "Base ST"
        '
        'FormInv006
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.ControlBox = False
        Me.Controls.Add(Me.BaseSTTextBox)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.EstoqueLabel)
        Me.Controls.Add(Me.DespesasTextBox)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.SerieLabel)
        Me.Controls.Add(Me.SerieTextBox)
        Me.Controls.Add(Me.F2Button)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.IndiceFiscalTextBox)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.AliquotaTextBox)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.DescontoTextBox)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.PrecoTextBox)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.LoteTextBox)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.QtdeTextBox)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.DescricaoTextBox)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.ProdMovDataGridView)
        Me.Controls.Add(Me.OperacaoTextBox)
        Me.Controls.Add(Me.Label49)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.F7Button)
        Me.Controls.Add(Me.F6Button)
        Me.Controls.Add(Me.DescricaoLabel)
        Me.Controls.Add(Me.CodigoTextBox)
        Me.Controls.Add(Me.HistoricoTextBox)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.MovimentoLabel)
        Me.Controls.Add(Me.OcorrenciaComboBox)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MaximumSize = New System.Drawing.Size(800, 600)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "FormInv006"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Movimentação De Produto"
        CType(Me.ProdMovDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents F12Button As Button
    Friend WithEvents F9Button As Button
    Friend WithEvents F7Button As Button
    Friend WithEvents F6Button As Button
    Friend WithEvents DescricaoLabel As Label
    Friend WithEvents CodigoTextBox As TextBox
    Friend WithEvents HistoricoTextBox As TextBox
    Friend WithEvents Label12 As Label
    Friend WithEvents MovimentoLabel As Label
    Friend WithEvents OcorrenciaComboBox As ComboBox
    Friend WithEvents Label11 As Label
End Class
