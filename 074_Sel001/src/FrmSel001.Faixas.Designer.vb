Partial Class FrmSel001
    Inherits System.Windows.Forms.Form

    Friend WithEvents GrupoComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents TipoLLabel As System.Windows.Forms.Label
    Friend WithEvents GrupoLabel As System.Windows.Forms.Label
    Friend WithEvents EnderecoLabel As System.Windows.Forms.Label
    Friend WithEvents TributacaoLabel As System.Windows.Forms.Label
    Friend WithEvents ClassificacaoLabel As System.Windows.Forms.Label
    Friend WithEvents TributacaoComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ClassificacaoComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents TributacaoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ValorIpiTextBox As System.Windows.Forms.TextBox
    Friend WithEvents IpiLabel As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents SituacaoLabel As System.Windows.Forms.Label
    Friend WithEvents StatusComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SituacaoComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents VencimentoMaskedTextBox As System.Windows.Forms.MaskedTextBox
    Friend WithEvents VencimentoLabel As System.Windows.Forms.Label
    Friend WithEvents RankingLabel As System.Windows.Forms.Label
    Friend WithEvents RankingdeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents RankingAteTextBox As System.Windows.Forms.TextBox
    Friend WithEvents QtdeLabel As System.Windows.Forms.Label
    Friend WithEvents ValorLabel As System.Windows.Forms.Label
    Friend WithEvents ValorateTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ValordeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PrecoateTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents PrecodeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PrecoLabel As System.Windows.Forms.Label
    Friend WithEvents EstoqueateTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents EstoquedeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents EstoqueLabel As System.Windows.Forms.Label
    Friend WithEvents MenorLabel As System.Windows.Forms.Label
    Friend WithEvents MaiorLabel As System.Windows.Forms.Label
    Friend WithEvents MenorTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MaiorTextBox As System.Windows.Forms.TextBox
End Class
