<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDuracao
	Inherits System.Windows.Forms.Form

	'Descartar substituições de formulário para limpar a lista de componentes.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	'Exigido pelo Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
	'Pode ser modificado usando o Windows Form Designer.  
	'Não o modifique usando o editor de códigos.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDuracao))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.QtdReceitaTextBox = New System.Windows.Forms.TextBox()
        Me.QtdAdquiridaTextBox = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.UtilizaDiaTextBox = New System.Windows.Forms.TextBox()
        Me.QtdAplicadaTextBox = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.DuracaoTextBox = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ViaAplicacaoComboBox = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.GotasLabel = New System.Windows.Forms.Label()
        Me.mlLabel = New System.Windows.Forms.Label()
        Me.LoteDataGridView = New System.Windows.Forms.DataGridView()
        Me.NRO_LOTE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.QTD_PEDIDO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DTA_VENCIMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DTA_FABRICACAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NRO_MOVIMENTACAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DTA_MOVIMENTACAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.LoteDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(5, 5)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(486, 2)
        Me.Label1.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(5, 233)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(486, 2)
        Me.Label2.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(5, 6)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(2, 229)
        Me.Label3.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(489, 6)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 229)
        Me.Label4.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(5, 187)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(486, 2)
        Me.Label5.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(14, 11)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(94, 36)
        Me.Label6.TabIndex = 37
        Me.Label6.Text = "Quantidade da Receita"
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(165, 12)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(93, 36)
        Me.Label7.TabIndex = 38
        Me.Label7.Text = "Quantidade Adquirida"
        '
        'QtdReceitaTextBox
        '
        Me.QtdReceitaTextBox.Enabled = False
        Me.QtdReceitaTextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QtdReceitaTextBox.Location = New System.Drawing.Point(16, 51)
        Me.QtdReceitaTextBox.MaxLength = 7
        Me.QtdReceitaTextBox.Name = "QtdReceitaTextBox"
        Me.QtdReceitaTextBox.Size = New System.Drawing.Size(86, 25)
        Me.QtdReceitaTextBox.TabIndex = 0
        '
        'QtdAdquiridaTextBox
        '
        Me.QtdAdquiridaTextBox.Enabled = False
        Me.QtdAdquiridaTextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QtdAdquiridaTextBox.Location = New System.Drawing.Point(162, 52)
        Me.QtdAdquiridaTextBox.MaxLength = 10
        Me.QtdAdquiridaTextBox.Name = "QtdAdquiridaTextBox"
        Me.QtdAdquiridaTextBox.Size = New System.Drawing.Size(100, 25)
        Me.QtdAdquiridaTextBox.TabIndex = 1
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(12, 79)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(122, 18)
        Me.Label8.TabIndex = 43
        Me.Label8.Text = "Utilização Diária"
        '
        'UtilizaDiaTextBox
        '
        Me.UtilizaDiaTextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UtilizaDiaTextBox.Location = New System.Drawing.Point(16, 100)
        Me.UtilizaDiaTextBox.MaxLength = 7
        Me.UtilizaDiaTextBox.Name = "UtilizaDiaTextBox"
        Me.UtilizaDiaTextBox.Size = New System.Drawing.Size(86, 25)
        Me.UtilizaDiaTextBox.TabIndex = 2
        '
        'QtdAplicadaTextBox
        '
        Me.QtdAplicadaTextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QtdAplicadaTextBox.Location = New System.Drawing.Point(16, 154)
        Me.QtdAplicadaTextBox.MaxLength = 7
        Me.QtdAplicadaTextBox.Name = "QtdAplicadaTextBox"
        Me.QtdAplicadaTextBox.Size = New System.Drawing.Size(86, 25)
        Me.QtdAplicadaTextBox.TabIndex = 5
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(12, 133)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(152, 18)
        Me.Label9.TabIndex = 45
        Me.Label9.Text = "Quantidade Aplicada"
        '
        'DuracaoTextBox
        '
        Me.DuracaoTextBox.Enabled = False
        Me.DuracaoTextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DuracaoTextBox.ForeColor = System.Drawing.Color.Red
        Me.DuracaoTextBox.Location = New System.Drawing.Point(162, 100)
        Me.DuracaoTextBox.MaxLength = 3
        Me.DuracaoTextBox.Name = "DuracaoTextBox"
        Me.DuracaoTextBox.Size = New System.Drawing.Size(93, 25)
        Me.DuracaoTextBox.TabIndex = 3
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Red
        Me.Label10.Location = New System.Drawing.Point(158, 79)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(67, 18)
        Me.Label10.TabIndex = 47
        Me.Label10.Text = "Duração"
        '
        'ViaAplicacaoComboBox
        '
        Me.ViaAplicacaoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ViaAplicacaoComboBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ViaAplicacaoComboBox.FormattingEnabled = True
        Me.ViaAplicacaoComboBox.Location = New System.Drawing.Point(191, 154)
        Me.ViaAplicacaoComboBox.Name = "ViaAplicacaoComboBox"
        Me.ViaAplicacaoComboBox.Size = New System.Drawing.Size(234, 26)
        Me.ViaAplicacaoComboBox.TabIndex = 6
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(187, 133)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(121, 18)
        Me.Label12.TabIndex = 52
        Me.Label12.Text = "Via de Aplicação"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(257, 103)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(39, 18)
        Me.Label13.TabIndex = 53
        Me.Label13.Text = "Dias"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(104, 157)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(24, 18)
        Me.Label14.TabIndex = 56
        Me.Label14.Text = "ml"
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.Location = New System.Drawing.Point(250, 194)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(91, 35)
        Me.F12Button.TabIndex = 7
        Me.F12Button.Text = "F12"
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.Location = New System.Drawing.Point(153, 193)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(91, 35)
        Me.F9Button.TabIndex = 8
        Me.F9Button.Text = "F9"
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'GotasLabel
        '
        Me.GotasLabel.AutoSize = True
        Me.GotasLabel.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GotasLabel.Location = New System.Drawing.Point(104, 103)
        Me.GotasLabel.Name = "GotasLabel"
        Me.GotasLabel.Size = New System.Drawing.Size(50, 18)
        Me.GotasLabel.TabIndex = 57
        Me.GotasLabel.Text = "Gotas"
        '
        'mlLabel
        '
        Me.mlLabel.AutoSize = True
        Me.mlLabel.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mlLabel.Location = New System.Drawing.Point(261, 55)
        Me.mlLabel.Name = "mlLabel"
        Me.mlLabel.Size = New System.Drawing.Size(24, 18)
        Me.mlLabel.TabIndex = 58
        Me.mlLabel.Text = "ml"
        Me.mlLabel.Visible = False
        '
        'LoteDataGridView
        '
        Me.LoteDataGridView.AllowUserToAddRows = False
        Me.LoteDataGridView.AllowUserToDeleteRows = False
        Me.LoteDataGridView.AllowUserToResizeRows = False
        Me.LoteDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.LoteDataGridView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.LoteDataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.LoteDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LoteDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NRO_LOTE, Me.QTD_PEDIDO, Me.DTA_VENCIMENTO, Me.DTA_FABRICACAO, Me.NRO_MOVIMENTACAO, Me.DTA_MOVIMENTACAO})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.LoteDataGridView.DefaultCellStyle = DataGridViewCellStyle2
        Me.LoteDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.LoteDataGridView.Location = New System.Drawing.Point(302, 12)
        Me.LoteDataGridView.MultiSelect = False
        Me.LoteDataGridView.Name = "LoteDataGridView"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.LoteDataGridView.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.LoteDataGridView.RowHeadersVisible = False
        Me.LoteDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.LoteDataGridView.Size = New System.Drawing.Size(180, 118)
        Me.LoteDataGridView.TabIndex = 4
        '
        'NRO_LOTE
        '
        Me.NRO_LOTE.HeaderText = "LOTE"
        Me.NRO_LOTE.MaxInputLength = 20
        Me.NRO_LOTE.Name = "NRO_LOTE"
        Me.NRO_LOTE.Width = 105
        '
        'QTD_PEDIDO
        '
        Me.QTD_PEDIDO.HeaderText = "QUANT."
        Me.QTD_PEDIDO.MaxInputLength = 20
        Me.QTD_PEDIDO.Name = "QTD_PEDIDO"
        Me.QTD_PEDIDO.Width = 63
        '
        'DTA_VENCIMENTO
        '
        Me.DTA_VENCIMENTO.HeaderText = "Venc."
        Me.DTA_VENCIMENTO.Name = "DTA_VENCIMENTO"
        Me.DTA_VENCIMENTO.Visible = False
        '
        'DTA_FABRICACAO
        '
        Me.DTA_FABRICACAO.HeaderText = "Fab."
        Me.DTA_FABRICACAO.Name = "DTA_FABRICACAO"
        Me.DTA_FABRICACAO.Visible = False
        '
        'NRO_MOVIMENTACAO
        '
        Me.NRO_MOVIMENTACAO.HeaderText = "MOV"
        Me.NRO_MOVIMENTACAO.Name = "NRO_MOVIMENTACAO"
        Me.NRO_MOVIMENTACAO.Visible = False
        '
        'DTA_MOVIMENTACAO
        '
        Me.DTA_MOVIMENTACAO.HeaderText = "DTAMOV"
        Me.DTA_MOVIMENTACAO.Name = "DTA_MOVIMENTACAO"
        Me.DTA_MOVIMENTACAO.Visible = False
        '
        'FormDuracao
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(494, 239)
        Me.ControlBox = False
        Me.Controls.Add(Me.mlLabel)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.GotasLabel)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.ViaAplicacaoComboBox)
        Me.Controls.Add(Me.DuracaoTextBox)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.QtdAplicadaTextBox)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.UtilizaDiaTextBox)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.QtdAdquiridaTextBox)
        Me.Controls.Add(Me.QtdReceitaTextBox)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LoteDataGridView)
        Me.KeyPreview = True
        Me.MaximumSize = New System.Drawing.Size(510, 278)
        Me.MinimumSize = New System.Drawing.Size(510, 278)
        Me.Name = "FormDuracao"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Duração"
        CType(Me.LoteDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents QtdAplicadaTextBox As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents DuracaoTextBox As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents ViaAplicacaoComboBox As ComboBox
    Friend WithEvents Label12 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents F12Button As Button
    Friend WithEvents F9Button As Button
    Friend WithEvents GotasLabel As Label
    Public WithEvents QtdReceitaTextBox As TextBox
    Friend WithEvents QtdAdquiridaTextBox As TextBox
    Public WithEvents UtilizaDiaTextBox As TextBox
    Friend WithEvents mlLabel As Label
    Friend WithEvents LoteDataGridView As DataGridView
    Friend WithEvents NRO_LOTE As DataGridViewTextBoxColumn
    Friend WithEvents QTD_PEDIDO As DataGridViewTextBoxColumn
    Friend WithEvents DTA_VENCIMENTO As DataGridViewTextBoxColumn
    Friend WithEvents DTA_FABRICACAO As DataGridViewTextBoxColumn
    Friend WithEvents NRO_MOVIMENTACAO As DataGridViewTextBoxColumn
    Friend WithEvents DTA_MOVIMENTACAO As DataGridViewTextBoxColumn
End Class
