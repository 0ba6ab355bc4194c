Partial Class FormLay001
    Inherits System.Windows.Forms.Form

    Friend WithEvents EmailTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SmtpTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents SenhaSmtpTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents InicioTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents FinalTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents SeparadorPanel As System.Windows.Forms.Panel
    Friend WithEvents PontoRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents VirgulaRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents NehumRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CasasTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents AlinhamentoPanel As System.Windows.Forms.Panel
    Friend WithEvents CentroRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents EsquerdaRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents DireitaRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CompletarTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents DescricaoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DescricaoLabel As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TamanhoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents DataComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents HoraComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents CampoDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents RegistrosComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents RegistroPanel As System.Windows.Forms.Panel
    Friend WithEvents RodapeRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CorpoRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CabecalhoRadioButton As System.Windows.Forms.RadioButton
End Class
