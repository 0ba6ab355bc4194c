<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormExpedicao
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormExpedicao))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F3Button = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ProdutoDataGridView = New System.Windows.Forms.DataGridView()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.OrcamentoTextBox = New System.Windows.Forms.TextBox()
        Me.VendedorTextBox = New System.Windows.Forms.TextBox()
        Me.ClienteTextBox = New System.Windows.Forms.TextBox()
        Me.DependenteTextBox = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.DtaOrcTextBox = New System.Windows.Forms.TextBox()
        Me.ProdutoTextBox = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.QuantidadeTextBox = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.LoteTextBox = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.F7Button = New System.Windows.Forms.Button()
        Me.F4Button = New System.Windows.Forms.Button()
        CType(Me.ProdutoDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(7, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(771, 2)
        Me.Label1.TabIndex = 0
        '
        'F12Button
        '
        Me.F12Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F12Button.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(505, 516)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(77, 34)
        Me.F12Button.TabIndex = 13
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(7, 557)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(771, 2)
        Me.Label2.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(7, 509)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(771, 2)
        Me.Label3.TabIndex = 3
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F9Button.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(424, 516)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(77, 34)
        Me.F9Button.TabIndex = 12
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F3Button
        '
        Me.F3Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F3Button.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F3Button.Image = CType(resources.GetObject("F3Button.Image"), System.Drawing.Image)
        Me.F3Button.Location = New System.Drawing.Point(179, 516)
        Me.F3Button.Name = "F3Button"
        Me.F3Button.Size = New System.Drawing.Size(77, 34)
        Me.F3Button.TabIndex = 9
        Me.F3Button.Text = "F3"
        Me.F3Button.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.F3Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F3Button.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(5, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 554)
        Me.Label4.TabIndex = 6
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(776, 4)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(2, 554)
        Me.Label5.TabIndex = 7
        '
        'Label6
        '
        Me.Label6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(5, 166)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(771, 2)
        Me.Label6.TabIndex = 8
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
        Me.ProdutoDataGridView.Location = New System.Drawing.Point(13, 171)
        Me.ProdutoDataGridView.Name = "ProdutoDataGridView"
        Me.ProdutoDataGridView.RowHeadersVisible = False
        Me.ProdutoDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ProdutoDataGridView.Size = New System.Drawing.Size(757, 332)
        Me.ProdutoDataGridView.TabIndex = 8
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(12, 18)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(100, 21)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "Orçamento"
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(13, 52)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(77, 21)
        Me.Label8.TabIndex = 11
        Me.Label8.Text = "Cliente"
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(389, 19)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(88, 21)
        Me.Label9.TabIndex = 12
        Me.Label9.Text = "Vendedor"
        '
        'OrcamentoTextBox
        '
        Me.OrcamentoTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OrcamentoTextBox.Location = New System.Drawing.Point(129, 15)
        Me.OrcamentoTextBox.Name = "OrcamentoTextBox"
        Me.OrcamentoTextBox.Size = New System.Drawing.Size(90, 26)
        Me.OrcamentoTextBox.TabIndex = 0
        Me.OrcamentoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'VendedorTextBox
        '
        Me.VendedorTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VendedorTextBox.Enabled = False
        Me.VendedorTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VendedorTextBox.Location = New System.Drawing.Point(483, 15)
        Me.VendedorTextBox.Name = "VendedorTextBox"
        Me.VendedorTextBox.Size = New System.Drawing.Size(287, 26)
        Me.VendedorTextBox.TabIndex = 2
        Me.VendedorTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ClienteTextBox
        '
        Me.ClienteTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ClienteTextBox.Enabled = False
        Me.ClienteTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ClienteTextBox.Location = New System.Drawing.Point(129, 47)
        Me.ClienteTextBox.Name = "ClienteTextBox"
        Me.ClienteTextBox.Size = New System.Drawing.Size(641, 26)
        Me.ClienteTextBox.TabIndex = 3
        '
        'DependenteTextBox
        '
        Me.DependenteTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DependenteTextBox.Enabled = False
        Me.DependenteTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DependenteTextBox.Location = New System.Drawing.Point(129, 79)
        Me.DependenteTextBox.Name = "DependenteTextBox"
        Me.DependenteTextBox.Size = New System.Drawing.Size(641, 26)
        Me.DependenteTextBox.TabIndex = 4
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(13, 82)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(110, 21)
        Me.Label10.TabIndex = 16
        Me.Label10.Text = "Dependente"
        '
        'DtaOrcTextBox
        '
        Me.DtaOrcTextBox.Enabled = False
        Me.DtaOrcTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DtaOrcTextBox.Location = New System.Drawing.Point(225, 14)
        Me.DtaOrcTextBox.Name = "DtaOrcTextBox"
        Me.DtaOrcTextBox.Size = New System.Drawing.Size(119, 26)
        Me.DtaOrcTextBox.TabIndex = 1
        Me.DtaOrcTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ProdutoTextBox
        '
        Me.ProdutoTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProdutoTextBox.Enabled = False
        Me.ProdutoTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProdutoTextBox.Location = New System.Drawing.Point(17, 134)
        Me.ProdutoTextBox.Name = "ProdutoTextBox"
        Me.ProdutoTextBox.Size = New System.Drawing.Size(514, 26)
        Me.ProdutoTextBox.TabIndex = 5
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(13, 114)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(110, 21)
        Me.Label11.TabIndex = 18
        Me.Label11.Text = "Produto"
        '
        'QuantidadeTextBox
        '
        Me.QuantidadeTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.QuantidadeTextBox.Enabled = False
        Me.QuantidadeTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QuantidadeTextBox.Location = New System.Drawing.Point(541, 134)
        Me.QuantidadeTextBox.Name = "QuantidadeTextBox"
        Me.QuantidadeTextBox.Size = New System.Drawing.Size(92, 26)
        Me.QuantidadeTextBox.TabIndex = 6
        Me.QuantidadeTextBox.Text = "0,00"
        Me.QuantidadeTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label12
        '
        Me.Label12.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label12.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(537, 113)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(106, 21)
        Me.Label12.TabIndex = 20
        Me.Label12.Text = "Quantidade"
        '
        'LoteTextBox
        '
        Me.LoteTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LoteTextBox.Enabled = False
        Me.LoteTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LoteTextBox.Location = New System.Drawing.Point(657, 135)
        Me.LoteTextBox.Name = "LoteTextBox"
        Me.LoteTextBox.Size = New System.Drawing.Size(113, 26)
        Me.LoteTextBox.TabIndex = 7
        '
        'Label13
        '
        Me.Label13.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label13.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(653, 114)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(96, 21)
        Me.Label13.TabIndex = 22
        Me.Label13.Text = "Lote"
        '
        'F7Button
        '
        Me.F7Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F7Button.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F7Button.Image = CType(resources.GetObject("F7Button.Image"), System.Drawing.Image)
        Me.F7Button.Location = New System.Drawing.Point(343, 516)
        Me.F7Button.Name = "F7Button"
        Me.F7Button.Size = New System.Drawing.Size(77, 34)
        Me.F7Button.TabIndex = 11
        Me.F7Button.Text = "F7"
        Me.F7Button.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.F7Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F7Button.UseVisualStyleBackColor = True
        '
        'F4Button
        '
        Me.F4Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F4Button.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F4Button.Location = New System.Drawing.Point(261, 516)
        Me.F4Button.Name = "F4Button"
        Me.F4Button.Size = New System.Drawing.Size(77, 34)
        Me.F4Button.TabIndex = 10
        Me.F4Button.Text = "F4 - Qtde"
        Me.F4Button.UseVisualStyleBackColor = True
        '
        'FormExpedicao
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.Controls.Add(Me.F4Button)
        Me.Controls.Add(Me.F7Button)
        Me.Controls.Add(Me.LoteTextBox)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.QuantidadeTextBox)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.ProdutoTextBox)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.DtaOrcTextBox)
        Me.Controls.Add(Me.DependenteTextBox)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.ClienteTextBox)
        Me.Controls.Add(Me.VendedorTextBox)
        Me.Controls.Add(Me.OrcamentoTextBox)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.ProdutoDataGridView)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.F3Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "FormExpedicao"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Expedição"
        CType(Me.ProdutoDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents F3Button As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ProdutoDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents OrcamentoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents VendedorTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ClienteTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DependenteTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents DtaOrcTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ProdutoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents QuantidadeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents LoteTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents F7Button As System.Windows.Forms.Button
    Friend WithEvents F4Button As System.Windows.Forms.Button
End Class
