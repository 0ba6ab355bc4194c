Partial Class FormPro001
    Inherits System.Windows.Forms.Form

    Friend WithEvents ProdutoTabControl As TabControl
    Friend WithEvents ProdutoTabPage As TabPage
    Friend WithEvents FiscalTabPage As TabPage
    Friend WithEvents ControleCheckBox As CheckBox
    Friend WithEvents Label17 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents dtAlteracaoLabel As Label
    Friend WithEvents DtVendaLabel As Label
    Friend WithEvents LojaLabel As Label
    Friend WithEvents CadastroLabel As Label
    Friend WithEvents ComplComboBox As ComboBox
    Friend WithEvents ComplTextBox As TextBox
    Friend WithEvents ComplementoLabel As Label
    Friend WithEvents ArredCheckBox As CheckBox
    Friend WithEvents ProprioCheckBox As CheckBox
    Friend WithEvents EstoqueTextBox As TextBox
    Friend WithEvents MinimoTextBox As TextBox
    Friend WithEvents VencimentoLabel As Label
    Friend WithEvents DcalculadaTextBox As TextBox
    Friend WithEvents DinformadaTextBox As TextBox
    Friend WithEvents CalculadaLabel As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents MinimoLabel As Label
    Friend WithEvents VenLabel As Label
    Friend WithEvents EstoqueLabel As Label
    Friend WithEvents CurvaLabel As Label
    Friend WithEvents ValorLabel As Label
    Friend WithEvents QuantidadeLabel As Label
    Friend WithEvents SituacaoLabel As Label
    Friend WithEvents RankValorLabel As Label
    Friend WithEvents RankQtdeLabel As Label
    Friend WithEvents F8Button As Button
    Friend WithEvents F6Button As Button
    Friend WithEvents F5Button As Button
    Friend WithEvents KitCheckBox As CheckBox
    Friend WithEvents FabricanteTextBox As TextBox
    Friend WithEvents FabricanteLabel As Label
    Friend WithEvents TecnicaTextBox As TextBox
    Friend WithEvents TecnicoLabel As Label
    Friend WithEvents LoteButton As Button
    Friend WithEvents EndSimNaoLabel As Label
End Class
