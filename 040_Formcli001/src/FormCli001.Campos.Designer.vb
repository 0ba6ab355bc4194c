Partial Class FormCli001
    Inherits System.Windows.Forms.Form

    Public WithEvents ComissaodeEntregaMaskedTextBox As MaskedTextBox
    Public WithEvents ComissaodevendaMaskedTextBox As MaskedTextBox
    Public WithEvents EncargosMaskedTextBox As MaskedTextBox
    Public WithEvents JurosdiaMaskedTextBox As MaskedTextBox
    Public WithEvents FaturaMaskedTextBox As MaskedTextBox
    Public WithEvents NumeroTextBox As TextBox
    Public WithEvents NumeroLabel As Label
    Public WithEvents LimiteMaskedTextBox As MaskedTextBox
    Public WithEvents AtivaButton As Button
    Public WithEvents F6Button As Button
    Public WithEvents F12Button As Button
    Public WithEvents F9Button As Button
    Public WithEvents F4Button As Button
    Public WithEvents ExcluirButton As Button
    Public WithEvents CancelarButton As Button
    Public WithEvents F7Button As Button
    Public WithEvents TipoDocumentoLabel As Label
    Public WithEvents DocLabel As Label
    Public WithEvents DocumentoTextBox As TextBox
    Public WithEvents SetorComboBox As ComboBox
    Public WithEvents SetorLabel As Label
    Public WithEvents ContatoLabel As Label
    Public WithEvents ContatoTextBox As TextBox
    Public WithEvents GrupoComboBox As ComboBox
    Public WithEvents GrupoLabel As Label
    Public WithEvents FaxLabel As Label
    Public WithEvents CelularLabel As Label
    Public WithEvents FaxTextBox As TextBox
    Public WithEvents CelularTextBox As TextBox
    Public WithEvents DataMaskedTextBox As MaskedTextBox
    Public WithEvents DataLabel As Label
    Public WithEvents F3Button As Button
    Public WithEvents EstadoComboBox As ComboBox
    Public WithEvents EstadoLabel As Label
    Public WithEvents CidadeLabel As Label
    Public WithEvents CidadeTextBox As TextBox
    Public WithEvents BairroLabel As Label
    Public WithEvents BairroTextBox As TextBox
    Public WithEvents ComplementoLabel As Label
    Public WithEvents ComplementoTextBox As TextBox
End Class
