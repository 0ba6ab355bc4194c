Partial Class FormRecPen
    Inherits System.Windows.Forms.Form

    Friend WithEvents ValorLabel As System.Windows.Forms.Label
    Friend WithEvents TotalLabel As System.Windows.Forms.Label
    Friend WithEvents VencimentoCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RecebidoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RecebidoLabel As System.Windows.Forms.Label
    Friend WithEvents ProdutoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ProdutoLabel As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FinanceiroTabPage As System.Windows.Forms.TabPage
    Friend WithEvents TNotaLabel As System.Windows.Forms.Label
    Public WithEvents RetidoTextBox As System.Windows.Forms.TextBox
    Public WithEvents FreteNotaTextBox As System.Windows.Forms.TextBox
    Public WithEvents ImpTextBox As System.Windows.Forms.TextBox
    Public WithEvents OutTextBox As System.Windows.Forms.TextBox
    Public WithEvents SubsTextBox As System.Windows.Forms.TextBox
    Public WithEvents DescGeralTextBox As System.Windows.Forms.TextBox
    Public WithEvents LiquidoTextBox As System.Windows.Forms.TextBox
    Public WithEvents RepasseTextBox As System.Windows.Forms.TextBox
    Public WithEvents DescProTextBox As System.Windows.Forms.TextBox
    Public WithEvents BrutoTextBox As System.Windows.Forms.TextBox
    Public WithEvents FabTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents DupTabControl As System.Windows.Forms.TabControl
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Public WithEvents DescontoTextBox As System.Windows.Forms.TextBox
    Public WithEvents ValorTextBox As System.Windows.Forms.TextBox
    Public WithEvents DuplicataTextBox As System.Windows.Forms.TextBox
    Public WithEvents ObservacaoTextBox As System.Windows.Forms.TextBox
    Public WithEvents CpfcnpjTextBox As System.Windows.Forms.TextBox
    Public WithEvents BancoTextBox As System.Windows.Forms.TextBox
    Public WithEvents TituloTextBox As System.Windows.Forms.TextBox
    Public WithEvents VenMaskedTextBox As System.Windows.Forms.MaskedTextBox
    Friend WithEvents ObservacaoLabel As System.Windows.Forms.Label
    Friend WithEvents BancarioLabel As System.Windows.Forms.Label
    Friend WithEvents CpfnpjLabel As System.Windows.Forms.Label
    Friend WithEvents BancoLabel As System.Windows.Forms.Label
    Friend WithEvents VencimentoLabel As System.Windows.Forms.Label

End Class
