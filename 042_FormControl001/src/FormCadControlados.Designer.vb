<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormCadControlados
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
        Me.MSLabel = New System.Windows.Forms.Label()
        Me.MSTextBox = New System.Windows.Forms.TextBox()
        Me.DcbLabel = New System.Windows.Forms.Label()
        Me.DcbTextBox = New System.Windows.Forms.TextBox()
        Me.SubstanciaLabel = New System.Windows.Forms.Label()
        Me.SubstanciaTextBox = New System.Windows.Forms.TextBox()
        Me.ApresentacaoLabel = New System.Windows.Forms.Label()
        Me.ApresentacaoTextBox = New System.Windows.Forms.TextBox()
        Me.ListaLabel = New System.Windows.Forms.Label()
        Me.ListaTextBox = New System.Windows.Forms.TextBox()
        Me.ReceitaLabel = New System.Windows.Forms.Label()
        Me.ReceitaComboBox = New System.Windows.Forms.ComboBox()
        Me.LivroLabel = New System.Windows.Forms.Label()
        Me.LivroComboBox = New System.Windows.Forms.ComboBox()
        Me.QtdPadraoLabel = New System.Windows.Forms.Label()
        Me.QtdPadraoTextBox = New System.Windows.Forms.TextBox()
        Me.BmpoCheckBox = New System.Windows.Forms.CheckBox()
        Me.MensalCheckBox = New System.Windows.Forms.CheckBox()
        Me.SngpcCheckBox = New System.Windows.Forms.CheckBox()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ProdutoLabel
        '
        Me.ProdutoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ProdutoLabel.Location = New System.Drawing.Point(12, 9)
        Me.ProdutoLabel.Name = "ProdutoLabel"
        Me.ProdutoLabel.Size = New System.Drawing.Size(460, 23)
        Me.ProdutoLabel.TabIndex = 0
        Me.ProdutoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MSLabel
        '
        Me.MSLabel.Location = New System.Drawing.Point(12, 45)
        Me.MSLabel.Name = "MSLabel"
        Me.MSLabel.Size = New System.Drawing.Size(120, 17)
        Me.MSLabel.Text = "Registro MS"
        '
        'MSTextBox
        '
        Me.MSTextBox.Location = New System.Drawing.Point(140, 42)
        Me.MSTextBox.Name = "MSTextBox"
        Me.MSTextBox.Size = New System.Drawing.Size(117, 21)
        Me.MSTextBox.TabIndex = 1
        Me.MSTextBox.MaxLength = 13
        Me.MSTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        '
        'DcbLabel
        '
        Me.DcbLabel.Location = New System.Drawing.Point(12, 73)
        Me.DcbLabel.Name = "DcbLabel"
        Me.DcbLabel.Size = New System.Drawing.Size(120, 17)
        Me.DcbLabel.Text = "DCB"
        '
        'DcbTextBox
        '
        Me.DcbTextBox.Location = New System.Drawing.Point(140, 70)
        Me.DcbTextBox.Name = "DcbTextBox"
        Me.DcbTextBox.Size = New System.Drawing.Size(90, 21)
        Me.DcbTextBox.TabIndex = 2
        Me.DcbTextBox.MaxLength = 10
        Me.DcbTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        '
        'SubstanciaLabel
        '
        Me.SubstanciaLabel.Location = New System.Drawing.Point(12, 101)
        Me.SubstanciaLabel.Name = "SubstanciaLabel"
        Me.SubstanciaLabel.Size = New System.Drawing.Size(120, 17)
        Me.SubstanciaLabel.Text = "Substância"
        '
        'SubstanciaTextBox
        '
        Me.SubstanciaTextBox.Location = New System.Drawing.Point(140, 98)
        Me.SubstanciaTextBox.Name = "SubstanciaTextBox"
        Me.SubstanciaTextBox.Size = New System.Drawing.Size(330, 21)
        Me.SubstanciaTextBox.TabIndex = 3
        Me.SubstanciaTextBox.MaxLength = 30
        Me.SubstanciaTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        '
        'ApresentacaoLabel
        '
        Me.ApresentacaoLabel.Location = New System.Drawing.Point(12, 129)
        Me.ApresentacaoLabel.Name = "ApresentacaoLabel"
        Me.ApresentacaoLabel.Size = New System.Drawing.Size(120, 17)
        Me.ApresentacaoLabel.Text = "Apresentação"
        '
        'ApresentacaoTextBox
        '
        Me.ApresentacaoTextBox.Location = New System.Drawing.Point(140, 126)
        Me.ApresentacaoTextBox.Name = "ApresentacaoTextBox"
        Me.ApresentacaoTextBox.Size = New System.Drawing.Size(330, 21)
        Me.ApresentacaoTextBox.TabIndex = 4
        Me.ApresentacaoTextBox.MaxLength = 50
        Me.ApresentacaoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        '
        'ListaLabel
        '
        Me.ListaLabel.Location = New System.Drawing.Point(12, 157)
        Me.ListaLabel.Name = "ListaLabel"
        Me.ListaLabel.Size = New System.Drawing.Size(120, 17)
        Me.ListaLabel.Text = "Lista"
        '
        'ListaTextBox
        '
        Me.ListaTextBox.Location = New System.Drawing.Point(140, 154)
        Me.ListaTextBox.Name = "ListaTextBox"
        Me.ListaTextBox.Size = New System.Drawing.Size(80, 21)
        Me.ListaTextBox.TabIndex = 5
        Me.ListaTextBox.MaxLength = 4
        Me.ListaTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        '
        'ReceitaLabel
        '
        Me.ReceitaLabel.Location = New System.Drawing.Point(12, 185)
        Me.ReceitaLabel.Name = "ReceitaLabel"
        Me.ReceitaLabel.Size = New System.Drawing.Size(120, 17)
        Me.ReceitaLabel.Text = "Receituário"
        '
        'ReceitaComboBox
        '
        Me.ReceitaComboBox.Location = New System.Drawing.Point(140, 182)
        Me.ReceitaComboBox.Name = "ReceitaComboBox"
        Me.ReceitaComboBox.Size = New System.Drawing.Size(330, 21)
        Me.ReceitaComboBox.TabIndex = 6
        Me.ReceitaComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'LivroLabel
        '
        Me.LivroLabel.Location = New System.Drawing.Point(12, 213)
        Me.LivroLabel.Name = "LivroLabel"
        Me.LivroLabel.Size = New System.Drawing.Size(120, 17)
        Me.LivroLabel.Text = "Livro"
        '
        'LivroComboBox
        '
        Me.LivroComboBox.Location = New System.Drawing.Point(140, 210)
        Me.LivroComboBox.Name = "LivroComboBox"
        Me.LivroComboBox.Size = New System.Drawing.Size(330, 21)
        Me.LivroComboBox.TabIndex = 7
        Me.LivroComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'QtdPadraoLabel
        '
        Me.QtdPadraoLabel.Location = New System.Drawing.Point(12, 241)
        Me.QtdPadraoLabel.Name = "QtdPadraoLabel"
        Me.QtdPadraoLabel.Size = New System.Drawing.Size(120, 17)
        Me.QtdPadraoLabel.Text = "Qtd. Padrão"
        '
        'QtdPadraoTextBox
        '
        Me.QtdPadraoTextBox.Location = New System.Drawing.Point(140, 238)
        Me.QtdPadraoTextBox.Name = "QtdPadraoTextBox"
        Me.QtdPadraoTextBox.Size = New System.Drawing.Size(108, 21)
        Me.QtdPadraoTextBox.TabIndex = 8
        Me.QtdPadraoTextBox.MaxLength = 12
        Me.QtdPadraoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        '
        'BmpoCheckBox
        '
        Me.BmpoCheckBox.Location = New System.Drawing.Point(140, 266)
        Me.BmpoCheckBox.Name = "BmpoCheckBox"
        Me.BmpoCheckBox.Size = New System.Drawing.Size(100, 21)
        Me.BmpoCheckBox.TabIndex = 9
        Me.BmpoCheckBox.Text = "BMPO"
        '
        'MensalCheckBox
        '
        Me.MensalCheckBox.Location = New System.Drawing.Point(250, 266)
        Me.MensalCheckBox.Name = "MensalCheckBox"
        Me.MensalCheckBox.Size = New System.Drawing.Size(100, 21)
        Me.MensalCheckBox.TabIndex = 10
        Me.MensalCheckBox.Text = "Mensal"
        '
        'SngpcCheckBox
        '
        Me.SngpcCheckBox.Location = New System.Drawing.Point(360, 266)
        Me.SngpcCheckBox.Name = "SngpcCheckBox"
        Me.SngpcCheckBox.Size = New System.Drawing.Size(100, 21)
        Me.SngpcCheckBox.TabIndex = 11
        Me.SngpcCheckBox.Text = "SNGPC"
        '
        'F12Button
        '
        Me.F12Button.Location = New System.Drawing.Point(270, 302)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(98, 30)
        Me.F12Button.TabIndex = 12
        Me.F12Button.Text = "F12 Gravar"
        '
        'F9Button
        '
        Me.F9Button.Location = New System.Drawing.Point(374, 302)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(98, 30)
        Me.F9Button.TabIndex = 13
        Me.F9Button.Text = "F9 Sair"
        '
        'FormCadControlados
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 344)
        Me.Controls.Add(Me.MSLabel)
        Me.Controls.Add(Me.MSTextBox)
        Me.Controls.Add(Me.DcbLabel)
        Me.Controls.Add(Me.DcbTextBox)
        Me.Controls.Add(Me.SubstanciaLabel)
        Me.Controls.Add(Me.SubstanciaTextBox)
        Me.Controls.Add(Me.ApresentacaoLabel)
        Me.Controls.Add(Me.ApresentacaoTextBox)
        Me.Controls.Add(Me.ListaLabel)
        Me.Controls.Add(Me.ListaTextBox)
        Me.Controls.Add(Me.ReceitaLabel)
        Me.Controls.Add(Me.ReceitaComboBox)
        Me.Controls.Add(Me.LivroLabel)
        Me.Controls.Add(Me.LivroComboBox)
        Me.Controls.Add(Me.QtdPadraoLabel)
        Me.Controls.Add(Me.QtdPadraoTextBox)
        Me.Controls.Add(Me.BmpoCheckBox)
        Me.Controls.Add(Me.MensalCheckBox)
        Me.Controls.Add(Me.SngpcCheckBox)
        Me.Controls.Add(Me.ProdutoLabel)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormCadControlados"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Produto Controlado"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ProdutoLabel As System.Windows.Forms.Label
    Friend WithEvents MSLabel As System.Windows.Forms.Label
    Friend WithEvents MSTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DcbLabel As System.Windows.Forms.Label
    Friend WithEvents DcbTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SubstanciaLabel As System.Windows.Forms.Label
    Friend WithEvents SubstanciaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ApresentacaoLabel As System.Windows.Forms.Label
    Friend WithEvents ApresentacaoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ListaLabel As System.Windows.Forms.Label
    Friend WithEvents ListaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ReceitaLabel As System.Windows.Forms.Label
    Friend WithEvents ReceitaComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents LivroLabel As System.Windows.Forms.Label
    Friend WithEvents LivroComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents QtdPadraoLabel As System.Windows.Forms.Label
    Friend WithEvents QtdPadraoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BmpoCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents MensalCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SngpcCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents F9Button As System.Windows.Forms.Button
End Class
