<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormLucratividade
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    'Ele pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormLucratividade))
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ProdutoDataGridView = New System.Windows.Forms.DataGridView()
        Me.lbl_ultVend = New System.Windows.Forms.Label()
        Me.lbl_curVal = New System.Windows.Forms.Label()
        Me.lbl_qtdLet = New System.Windows.Forms.Label()
        Me.lbl_emb = New System.Windows.Forms.Label()
        Me.lbl_qtdNum = New System.Windows.Forms.Label()
        Me.lbl_rankVal = New System.Windows.Forms.Label()
        Me.lbl_fornecedor = New System.Windows.Forms.Label()
        Me.lbl_val = New System.Windows.Forms.Label()
        Me.lbl_ultComp = New System.Windows.Forms.Label()
        Me.F6Button = New System.Windows.Forms.Button()
        Me.F5Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.ForncedorLabel = New System.Windows.Forms.Label()
        Me.UltcCpaLabel = New System.Windows.Forms.Label()
        Me.UltVdaLabel = New System.Windows.Forms.Label()
        Me.EmbalagemLabel = New System.Windows.Forms.Label()
        Me.ValorLabel = New System.Windows.Forms.Label()
        Me.RankQtdLabel = New System.Windows.Forms.Label()
        Me.RankVlrLabel = New System.Windows.Forms.Label()
        Me.AbcvLabel1 = New System.Windows.Forms.Label()
        Me.AbcqLabel1 = New System.Windows.Forms.Label()
        Me.F7Button = New System.Windows.Forms.Button()
        Me.F4Button = New System.Windows.Forms.Button()
        Me.F2Button = New System.Windows.Forms.Button()
        Me.VendaLabel = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        CType(Me.ProdutoDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(776, 7)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(2, 548)
        Me.Label5.TabIndex = 19
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(8, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 548)
        Me.Label4.TabIndex = 20
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(8, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(770, 2)
        Me.Label3.TabIndex = 21
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(8, 555)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(770, 2)
        Me.Label2.TabIndex = 22
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(8, 141)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(770, 2)
        Me.Label1.TabIndex = 23
        '
        'Label6
        '
        Me.Label6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(8, 192)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(770, 2)
        Me.Label6.TabIndex = 24
        '
        'ProdutoDataGridView
        '
        Me.ProdutoDataGridView.AllowUserToAddRows = False
        Me.ProdutoDataGridView.AllowUserToDeleteRows = False
        Me.ProdutoDataGridView.AllowUserToOrderColumns = True
        Me.ProdutoDataGridView.AllowUserToResizeRows = False
        Me.ProdutoDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProdutoDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.ProdutoDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ProdutoDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ProdutoDataGridView.Location = New System.Drawing.Point(16, 203)
        Me.ProdutoDataGridView.Name = "ProdutoDataGridView"
        Me.ProdutoDataGridView.RowHeadersVisible = False
        Me.ProdutoDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ProdutoDataGridView.Size = New System.Drawing.Size(754, 344)
        Me.ProdutoDataGridView.TabIndex = 7
        '
        'lbl_ultVend
        '
        Me.lbl_ultVend.AutoSize = True
        Me.lbl_ultVend.Location = New System.Drawing.Point(18, 62)
        Me.lbl_ultVend.Name = "lbl_ultVend"
        Me.lbl_ultVend.Size = New System.Drawing.Size(109, 19)
        Me.lbl_ultVend.TabIndex = 33
        Me.lbl_ultVend.Text = "Ultima Venda"
        '
        'lbl_curVal
        '
        Me.lbl_curVal.AutoSize = True
        Me.lbl_curVal.Location = New System.Drawing.Point(450, 95)
        Me.lbl_curVal.Name = "lbl_curVal"
        Me.lbl_curVal.Size = New System.Drawing.Size(102, 19)
        Me.lbl_curVal.TabIndex = 32
        Me.lbl_curVal.Text = "Curva  Valor"
        '
        'lbl_qtdLet
        '
        Me.lbl_qtdLet.AutoSize = True
        Me.lbl_qtdLet.Location = New System.Drawing.Point(640, 95)
        Me.lbl_qtdLet.Name = "lbl_qtdLet"
        Me.lbl_qtdLet.Size = New System.Drawing.Size(45, 19)
        Me.lbl_qtdLet.TabIndex = 31
        Me.lbl_qtdLet.Text = "Qtde"
        '
        'lbl_emb
        '
        Me.lbl_emb.AutoSize = True
        Me.lbl_emb.Location = New System.Drawing.Point(18, 100)
        Me.lbl_emb.Name = "lbl_emb"
        Me.lbl_emb.Size = New System.Drawing.Size(99, 19)
        Me.lbl_emb.TabIndex = 30
        Me.lbl_emb.Text = "Embalagem"
        '
        'lbl_qtdNum
        '
        Me.lbl_qtdNum.AutoSize = True
        Me.lbl_qtdNum.Location = New System.Drawing.Point(638, 63)
        Me.lbl_qtdNum.Name = "lbl_qtdNum"
        Me.lbl_qtdNum.Size = New System.Drawing.Size(45, 19)
        Me.lbl_qtdNum.TabIndex = 29
        Me.lbl_qtdNum.Text = "Qtde"
        '
        'lbl_rankVal
        '
        Me.lbl_rankVal.AutoSize = True
        Me.lbl_rankVal.Location = New System.Drawing.Point(435, 63)
        Me.lbl_rankVal.Name = "lbl_rankVal"
        Me.lbl_rankVal.Size = New System.Drawing.Size(120, 19)
        Me.lbl_rankVal.TabIndex = 28
        Me.lbl_rankVal.Text = "Ranking  Valor"
        '
        'lbl_fornecedor
        '
        Me.lbl_fornecedor.AutoSize = True
        Me.lbl_fornecedor.Location = New System.Drawing.Point(269, 20)
        Me.lbl_fornecedor.Name = "lbl_fornecedor"
        Me.lbl_fornecedor.Size = New System.Drawing.Size(98, 19)
        Me.lbl_fornecedor.TabIndex = 27
        Me.lbl_fornecedor.Text = "Fornecedor"
        '
        'lbl_val
        '
        Me.lbl_val.AutoSize = True
        Me.lbl_val.Location = New System.Drawing.Point(269, 65)
        Me.lbl_val.Name = "lbl_val"
        Me.lbl_val.Size = New System.Drawing.Size(48, 19)
        Me.lbl_val.TabIndex = 34
        Me.lbl_val.Text = "Valor"
        '
        'lbl_ultComp
        '
        Me.lbl_ultComp.AutoSize = True
        Me.lbl_ultComp.Location = New System.Drawing.Point(18, 20)
        Me.lbl_ultComp.Name = "lbl_ultComp"
        Me.lbl_ultComp.Size = New System.Drawing.Size(122, 19)
        Me.lbl_ultComp.TabIndex = 26
        Me.lbl_ultComp.Text = "Última Compra"
        '
        'F6Button
        '
        Me.F6Button.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F6Button.Image = CType(resources.GetObject("F6Button.Image"), System.Drawing.Image)
        Me.F6Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F6Button.Location = New System.Drawing.Point(390, 150)
        Me.F6Button.Name = "F6Button"
        Me.F6Button.Size = New System.Drawing.Size(89, 33)
        Me.F6Button.TabIndex = 4
        Me.F6Button.Text = "F6"
        Me.F6Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F6Button.UseVisualStyleBackColor = True
        '
        'F5Button
        '
        Me.F5Button.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F5Button.Image = CType(resources.GetObject("F5Button.Image"), System.Drawing.Image)
        Me.F5Button.Location = New System.Drawing.Point(295, 150)
        Me.F5Button.Name = "F5Button"
        Me.F5Button.Size = New System.Drawing.Size(89, 33)
        Me.F5Button.TabIndex = 3
        Me.F5Button.Text = "F5"
        Me.F5Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F5Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F5Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(580, 150)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(89, 33)
        Me.F9Button.TabIndex = 6
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'ForncedorLabel
        '
        Me.ForncedorLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ForncedorLabel.Location = New System.Drawing.Point(373, 15)
        Me.ForncedorLabel.Name = "ForncedorLabel"
        Me.ForncedorLabel.Size = New System.Drawing.Size(393, 27)
        Me.ForncedorLabel.TabIndex = 39
        '
        'UltcCpaLabel
        '
        Me.UltcCpaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.UltcCpaLabel.Location = New System.Drawing.Point(153, 16)
        Me.UltcCpaLabel.Name = "UltcCpaLabel"
        Me.UltcCpaLabel.Size = New System.Drawing.Size(96, 27)
        Me.UltcCpaLabel.TabIndex = 40
        '
        'UltVdaLabel
        '
        Me.UltVdaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.UltVdaLabel.Location = New System.Drawing.Point(153, 61)
        Me.UltVdaLabel.Name = "UltVdaLabel"
        Me.UltVdaLabel.Size = New System.Drawing.Size(96, 27)
        Me.UltVdaLabel.TabIndex = 41
        '
        'EmbalagemLabel
        '
        Me.EmbalagemLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.EmbalagemLabel.Location = New System.Drawing.Point(153, 99)
        Me.EmbalagemLabel.Name = "EmbalagemLabel"
        Me.EmbalagemLabel.Size = New System.Drawing.Size(96, 27)
        Me.EmbalagemLabel.TabIndex = 42
        Me.EmbalagemLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ValorLabel
        '
        Me.ValorLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ValorLabel.Location = New System.Drawing.Point(327, 61)
        Me.ValorLabel.Name = "ValorLabel"
        Me.ValorLabel.Size = New System.Drawing.Size(96, 27)
        Me.ValorLabel.TabIndex = 43
        Me.ValorLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'RankQtdLabel
        '
        Me.RankQtdLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.RankQtdLabel.Location = New System.Drawing.Point(694, 58)
        Me.RankQtdLabel.Name = "RankQtdLabel"
        Me.RankQtdLabel.Size = New System.Drawing.Size(72, 27)
        Me.RankQtdLabel.TabIndex = 44
        Me.RankQtdLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'RankVlrLabel
        '
        Me.RankVlrLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.RankVlrLabel.Location = New System.Drawing.Point(560, 62)
        Me.RankVlrLabel.Name = "RankVlrLabel"
        Me.RankVlrLabel.Size = New System.Drawing.Size(72, 27)
        Me.RankVlrLabel.TabIndex = 45
        Me.RankVlrLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AbcvLabel1
        '
        Me.AbcvLabel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.AbcvLabel1.Location = New System.Drawing.Point(561, 94)
        Me.AbcvLabel1.Name = "AbcvLabel1"
        Me.AbcvLabel1.Size = New System.Drawing.Size(41, 27)
        Me.AbcvLabel1.TabIndex = 46
        '
        'AbcqLabel1
        '
        Me.AbcqLabel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.AbcqLabel1.Location = New System.Drawing.Point(694, 95)
        Me.AbcqLabel1.Name = "AbcqLabel1"
        Me.AbcqLabel1.Size = New System.Drawing.Size(41, 27)
        Me.AbcqLabel1.TabIndex = 47
        '
        'F7Button
        '
        Me.F7Button.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F7Button.Image = CType(resources.GetObject("F7Button.Image"), System.Drawing.Image)
        Me.F7Button.Location = New System.Drawing.Point(485, 150)
        Me.F7Button.Name = "F7Button"
        Me.F7Button.Size = New System.Drawing.Size(89, 33)
        Me.F7Button.TabIndex = 5
        Me.F7Button.Text = "F7"
        Me.F7Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F7Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F7Button.UseVisualStyleBackColor = True
        '
        'F4Button
        '
        Me.F4Button.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F4Button.Location = New System.Drawing.Point(200, 150)
        Me.F4Button.Name = "F4Button"
        Me.F4Button.Size = New System.Drawing.Size(89, 33)
        Me.F4Button.TabIndex = 2
        Me.F4Button.Text = "F4 - Totais"
        Me.F4Button.UseVisualStyleBackColor = True
        '
        'F2Button
        '
        Me.F2Button.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F2Button.Location = New System.Drawing.Point(105, 150)
        Me.F2Button.Name = "F2Button"
        Me.F2Button.Size = New System.Drawing.Size(89, 33)
        Me.F2Button.TabIndex = 0
        Me.F2Button.Text = "F2-Detalhes"
        Me.F2Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F2Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F2Button.UseVisualStyleBackColor = True
        '
        'VendaLabel
        '
        Me.VendaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VendaLabel.ForeColor = System.Drawing.Color.Black
        Me.VendaLabel.Location = New System.Drawing.Point(336, 96)
        Me.VendaLabel.Name = "VendaLabel"
        Me.VendaLabel.Size = New System.Drawing.Size(87, 27)
        Me.VendaLabel.TabIndex = 54
        Me.VendaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(263, 99)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(66, 19)
        Me.Label16.TabIndex = 53
        Me.Label16.Text = "Vendas"
        '
        'FormLucratividade
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.Controls.Add(Me.VendaLabel)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.F2Button)
        Me.Controls.Add(Me.F4Button)
        Me.Controls.Add(Me.F7Button)
        Me.Controls.Add(Me.AbcqLabel1)
        Me.Controls.Add(Me.AbcvLabel1)
        Me.Controls.Add(Me.RankVlrLabel)
        Me.Controls.Add(Me.RankQtdLabel)
        Me.Controls.Add(Me.ValorLabel)
        Me.Controls.Add(Me.EmbalagemLabel)
        Me.Controls.Add(Me.UltVdaLabel)
        Me.Controls.Add(Me.UltcCpaLabel)
        Me.Controls.Add(Me.ForncedorLabel)
        Me.Controls.Add(Me.F6Button)
        Me.Controls.Add(Me.F5Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.lbl_ultVend)
        Me.Controls.Add(Me.lbl_curVal)
        Me.Controls.Add(Me.lbl_qtdLet)
        Me.Controls.Add(Me.lbl_emb)
        Me.Controls.Add(Me.lbl_qtdNum)
        Me.Controls.Add(Me.lbl_rankVal)
        Me.Controls.Add(Me.lbl_fornecedor)
        Me.Controls.Add(Me.lbl_val)
        Me.Controls.Add(Me.lbl_ultComp)
        Me.Controls.Add(Me.ProdutoDataGridView)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label5)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MaximizeBox = False
        Me.Name = "FormLucratividade"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Lucratividade"
        CType(Me.ProdutoDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ProdutoDataGridView As System.Windows.Forms.DataGridView
    Private WithEvents lbl_ultVend As System.Windows.Forms.Label
    Private WithEvents lbl_curVal As System.Windows.Forms.Label
    Private WithEvents lbl_qtdLet As System.Windows.Forms.Label
    Private WithEvents lbl_emb As System.Windows.Forms.Label
    Private WithEvents lbl_qtdNum As System.Windows.Forms.Label
    Private WithEvents lbl_rankVal As System.Windows.Forms.Label
    Private WithEvents lbl_fornecedor As System.Windows.Forms.Label
    Private WithEvents lbl_val As System.Windows.Forms.Label
    Private WithEvents lbl_ultComp As System.Windows.Forms.Label
    Private WithEvents F6Button As System.Windows.Forms.Button
    Private WithEvents F5Button As System.Windows.Forms.Button
    Private WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents ForncedorLabel As System.Windows.Forms.Label
    Friend WithEvents UltcCpaLabel As System.Windows.Forms.Label
    Friend WithEvents UltVdaLabel As System.Windows.Forms.Label
    Friend WithEvents EmbalagemLabel As System.Windows.Forms.Label
    Friend WithEvents ValorLabel As System.Windows.Forms.Label
    Friend WithEvents RankQtdLabel As System.Windows.Forms.Label
    Friend WithEvents RankVlrLabel As System.Windows.Forms.Label
    Friend WithEvents AbcvLabel1 As System.Windows.Forms.Label
    Friend WithEvents AbcqLabel1 As System.Windows.Forms.Label
    Private WithEvents F7Button As System.Windows.Forms.Button
    Private WithEvents F4Button As System.Windows.Forms.Button
    Private WithEvents F2Button As System.Windows.Forms.Button
    Friend WithEvents VendaLabel As System.Windows.Forms.Label
    Private WithEvents Label16 As Label
End Class
