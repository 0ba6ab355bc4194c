<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormVisualiza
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
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormVisualiza))
        Me.DadosDataGridView = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.F5Button = New System.Windows.Forms.Button()
        Me.F6Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.MargemLabel = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.custoLabel = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.VendaLabel = New System.Windows.Forms.Label()
        Me.CompraLabel = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.LinhaLabel = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Atributo2Label = New System.Windows.Forms.Label()
        Me.Atributo1Label = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.FabricanteLabel = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ProdutoLabel = New System.Windows.Forms.Label()
        CType(Me.DadosDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DadosDataGridView
        '
        Me.DadosDataGridView.AllowUserToAddRows = False
        Me.DadosDataGridView.AllowUserToDeleteRows = False
        Me.DadosDataGridView.AllowUserToOrderColumns = True
        Me.DadosDataGridView.AllowUserToResizeRows = False
        Me.DadosDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DadosDataGridView.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle17.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle17.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle17.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle17.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle17.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle17.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DadosDataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle17
        Me.DadosDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle18.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle18.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle18.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle18.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle18.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle18.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DadosDataGridView.DefaultCellStyle = DataGridViewCellStyle18
        Me.DadosDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DadosDataGridView.Location = New System.Drawing.Point(15, 116)
        Me.DadosDataGridView.Name = "DadosDataGridView"
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle19.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle19.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle19.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle19.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle19.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle19.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DadosDataGridView.RowHeadersDefaultCellStyle = DataGridViewCellStyle19
        Me.DadosDataGridView.RowHeadersVisible = False
        DataGridViewCellStyle20.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DadosDataGridView.RowsDefaultCellStyle = DataGridViewCellStyle20
        Me.DadosDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DadosDataGridView.Size = New System.Drawing.Size(753, 385)
        Me.DadosDataGridView.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(8, 553)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(768, 2)
        Me.Label1.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(8, 7)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(768, 2)
        Me.Label2.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(8, 507)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(768, 2)
        Me.Label3.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(8, 7)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 548)
        Me.Label4.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(774, 7)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(2, 548)
        Me.Label5.TabIndex = 5
        '
        'F5Button
        '
        Me.F5Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F5Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F5Button.Image = CType(resources.GetObject("F5Button.Image"), System.Drawing.Image)
        Me.F5Button.Location = New System.Drawing.Point(202, 517)
        Me.F5Button.Name = "F5Button"
        Me.F5Button.Size = New System.Drawing.Size(75, 27)
        Me.F5Button.TabIndex = 6
        Me.F5Button.Text = "F5"
        Me.F5Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F5Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F5Button.UseVisualStyleBackColor = True
        '
        'F6Button
        '
        Me.F6Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F6Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F6Button.Image = CType(resources.GetObject("F6Button.Image"), System.Drawing.Image)
        Me.F6Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F6Button.Location = New System.Drawing.Point(296, 517)
        Me.F6Button.Name = "F6Button"
        Me.F6Button.Size = New System.Drawing.Size(75, 27)
        Me.F6Button.TabIndex = 7
        Me.F6Button.Text = "F6"
        Me.F6Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F6Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(394, 517)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 27)
        Me.F9Button.TabIndex = 8
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F12Button
        '
        Me.F12Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(493, 517)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(75, 27)
        Me.F12Button.TabIndex = 9
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'MargemLabel
        '
        Me.MargemLabel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.MargemLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.MargemLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.MargemLabel.Location = New System.Drawing.Point(298, 79)
        Me.MargemLabel.Name = "MargemLabel"
        Me.MargemLabel.Size = New System.Drawing.Size(86, 19)
        Me.MargemLabel.TabIndex = 50
        Me.MargemLabel.Text = "0,00"
        Me.MargemLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label20
        '
        Me.Label20.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(222, 79)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(70, 19)
        Me.Label20.TabIndex = 49
        Me.Label20.Text = "Margem"
        '
        'custoLabel
        '
        Me.custoLabel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.custoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.custoLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.custoLabel.Location = New System.Drawing.Point(678, 79)
        Me.custoLabel.Name = "custoLabel"
        Me.custoLabel.Size = New System.Drawing.Size(86, 19)
        Me.custoLabel.TabIndex = 48
        Me.custoLabel.Text = "0,00"
        Me.custoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label18
        '
        Me.Label18.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(617, 79)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(55, 19)
        Me.Label18.TabIndex = 47
        Me.Label18.Text = "Custo"
        '
        'VendaLabel
        '
        Me.VendaLabel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.VendaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VendaLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.VendaLabel.Location = New System.Drawing.Point(493, 79)
        Me.VendaLabel.Name = "VendaLabel"
        Me.VendaLabel.Size = New System.Drawing.Size(86, 19)
        Me.VendaLabel.TabIndex = 46
        Me.VendaLabel.Text = "0,00"
        Me.VendaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CompraLabel
        '
        Me.CompraLabel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.CompraLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CompraLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.CompraLabel.Location = New System.Drawing.Point(98, 79)
        Me.CompraLabel.Name = "CompraLabel"
        Me.CompraLabel.Size = New System.Drawing.Size(86, 19)
        Me.CompraLabel.TabIndex = 45
        Me.CompraLabel.Text = "0,00"
        Me.CompraLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label14
        '
        Me.Label14.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(430, 79)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(57, 19)
        Me.Label14.TabIndex = 44
        Me.Label14.Text = "Venda"
        '
        'Label10
        '
        Me.Label10.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(16, 79)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(70, 19)
        Me.Label10.TabIndex = 43
        Me.Label10.Text = "Compra"
        '
        'LinhaLabel
        '
        Me.LinhaLabel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.LinhaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LinhaLabel.Location = New System.Drawing.Point(98, 42)
        Me.LinhaLabel.Name = "LinhaLabel"
        Me.LinhaLabel.Size = New System.Drawing.Size(313, 24)
        Me.LinhaLabel.TabIndex = 42
        Me.LinhaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label15
        '
        Me.Label15.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(16, 45)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(52, 19)
        Me.Label15.TabIndex = 41
        Me.Label15.Text = "Linha"
        '
        'Atributo2Label
        '
        Me.Atributo2Label.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Atributo2Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Atributo2Label.Location = New System.Drawing.Point(646, 42)
        Me.Atributo2Label.Name = "Atributo2Label"
        Me.Atributo2Label.Size = New System.Drawing.Size(122, 24)
        Me.Atributo2Label.TabIndex = 40
        Me.Atributo2Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Atributo1Label
        '
        Me.Atributo1Label.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Atributo1Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Atributo1Label.Location = New System.Drawing.Point(517, 42)
        Me.Atributo1Label.Name = "Atributo1Label"
        Me.Atributo1Label.Size = New System.Drawing.Size(122, 24)
        Me.Atributo1Label.TabIndex = 39
        Me.Atributo1Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(417, 47)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(79, 19)
        Me.Label12.TabIndex = 38
        Me.Label12.Text = "Atributos"
        '
        'FabricanteLabel
        '
        Me.FabricanteLabel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.FabricanteLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FabricanteLabel.Location = New System.Drawing.Point(517, 12)
        Me.FabricanteLabel.Name = "FabricanteLabel"
        Me.FabricanteLabel.Size = New System.Drawing.Size(251, 24)
        Me.FabricanteLabel.TabIndex = 37
        Me.FabricanteLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(417, 15)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(90, 19)
        Me.Label9.TabIndex = 36
        Me.Label9.Text = "Fabricante"
        '
        'Label8
        '
        Me.Label8.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(16, 15)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(71, 19)
        Me.Label8.TabIndex = 35
        Me.Label8.Text = "Produto"
        '
        'Label6
        '
        Me.Label6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(8, 111)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(768, 2)
        Me.Label6.TabIndex = 52
        '
        'ProdutoLabel
        '
        Me.ProdutoLabel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.ProdutoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ProdutoLabel.Location = New System.Drawing.Point(98, 12)
        Me.ProdutoLabel.Name = "ProdutoLabel"
        Me.ProdutoLabel.Size = New System.Drawing.Size(313, 24)
        Me.ProdutoLabel.TabIndex = 53
        Me.ProdutoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FormVisualiza
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.Controls.Add(Me.ProdutoLabel)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.MargemLabel)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.custoLabel)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.VendaLabel)
        Me.Controls.Add(Me.CompraLabel)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.LinhaLabel)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Atributo2Label)
        Me.Controls.Add(Me.Atributo1Label)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.FabricanteLabel)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.F6Button)
        Me.Controls.Add(Me.F5Button)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DadosDataGridView)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "FormVisualiza"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Seleção De Produto(s)"
        CType(Me.DadosDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents DadosDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents F5Button As System.Windows.Forms.Button
    Friend WithEvents F6Button As System.Windows.Forms.Button
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents MargemLabel As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents custoLabel As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents VendaLabel As System.Windows.Forms.Label
    Friend WithEvents CompraLabel As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents LinhaLabel As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Atributo2Label As System.Windows.Forms.Label
    Friend WithEvents Atributo1Label As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents FabricanteLabel As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ProdutoLabel As System.Windows.Forms.Label
End Class
