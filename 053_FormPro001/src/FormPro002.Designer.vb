<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPro002
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ProdutoLabel = New System.Windows.Forms.Label()
        Me.AlternativoDataGridView = New System.Windows.Forms.DataGridView()
        Me.CodigoLabel = New System.Windows.Forms.Label()
        Me.CodigoTextBox = New System.Windows.Forms.TextBox()
        Me.DescricaoLabel = New System.Windows.Forms.Label()
        Me.DescricaoTextBox = New System.Windows.Forms.TextBox()
        Me.FornecedorLabel = New System.Windows.Forms.Label()
        Me.FornecedorTextBox = New System.Windows.Forms.TextBox()
        Me.F3Button = New System.Windows.Forms.Button()
        Me.F4Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F12Button = New System.Windows.Forms.Button()
        CType(Me.AlternativoDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ProdutoLabel
        '
        Me.ProdutoLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ProdutoLabel.Location = New System.Drawing.Point(9, 9)
        Me.ProdutoLabel.Name = "ProdutoLabel"
        Me.ProdutoLabel.Size = New System.Drawing.Size(500, 18)
        '
        'AlternativoDataGridView
        '
        Me.AlternativoDataGridView.AllowUserToAddRows = False
        Me.AlternativoDataGridView.AllowUserToDeleteRows = False
        Me.AlternativoDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.AlternativoDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.AlternativoDataGridView.Location = New System.Drawing.Point(9, 30)
        Me.AlternativoDataGridView.Name = "AlternativoDataGridView"
        Me.AlternativoDataGridView.RowHeadersVisible = False
        Me.AlternativoDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.AlternativoDataGridView.Size = New System.Drawing.Size(500, 200)
        Me.AlternativoDataGridView.TabIndex = 4
        '
        'CodigoLabel
        '
        Me.CodigoLabel.Location = New System.Drawing.Point(9, 238)
        Me.CodigoLabel.Name = "CodigoLabel"
        Me.CodigoLabel.Size = New System.Drawing.Size(120, 16)
        Me.CodigoLabel.Text = "Código"
        '
        'CodigoTextBox
        '
        Me.CodigoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CodigoTextBox.Location = New System.Drawing.Point(9, 256)
        Me.CodigoTextBox.MaxLength = 20
        Me.CodigoTextBox.Name = "CodigoTextBox"
        Me.CodigoTextBox.Size = New System.Drawing.Size(120, 20)
        Me.CodigoTextBox.TabIndex = 0
        '
        'DescricaoLabel
        '
        Me.DescricaoLabel.Location = New System.Drawing.Point(135, 238)
        Me.DescricaoLabel.Name = "DescricaoLabel"
        Me.DescricaoLabel.Size = New System.Drawing.Size(280, 16)
        Me.DescricaoLabel.Text = "Descrição"
        '
        'DescricaoTextBox
        '
        Me.DescricaoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.DescricaoTextBox.Location = New System.Drawing.Point(135, 256)
        Me.DescricaoTextBox.MaxLength = 50
        Me.DescricaoTextBox.Name = "DescricaoTextBox"
        Me.DescricaoTextBox.Size = New System.Drawing.Size(280, 20)
        Me.DescricaoTextBox.TabIndex = 1
        '
        'FornecedorLabel
        '
        Me.FornecedorLabel.Location = New System.Drawing.Point(421, 238)
        Me.FornecedorLabel.Name = "FornecedorLabel"
        Me.FornecedorLabel.Size = New System.Drawing.Size(88, 16)
        Me.FornecedorLabel.Text = "Fornecedor"
        '
        'FornecedorTextBox
        '
        Me.FornecedorTextBox.Location = New System.Drawing.Point(421, 256)
        Me.FornecedorTextBox.MaxLength = 7
        Me.FornecedorTextBox.Name = "FornecedorTextBox"
        Me.FornecedorTextBox.Size = New System.Drawing.Size(88, 20)
        Me.FornecedorTextBox.TabIndex = 2
        '
        'F3Button
        '
        Me.F3Button.Location = New System.Drawing.Point(9, 288)
        Me.F3Button.Name = "F3Button"
        Me.F3Button.Size = New System.Drawing.Size(90, 29)
        Me.F3Button.TabIndex = 3
        Me.F3Button.Text = "F3 Incluir"
        '
        'F4Button
        '
        Me.F4Button.Location = New System.Drawing.Point(105, 288)
        Me.F4Button.Name = "F4Button"
        Me.F4Button.Size = New System.Drawing.Size(90, 29)
        Me.F4Button.TabIndex = 5
        Me.F4Button.Text = "F4 Excluir"
        '
        'F9Button
        '
        Me.F9Button.Location = New System.Drawing.Point(323, 288)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(90, 29)
        Me.F9Button.TabIndex = 6
        Me.F9Button.Text = "F9 Sair"
        '
        'F12Button
        '
        Me.F12Button.Location = New System.Drawing.Point(419, 288)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(90, 29)
        Me.F12Button.TabIndex = 7
        Me.F12Button.Text = "F12 Gravar"
        '
        'FormPro002
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(518, 326)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ProdutoLabel, Me.AlternativoDataGridView, Me.CodigoLabel, Me.CodigoTextBox,
                             Me.DescricaoLabel, Me.DescricaoTextBox, Me.FornecedorLabel, Me.FornecedorTextBox, Me.F3Button, Me.F4Button, Me.F9Button, Me.F12Button})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormPro002"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Código Alternativo"
        CType(Me.AlternativoDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ProdutoLabel As Label
    Friend WithEvents AlternativoDataGridView As DataGridView
    Friend WithEvents CodigoLabel As Label
    Friend WithEvents CodigoTextBox As TextBox
    Friend WithEvents DescricaoLabel As Label
    Friend WithEvents DescricaoTextBox As TextBox
    Friend WithEvents FornecedorLabel As Label
    Friend WithEvents FornecedorTextBox As TextBox
    Friend WithEvents F3Button As Button
    Friend WithEvents F4Button As Button
    Friend WithEvents F9Button As Button
    Friend WithEvents F12Button As Button
End Class
