Partial Class FormCheckOut
    Inherits System.Windows.Forms.Form

    Friend WithEvents ProdutoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents QtdTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ValorTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ProdutoLabel As System.Windows.Forms.Label
    Friend WithEvents QtdLabel As System.Windows.Forms.Label
    Friend WithEvents ValorLabel As System.Windows.Forms.Label
    Friend WithEvents F3Button As System.Windows.Forms.Button
    Friend WithEvents F4Button As System.Windows.Forms.Button
    Friend WithEvents F5Button As System.Windows.Forms.Button
    Friend WithEvents F6Button As System.Windows.Forms.Button
    Friend WithEvents F7Button As System.Windows.Forms.Button
    Friend WithEvents F8Button As System.Windows.Forms.Button
    Friend WithEvents TotalQtdLabel As System.Windows.Forms.Label
    Friend WithEvents Label As System.Windows.Forms.Label
    Friend WithEvents PerDescTotTextBox As System.Windows.Forms.TextBox
    Friend WithEvents VlrDescTLabel As System.Windows.Forms.Label
    Friend WithEvents VlrDescCxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DinheiroLabel As System.Windows.Forms.Label
    Friend WithEvents PromoLabel As System.Windows.Forms.Label
    Friend WithEvents PercPromoLabel As System.Windows.Forms.Label
    Friend WithEvents PerDescTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TotLabel As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TotalVlrLabel As System.Windows.Forms.Label
    Friend WithEvents TotalPerDescLabel As System.Windows.Forms.Label
    Friend WithEvents TotalVlrDescLabel As System.Windows.Forms.Label
    Friend WithEvents TotalFinalLabel As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents F2Button As System.Windows.Forms.Button
    Friend WithEvents prtDoc As System.Drawing.Printing.PrintDocument
    Friend WithEvents VendedorTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ItensLabel As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents F11Button As System.Windows.Forms.Button
    Public WithEvents F9Button As System.Windows.Forms.Button
    Public WithEvents F12Button As System.Windows.Forms.Button
    Public WithEvents TotalLabel As System.Windows.Forms.Label
    Public WithEvents CaixaLabel As System.Windows.Forms.Label
    Public WithEvents CxLabel As System.Windows.Forms.Label
    Friend WithEvents VlrSubTotalLabel As System.Windows.Forms.Label
    Friend WithEvents DemoLabel As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents F10Button As System.Windows.Forms.Button
    Friend WithEvents IdentificaCPFButton As System.Windows.Forms.Button
    Friend WithEvents FaltaButton As System.Windows.Forms.Button
    Friend WithEvents SubsDetalheButton As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label

End Class
