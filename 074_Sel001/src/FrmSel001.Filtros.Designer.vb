Partial Class FrmSel001
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents F5Button As System.Windows.Forms.Button
    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents F8Button As System.Windows.Forms.Button
    Friend WithEvents F7Button As System.Windows.Forms.Button
    Friend WithEvents DiaLabel As System.Windows.Forms.Label
    Friend WithEvents TipoLabel As System.Windows.Forms.Label
    Friend WithEvents EmbalagemLabel As System.Windows.Forms.Label
    Friend WithEvents MinimoLabel1 As System.Windows.Forms.Label
    Friend WithEvents SelecaoLabel As System.Windows.Forms.Label
    Friend WithEvents TipoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MinimoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents EmbalagemTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DiaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AteMaskedTextBox As System.Windows.Forms.MaskedTextBox
    Friend WithEvents VendasMaskedTextBox As System.Windows.Forms.MaskedTextBox
    Friend WithEvents DescricaodeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents descricaoateTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FabricanteTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DescricaoLabel As System.Windows.Forms.Label
    Friend WithEvents AteLabel As System.Windows.Forms.Label
    Friend WithEvents FabricanteLabel As System.Windows.Forms.Label
    Friend WithEvents LinhaLabel As System.Windows.Forms.Label
    Friend WithEvents Atributo2ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents LinhaComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Atributo1ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Atributo1Label As System.Windows.Forms.Label
    Friend WithEvents Atributo2Label As System.Windows.Forms.Label
    Friend WithEvents CurvaValorComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents CurvaqtdeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents KitComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents CurvaQtdeLabel As System.Windows.Forms.Label
    Friend WithEvents CurvaValorLabel As System.Windows.Forms.Label
    Friend WithEvents KitLabel As System.Windows.Forms.Label
    Friend WithEvents EnderecoComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents TipoComboBox As System.Windows.Forms.ComboBox
End Class
