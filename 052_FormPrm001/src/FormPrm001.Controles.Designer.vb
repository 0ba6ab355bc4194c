Partial Class FormPrm001
    Inherits System.Windows.Forms.Form

    Friend WithEvents LinhaRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents IdentificaPromocaoLabel As System.Windows.Forms.Label
    Friend WithEvents CompraRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents SimRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents NaoRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PrecoFixoRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents NormalRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Tabela2TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Tabela1TextBox As System.Windows.Forms.TextBox
    Friend WithEvents TabelaLabel As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents LinhaLabel As System.Windows.Forms.Label
    Friend WithEvents Atributo2Label As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents FabricanteLabel As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Atributo1Label As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents DescricaoLabel As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ProdutoDataGridView As DataGridView
    Friend WithEvents Label15 As Label
    Friend WithEvents F12Button As Button
    Friend WithEvents F9Button As Button
    Friend WithEvents F7Button As Button
    Friend WithEvents F6Button As Button
    Friend WithEvents F5Button As Button
    Friend WithEvents F4Button As Button
    Friend WithEvents F3Button As Button
    Friend WithEvents Label14 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents FinalMaskedTextBox As MaskedTextBox
    Friend WithEvents InicioMaskedTextBox As MaskedTextBox
    Friend WithEvents VigênciaLabel As Label
    Friend WithEvents Panel3 As Panel
    Friend WithEvents Label12 As Label
    Friend WithEvents IndiceRadioButton As RadioButton
    Friend WithEvents PrecoFinalRadioButton As RadioButton
End Class
