Partial Class FormPro001
    Inherits System.Windows.Forms.Form

    Friend WithEvents CofinsTextBox As TextBox
    Friend WithEvents SitTextBox As TextBox
    Friend WithEvents MvaTextBox As TextBox
    Friend WithEvents TribTextBox As TextBox
    Friend WithEvents CfopTextBox As TextBox
    Friend WithEvents Label38 As Label
    Friend WithEvents OrigemTextBox As TextBox
    Friend WithEvents OperacaoComboBox As ComboBox
    Friend WithEvents Label37 As Label
    Friend WithEvents Label39 As Label
    Friend WithEvents Label40 As Label
    Friend WithEvents Label41 As Label
    Friend WithEvents InterTextBox As TextBox
    Friend WithEvents Label42 As Label
    Friend WithEvents EstadualTextBox As TextBox
    Friend WithEvents MargemCheckBox As CheckBox
    Friend WithEvents ReducaoButton As Button
    Friend WithEvents ReducaoCheckBox As CheckBox
    Friend WithEvents InfoLabel As Label
    Friend WithEvents ProdFiscalLabel As Label
    Friend WithEvents InfoTabPage As TabPage
    Friend WithEvents Label31 As Label
    Friend WithEvents Label30 As Label
    Friend WithEvents ObservacaoTextBox As TextBox
    Friend WithEvents Label34 As Label
    Friend WithEvents Label33 As Label
    Friend WithEvents Label32 As Label
    Friend WithEvents F10InfoButton As Button
    Friend WithEvents FCPButton As Button
    Friend WithEvents CestTextBox As TextBox
    Friend WithEvents Label35 As Label
    Friend WithEvents LarguraComboBox As ComboBox
    Friend WithEvents LarguraTextBox As TextBox
    Friend WithEvents Label44 As Label
    Friend WithEvents AlturaComboBox As ComboBox
    Friend WithEvents AlturaTextBox As TextBox
    Friend WithEvents Label43 As Label
    Friend WithEvents ComprimentoComboBox As ComboBox
    Friend WithEvents ComprimentoTextBox As TextBox
    Friend WithEvents Label45 As Label
    Friend WithEvents AlteraTimer As Timer
    Friend WithEvents TussTextBox As TextBox
    Friend WithEvents TussLabel As Label
    Friend WithEvents RemotaComboBox As ComboBox
End Class
