Partial Class FormPro001
    Inherits System.Windows.Forms.Form

    Friend WithEvents UnidadeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents UnidadeLabel As System.Windows.Forms.Label
    Friend WithEvents GrupoComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents GrupoLabel As System.Windows.Forms.Label
    Friend WithEvents EtiquetaComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents EtiquetaLabel As System.Windows.Forms.Label
    Friend WithEvents EnderecoComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents EnderecoLabel As System.Windows.Forms.Label
    Friend WithEvents TipoComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents TipoLabel As System.Windows.Forms.Label
    Friend WithEvents Atributo2ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Atributo2Label As System.Windows.Forms.Label
    Friend WithEvents Atributo1ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Atributo1Label As System.Windows.Forms.Label
    Friend WithEvents LinhaComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents LinhaLabel As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents MaximoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MaximoLabel As System.Windows.Forms.Label
    Friend WithEvents ValidoLabel As System.Windows.Forms.Label
    Friend WithEvents ValorDescontoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents VdescontoLabel As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents MaxSimNaoLabel As System.Windows.Forms.Label
    Friend WithEvents DescontoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DescontoLabel As System.Windows.Forms.Label
    Public WithEvents AtivaButton As System.Windows.Forms.Button
    Public WithEvents F11Button As System.Windows.Forms.Button
    Public WithEvents F12Button As System.Windows.Forms.Button
    Public WithEvents F9Button As System.Windows.Forms.Button
    Public WithEvents F4Button As System.Windows.Forms.Button
    Public WithEvents ExcluirButton As System.Windows.Forms.Button
    Public WithEvents CancelarButton As System.Windows.Forms.Button
    Public WithEvents F7Button As System.Windows.Forms.Button
    Public WithEvents F3Button As System.Windows.Forms.Button
    Friend WithEvents DataAtualLabel As System.Windows.Forms.Label
    Friend WithEvents PrecoVendaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MargemTextBox As System.Windows.Forms.TextBox
End Class
