Partial Class FormFor001
    Inherits System.Windows.Forms.Form

    Friend WithEvents CodigoLabel As Label
    Friend WithEvents PedidoReceberTextBox As TextBox
    Friend WithEvents PedidoEnviarTextBox As TextBox
    Friend WithEvents PrecoTextBox As TextBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents PreconaoRadioButton As RadioButton
    Friend WithEvents PrecosimRadioButton As RadioButton
    Friend WithEvents PrecoLabel As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Public WithEvents AtivaButton As Button
    Public WithEvents F12Button As Button
    Public WithEvents F9Button As Button
    Public WithEvents F4Button As Button
    Public WithEvents ExcluirButton As Button
    Public WithEvents CancelarButton As Button
    Public WithEvents F7Button As Button
    Public WithEvents F3Button As Button
    Friend WithEvents Label9 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents FaxLabel1 As Label
    Friend WithEvents FaxdddTextBox As TextBox
    Friend WithEvents FaxNroTextBox As TextBox
    Friend WithEvents TelNroTextBox As TextBox
    Friend WithEvents TeldddTextBox As TextBox
    Friend WithEvents TelefoneLabel As Label
    Friend WithEvents CelNroTextBox As TextBox
    Friend WithEvents CeldddTextBox As TextBox
    Friend WithEvents CelularLabel As Label
    Friend WithEvents BancoTextBox As TextBox
    Friend WithEvents BancoLabel As Label
    Friend WithEvents ContaCorrenteTextBox As TextBox
    Friend WithEvents ContaCorrenteLabel As Label
End Class
