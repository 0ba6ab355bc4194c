<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormHist001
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
        Dim ProdutoDataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim ProdutoDataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim ProdutoDataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormHist001))
        Me.dtaFinalLabel = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ProdutoDataGridView = New System.Windows.Forms.DataGridView()
        Me.dtaInicialLabel = New System.Windows.Forms.Label()
        Me.DescricaoTextBox = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.F9SairButton = New System.Windows.Forms.Button()
        Me.F7ImprimirButton = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.EstoqueLabel = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.F2Label = New System.Windows.Forms.Label()
        CType(Me.ProdutoDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dtaFinalLabel
        '
        Me.dtaFinalLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dtaFinalLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtaFinalLabel.ForeColor = System.Drawing.Color.Brown
        Me.dtaFinalLabel.Location = New System.Drawing.Point(246, 49)
        Me.dtaFinalLabel.Name = "dtaFinalLabel"
        Me.dtaFinalLabel.Size = New System.Drawing.Size(99, 27)
        Me.dtaFinalLabel.TabIndex = 40
        Me.dtaFinalLabel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label10
        '
        Me.Label10.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label10.Location = New System.Drawing.Point(6, 103)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(768, 2)
        Me.Label10.TabIndex = 39
        '
        'ProdutoDataGridView
        '
        Me.ProdutoDataGridView.AllowUserToAddRows = False
        Me.ProdutoDataGridView.AllowUserToDeleteRows = False
        Me.ProdutoDataGridView.AllowUserToOrderColumns = True
        Me.ProdutoDataGridView.AllowUserToResizeRows = False
        ProdutoDataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProdutoDataGridView.AlternatingRowsDefaultCellStyle = ProdutoDataGridViewCellStyle1
        Me.ProdutoDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProdutoDataGridView.BackgroundColor = System.Drawing.Color.White
        ProdutoDataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        ProdutoDataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        ProdutoDataGridViewCellStyle2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ProdutoDataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        ProdutoDataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        ProdutoDataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        ProdutoDataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ProdutoDataGridView.ColumnHeadersDefaultCellStyle = ProdutoDataGridViewCellStyle2
        Me.ProdutoDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        ProdutoDataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        ProdutoDataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        ProdutoDataGridViewCellStyle3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ProdutoDataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        ProdutoDataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        ProdutoDataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        ProdutoDataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ProdutoDataGridView.DefaultCellStyle = ProdutoDataGridViewCellStyle3
        Me.ProdutoDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ProdutoDataGridView.Location = New System.Drawing.Point(14, 111)
        Me.ProdutoDataGridView.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.ProdutoDataGridView.MultiSelect = False
        Me.ProdutoDataGridView.Name = "ProdutoDataGridView"
        Me.ProdutoDataGridView.RowHeadersVisible = False
        Me.ProdutoDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ProdutoDataGridView.Size = New System.Drawing.Size(755, 440)
        Me.ProdutoDataGridView.TabIndex = 38
        '
        'dtaInicialLabel
        '
        Me.dtaInicialLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dtaInicialLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtaInicialLabel.ForeColor = System.Drawing.Color.Brown
        Me.dtaInicialLabel.Location = New System.Drawing.Point(101, 50)
        Me.dtaInicialLabel.Name = "dtaInicialLabel"
        Me.dtaInicialLabel.Size = New System.Drawing.Size(99, 25)
        Me.dtaInicialLabel.TabIndex = 37
        Me.dtaInicialLabel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'DescricaoTextBox
        '
        Me.DescricaoTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescricaoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.DescricaoTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescricaoTextBox.Location = New System.Drawing.Point(99, 16)
        Me.DescricaoTextBox.Name = "DescricaoTextBox"
        Me.DescricaoTextBox.Size = New System.Drawing.Size(664, 26)
        Me.DescricaoTextBox.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(776, 6)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(2, 551)
        Me.Label7.TabIndex = 35
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(6, 6)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(2, 551)
        Me.Label6.TabIndex = 34
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(9, 557)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(768, 2)
        Me.Label5.TabIndex = 33
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(7, 6)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(768, 2)
        Me.Label4.TabIndex = 32
        '
        'F9SairButton
        '
        Me.F9SairButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.F9SairButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9SairButton.Image = CType(resources.GetObject("F9SairButton.Image"), System.Drawing.Image)
        Me.F9SairButton.Location = New System.Drawing.Point(698, 46)
        Me.F9SairButton.Name = "F9SairButton"
        Me.F9SairButton.Size = New System.Drawing.Size(69, 31)
        Me.F9SairButton.TabIndex = 3
        Me.F9SairButton.Text = "F9"
        Me.F9SairButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9SairButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9SairButton.UseVisualStyleBackColor = True
        '
        'F7ImprimirButton
        '
        Me.F7ImprimirButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.F7ImprimirButton.Enabled = False
        Me.F7ImprimirButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F7ImprimirButton.Image = CType(resources.GetObject("F7ImprimirButton.Image"), System.Drawing.Image)
        Me.F7ImprimirButton.Location = New System.Drawing.Point(625, 46)
        Me.F7ImprimirButton.Name = "F7ImprimirButton"
        Me.F7ImprimirButton.Size = New System.Drawing.Size(69, 31)
        Me.F7ImprimirButton.TabIndex = 2
        Me.F7ImprimirButton.Text = "F7"
        Me.F7ImprimirButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F7ImprimirButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F7ImprimirButton.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(205, 52)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(34, 19)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "Até"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(68, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(30, 19)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = "De"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(17, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(71, 19)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = "Produto"
        '
        'EstoqueLabel
        '
        Me.EstoqueLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EstoqueLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.EstoqueLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EstoqueLabel.ForeColor = System.Drawing.Color.Brown
        Me.EstoqueLabel.Location = New System.Drawing.Point(491, 49)
        Me.EstoqueLabel.Name = "EstoqueLabel"
        Me.EstoqueLabel.Size = New System.Drawing.Size(113, 27)
        Me.EstoqueLabel.TabIndex = 42
        Me.EstoqueLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(370, 54)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(115, 19)
        Me.Label9.TabIndex = 41
        Me.Label9.Text = "Estoque Atual"
        '
        'F2Label
        '
        Me.F2Label.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F2Label.Location = New System.Drawing.Point(302, 81)
        Me.F2Label.Name = "F2Label"
        Me.F2Label.Size = New System.Drawing.Size(148, 18)
        Me.F2Label.TabIndex = 43
        Me.F2Label.Text = "F2 - Pesquisa por Lote"
        Me.F2Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FormHist001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.Controls.Add(Me.F2Label)
        Me.Controls.Add(Me.EstoqueLabel)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.dtaFinalLabel)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.ProdutoDataGridView)
        Me.Controls.Add(Me.dtaInicialLabel)
        Me.Controls.Add(Me.DescricaoTextBox)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.F9SairButton)
        Me.Controls.Add(Me.F7ImprimirButton)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "FormHist001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Histórico"
        CType(Me.ProdutoDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dtaFinalLabel As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ProdutoDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents dtaInicialLabel As System.Windows.Forms.Label
    Friend WithEvents DescricaoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents F9SairButton As System.Windows.Forms.Button
    Friend WithEvents F7ImprimirButton As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents EstoqueLabel As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents F2Label As System.Windows.Forms.Label
End Class
