Partial Class FormFor001
    Inherits System.Windows.Forms.Form

    Friend WithEvents AgenciaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AgenciaLabel As System.Windows.Forms.Label
    Friend WithEvents CpfCnpjTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CpfCnpjLabel As System.Windows.Forms.Label
    Friend WithEvents IeCcmTextBox As System.Windows.Forms.TextBox
    Friend WithEvents IeLabel As System.Windows.Forms.Label
    Friend WithEvents OrgaoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OrgaoLabel As System.Windows.Forms.Label
    Friend WithEvents EstadoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents EstadoLabel As System.Windows.Forms.Label
    Friend WithEvents CepTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CepLabel As System.Windows.Forms.Label
    Friend WithEvents BairroTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BairroLabel As System.Windows.Forms.Label
    Friend WithEvents EnderecoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents EnderecoLabel As System.Windows.Forms.Label
    Friend WithEvents CidadeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CidadeLabel As System.Windows.Forms.Label
    Public WithEvents EstadoComboBox As System.Windows.Forms.ComboBox
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents F5Button As System.Windows.Forms.Button
    Friend WithEvents EmailTextBox As System.Windows.Forms.TextBox
    Friend WithEvents EmailLabel As System.Windows.Forms.Label
    Friend WithEvents SiteTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SiteLabel As System.Windows.Forms.Label
    Public WithEvents DescricaoTextBox As System.Windows.Forms.TextBox
    Public WithEvents helpActionButton As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents CadastroCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents AtualizarCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ProgramaLabel As System.Windows.Forms.Label
    Friend WithEvents ProgramaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents TxtNaoRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents TxtSimRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
End Class
