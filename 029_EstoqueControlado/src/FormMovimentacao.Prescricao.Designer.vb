Partial Class FormMovimentacao
    Inherits System.Windows.Forms.Form

    Private WithEvents txt_NumEnd As System.Windows.Forms.TextBox
    Private WithEvents Label32 As System.Windows.Forms.Label
    Private WithEvents txt_Bairro As System.Windows.Forms.TextBox
    Friend WithEvents txt_Prescritor As System.Windows.Forms.TextBox
    Private WithEvents txt_Telefone As System.Windows.Forms.TextBox
    Private WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents cb_Receita As System.Windows.Forms.ComboBox
    Friend WithEvents cb_Uso As System.Windows.Forms.ComboBox
    Public WithEvents LV1 As System.Windows.Forms.Label
    Public WithEvents LV2 As System.Windows.Forms.Label
    Public WithEvents LH1 As System.Windows.Forms.Label
    Public WithEvents LH2 As System.Windows.Forms.Label
    Public WithEvents LH3 As System.Windows.Forms.Label
    Public WithEvents LH4 As System.Windows.Forms.Label
    Public WithEvents LH5 As System.Windows.Forms.Label
    Public WithEvents LH6 As System.Windows.Forms.Label
    Public WithEvents Label36 As System.Windows.Forms.Label
    Private WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents txt_Data As System.Windows.Forms.MaskedTextBox
    Private WithEvents label6 As System.Windows.Forms.Label
    Private WithEvents txt_QtdPedido As System.Windows.Forms.TextBox
    Private WithEvents txt_Lote As System.Windows.Forms.TextBox
    Private WithEvents label25 As System.Windows.Forms.Label
    Private WithEvents label13 As System.Windows.Forms.Label
    Private WithEvents txt_EstoqueIni As System.Windows.Forms.TextBox
    Private WithEvents label27 As System.Windows.Forms.Label
    Private WithEvents txt_DataRec As System.Windows.Forms.MaskedTextBox
    Private WithEvents Label38 As System.Windows.Forms.Label
    Private WithEvents FabricanteTextBox As System.Windows.Forms.TextBox
    Private WithEvents TextBoxCodMS As System.Windows.Forms.TextBox
    Private WithEvents LabelCodMS As System.Windows.Forms.Label
End Class
