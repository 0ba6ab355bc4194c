Partial Class FormFor001
    Inherits System.Windows.Forms.Form

    Friend WithEvents PedidoCnaoRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents NotaCnaoRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents NotaCsimRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents PrecoCsimRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents EspecialidadeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NotaNaoRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents PedidoCLabel As System.Windows.Forms.Label
    Friend WithEvents PCviasistemaLabel As System.Windows.Forms.Label
    Friend WithEvents PedidoNaoRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents PedidoSimRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents PedidoLabel As System.Windows.Forms.Label
    Friend WithEvents PedidoCsimRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents NotaSimRadioButton As System.Windows.Forms.RadioButton
    Public WithEvents DescontoButton As System.Windows.Forms.Button
    Friend WithEvents NotaCPanel As System.Windows.Forms.Panel
    Friend WithEvents EstoqueNaoRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents EstoqueSimRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents EstiqueLabel1 As System.Windows.Forms.Label
    Public WithEvents ProdutosButton As System.Windows.Forms.Button
    Friend WithEvents ConsignadoPanel As System.Windows.Forms.Panel
    Friend WithEvents ConsignadoNaoRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ConsignadoSimRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ConsiguinadoLabel As System.Windows.Forms.Label
    Friend WithEvents NotaLabel As System.Windows.Forms.Label
    Friend WithEvents PrecoCnaoRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents EspecialidadeLabel As System.Windows.Forms.Label
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents NotaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents PedidoCPanel As System.Windows.Forms.Panel
    Friend WithEvents PrecoCPanel As System.Windows.Forms.Panel
    Friend WithEvents CInternoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CinternoLabel As System.Windows.Forms.Label
    Friend WithEvents RazaoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DescricaoLabel As System.Windows.Forms.Label
    Public WithEvents TipoFabComboBox As System.Windows.Forms.ComboBox
    Public WithEvents TipoLabel As System.Windows.Forms.Label
    Friend WithEvents CodigoTextBox As System.Windows.Forms.TextBox

End Class
