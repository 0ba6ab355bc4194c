Partial Class FormPosicaoPix
    Inherits System.Windows.Forms.Form

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPosicaoPix))
        Me.DataAberturaLabel = New System.Windows.Forms.Label()
        Me.DscCaixaLabel = New System.Windows.Forms.Label()
        Me.CaixaLabel = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.HoraAberturaLabel = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.DinheiroCheckBox = New System.Windows.Forms.CheckBox()
        Me.ChequeCheckBox = New System.Windows.Forms.CheckBox()
        Me.CartaoCheckBox = New System.Windows.Forms.CheckBox()
        Me.CartaoOnCheckBox = New System.Windows.Forms.CheckBox()
        Me.OutrosCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.TerminalTextBox = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.DscTerminalLabel = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.DescontoMaxTextBox = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.DescontoCheckBox = New System.Windows.Forms.CheckBox()
        Me.VendedorCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.SimQtdRadioButton = New System.Windows.Forms.RadioButton()
        Me.NaoQtdRadioButton = New System.Windows.Forms.RadioButton()
        Me.ImpressaoLabel = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.ImpressoraLabel = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.IdentificaClienteLabel = New System.Windows.Forms.Label()
        Me.ImpressoraSLabel = New System.Windows.Forms.Label()
        Me.GavetaSLabel = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.GavetaLabel = New System.Windows.Forms.Label()
        Me.BalancaLabel = New System.Windows.Forms.Label()
        Me.ChequeLabel = New System.Windows.Forms.Label()
        Me.BalancaSLabel = New System.Windows.Forms.Label()
        Me.ChequeSLabel = New System.Windows.Forms.Label()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.VendaDinheiroLabel = New System.Windows.Forms.Label()
        Me.VendaChequeLabel = New System.Windows.Forms.Label()
        Me.VendaConvenioLabel = New System.Windows.Forms.Label()
        Me.VendaCartaoOnLabel = New System.Windows.Forms.Label()
        Me.VendaCartaoLabel = New System.Windows.Forms.Label()
        Me.VendaOutrosLabel = New System.Windows.Forms.Label()
        Me.VendaClienteLabel = New System.Windows.Forms.Label()
        Me.VendaContaLabel = New System.Windows.Forms.Label()
        Me.EntradaOutrosLabel = New System.Windows.Forms.Label()
        Me.EntradaClienteLabel = New System.Windows.Forms.Label()
        Me.EntradaContaLabel = New System.Windows.Forms.Label()
        Me.EntradaConvenioLabel = New System.Windows.Forms.Label()
        Me.EntradaCartaoOnLabel = New System.Windows.Forms.Label()
        Me.EntradaCartaoLabel = New System.Windows.Forms.Label()
        Me.EntradaChequeLabel = New System.Windows.Forms.Label()
        Me.EntradaDinheiroLabel = New System.Windows.Forms.Label()
        Me.SaidaOutrosLabel = New System.Windows.Forms.Label()
        Me.SaidaClienteLabel = New System.Windows.Forms.Label()
        Me.SaidaContaLabel = New System.Windows.Forms.Label()
        Me.SaidaConvenioLabel = New System.Windows.Forms.Label()
        Me.SaidaCartaoOnLabel = New System.Windows.Forms.Label()
        Me.SaidaCartaoLabel = New System.Windows.Forms.Label()
        Me.SaidaChequeLabel = New System.Windows.Forms.Label()
        Me.SaidaDinheiroLabel = New System.Windows.Forms.Label()
        Me.DevolucaoOutrosLabel = New System.Windows.Forms.Label()
        Me.DevolucaoClienteLabel = New System.Windows.Forms.Label()
        Me.DevolucaoContaLabel = New System.Windows.Forms.Label()
        Me.DevolucaoConvenioLabel = New System.Windows.Forms.Label()
        Me.DevolucaoCartaoOnLabel = New System.Windows.Forms.Label()
        Me.DevolucaoCartaoLabel = New System.Windows.Forms.Label()
        Me.DevolucaoChequeLabel = New System.Windows.Forms.Label()
        Me.DevolucaoDinheiroLabel = New System.Windows.Forms.Label()
        Me.SaldoOutrosLabel = New System.Windows.Forms.Label()
        Me.SaldoClienteLabel = New System.Windows.Forms.Label()
        Me.SaldoContaLabel = New System.Windows.Forms.Label()
        Me.SaldoConvenioLabel = New System.Windows.Forms.Label()
        Me.SaldoCartaoOnLabel = New System.Windows.Forms.Label()
        Me.SaldoCartaoLabel = New System.Windows.Forms.Label()
        Me.SaldoChequeLabel = New System.Windows.Forms.Label()
        Me.SaldoDinheiroLabel = New System.Windows.Forms.Label()
        Me.VendaTotalLabel = New System.Windows.Forms.Label()
        Me.EntradaTotalLabel = New System.Windows.Forms.Label()
        Me.DevolucaoTotalLabel = New System.Windows.Forms.Label()
        Me.SaidaTotalLabel = New System.Windows.Forms.Label()
        Me.SaldoTotalLabel = New System.Windows.Forms.Label()
        Me.ContaCorrenteCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.DinheiroLink = New System.Windows.Forms.LinkLabel()
        Me.prtDoc = New System.Drawing.Printing.PrintDocument()
        Me.ChequeLink = New System.Windows.Forms.LinkLabel()
        Me.CartaoLink = New System.Windows.Forms.LinkLabel()
        Me.CartaoTEFLink = New System.Windows.Forms.LinkLabel()
        Me.ConvenioLink = New System.Windows.Forms.LinkLabel()
        Me.ContaCorrenteLink = New System.Windows.Forms.LinkLabel()
        Me.ClienteLink = New System.Windows.Forms.LinkLabel()
        Me.OutrosLink = New System.Windows.Forms.LinkLabel()
        Me.NaoImpRadioButton = New System.Windows.Forms.RadioButton()
        Me.SimImpRadioButton = New System.Windows.Forms.RadioButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TotalLink = New System.Windows.Forms.LinkLabel()
        Me.F6Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F8Button = New System.Windows.Forms.Button()
        Me.F7Button = New System.Windows.Forms.Button()
        Me.F5Button = New System.Windows.Forms.Button()
        Me.F4Button = New System.Windows.Forms.Button()
        Me.F3Button = New System.Windows.Forms.Button()
        Me.F2Button = New System.Windows.Forms.Button()
        Me.VendaPixLabel = New System.Windows.Forms.Label()
        Me.PixLink = New System.Windows.Forms.LinkLabel()
        Me.PixCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.EntradaPixLabel = New System.Windows.Forms.Label()
        Me.SaidaPixLabel = New System.Windows.Forms.Label()
        Me.DevolucaopixLabel = New System.Windows.Forms.Label()
        Me.SaldoPixLabel = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataAberturaLabel
        '
        Me.DataAberturaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.DataAberturaLabel, "DataAberturaLabel")
        Me.DataAberturaLabel.Name = "DataAberturaLabel"
        '
        'DscCaixaLabel
        '
        Me.DscCaixaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.DscCaixaLabel, "DscCaixaLabel")
        Me.DscCaixaLabel.Name = "DscCaixaLabel"
        '
        'CaixaLabel
        '
        Me.CaixaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.CaixaLabel, "CaixaLabel")
        Me.CaixaLabel.Name = "CaixaLabel"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'HoraAberturaLabel
        '
        Me.HoraAberturaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.HoraAberturaLabel, "HoraAberturaLabel")
        Me.HoraAberturaLabel.Name = "HoraAberturaLabel"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'DinheiroCheckBox
        '
        resources.ApplyResources(Me.DinheiroCheckBox, "DinheiroCheckBox")
        Me.DinheiroCheckBox.Name = "DinheiroCheckBox"
        Me.DinheiroCheckBox.UseVisualStyleBackColor = True
        '
        'ChequeCheckBox
        '
        resources.ApplyResources(Me.ChequeCheckBox, "ChequeCheckBox")
        Me.ChequeCheckBox.Name = "ChequeCheckBox"
        Me.ChequeCheckBox.UseVisualStyleBackColor = True
        '
        'CartaoCheckBox
        '
        resources.ApplyResources(Me.CartaoCheckBox, "CartaoCheckBox")
        Me.CartaoCheckBox.Name = "CartaoCheckBox"
        Me.CartaoCheckBox.UseVisualStyleBackColor = True
        '
        'CartaoOnCheckBox
        '
        resources.ApplyResources(Me.CartaoOnCheckBox, "CartaoOnCheckBox")
        Me.CartaoOnCheckBox.Name = "CartaoOnCheckBox"
        Me.CartaoOnCheckBox.UseVisualStyleBackColor = True
        '
        'OutrosCheckBox
        '
        resources.ApplyResources(Me.OutrosCheckBox, "OutrosCheckBox")
        Me.OutrosCheckBox.Name = "OutrosCheckBox"
        Me.OutrosCheckBox.UseVisualStyleBackColor = True
        '
        'Label27
        '
        Me.Label27.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Label27, "Label27")
        Me.Label27.ForeColor = System.Drawing.Color.Blue
        Me.Label27.Name = "Label27"
        '
        'Label29
        '
        resources.ApplyResources(Me.Label29, "Label29")
        Me.Label29.Name = "Label29"
        '
        'Label30
        '
        resources.ApplyResources(Me.Label30, "Label30")
        Me.Label30.Name = "Label30"
        '
        'Label31
        '
        resources.ApplyResources(Me.Label31, "Label31")
        Me.Label31.ForeColor = System.Drawing.Color.Blue
        Me.Label31.Name = "Label31"
        '
        'Label32
        '
        resources.ApplyResources(Me.Label32, "Label32")
        Me.Label32.Name = "Label32"
        '
        'Label33
        '
        resources.ApplyResources(Me.Label33, "Label33")
        Me.Label33.ForeColor = System.Drawing.Color.Blue
        Me.Label33.Name = "Label33"
        '
        'Label34
        '
        resources.ApplyResources(Me.Label34, "Label34")
        Me.Label34.ForeColor = System.Drawing.Color.Red
        Me.Label34.Name = "Label34"
        '
        'Label35
        '
        resources.ApplyResources(Me.Label35, "Label35")
        Me.Label35.Name = "Label35"
        '
        'TerminalTextBox
        '
        resources.ApplyResources(Me.TerminalTextBox, "TerminalTextBox")
        Me.TerminalTextBox.Name = "TerminalTextBox"
        '
        'Label36
        '
        resources.ApplyResources(Me.Label36, "Label36")
        Me.Label36.Name = "Label36"
        '
        'DscTerminalLabel
        '
        Me.DscTerminalLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.DscTerminalLabel, "DscTerminalLabel")
        Me.DscTerminalLabel.ForeColor = System.Drawing.Color.Blue
        Me.DscTerminalLabel.Name = "DscTerminalLabel"
        '
        'Label38
        '
        resources.ApplyResources(Me.Label38, "Label38")
        Me.Label38.Name = "Label38"
        '
        'DescontoMaxTextBox
        '
        resources.ApplyResources(Me.DescontoMaxTextBox, "DescontoMaxTextBox")
        Me.DescontoMaxTextBox.Name = "DescontoMaxTextBox"
        '
        'Label39
        '
        resources.ApplyResources(Me.Label39, "Label39")
        Me.Label39.Name = "Label39"
        '
        'Label40
        '
        resources.ApplyResources(Me.Label40, "Label40")
        Me.Label40.Name = "Label40"
        '
        'DescontoCheckBox
        '
        resources.ApplyResources(Me.DescontoCheckBox, "DescontoCheckBox")
        Me.DescontoCheckBox.Name = "DescontoCheckBox"
        Me.DescontoCheckBox.UseVisualStyleBackColor = True
        '
        'VendedorCheckBox
        '
        resources.ApplyResources(Me.VendedorCheckBox, "VendedorCheckBox")
        Me.VendedorCheckBox.Name = "VendedorCheckBox"
        Me.VendedorCheckBox.UseVisualStyleBackColor = True
        '
        'Label41
        '
        resources.ApplyResources(Me.Label41, "Label41")
        Me.Label41.Name = "Label41"
        '
        'SimQtdRadioButton
        '
        resources.ApplyResources(Me.SimQtdRadioButton, "SimQtdRadioButton")
        Me.SimQtdRadioButton.Name = "SimQtdRadioButton"
        Me.SimQtdRadioButton.UseVisualStyleBackColor = True
        '
        'NaoQtdRadioButton
        '
        resources.ApplyResources(Me.NaoQtdRadioButton, "NaoQtdRadioButton")
        Me.NaoQtdRadioButton.Name = "NaoQtdRadioButton"
        Me.NaoQtdRadioButton.UseVisualStyleBackColor = True
        '
        'ImpressaoLabel
        '
        resources.ApplyResources(Me.ImpressaoLabel, "ImpressaoLabel")
        Me.ImpressaoLabel.Name = "ImpressaoLabel"
        '
        'Label43
        '
        Me.Label43.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Label43, "Label43")
        Me.Label43.Name = "Label43"
        '
        'Label44
        '
        resources.ApplyResources(Me.Label44, "Label44")
        Me.Label44.Name = "Label44"
        '
        'ImpressoraLabel
        '
        Me.ImpressoraLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.ImpressoraLabel, "ImpressoraLabel")
        Me.ImpressoraLabel.ForeColor = System.Drawing.Color.Blue
        Me.ImpressoraLabel.Name = "ImpressoraLabel"
        '
        'Label46
        '
        resources.ApplyResources(Me.Label46, "Label46")
        Me.Label46.Name = "Label46"
        '
        'IdentificaClienteLabel
        '
        Me.IdentificaClienteLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.IdentificaClienteLabel, "IdentificaClienteLabel")
        Me.IdentificaClienteLabel.ForeColor = System.Drawing.Color.Blue
        Me.IdentificaClienteLabel.Name = "IdentificaClienteLabel"
        '
        'ImpressoraSLabel
        '
        Me.ImpressoraSLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.ImpressoraSLabel, "ImpressoraSLabel")
        Me.ImpressoraSLabel.ForeColor = System.Drawing.Color.Blue
        Me.ImpressoraSLabel.Name = "ImpressoraSLabel"
        '
        'GavetaSLabel
        '
        Me.GavetaSLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.GavetaSLabel, "GavetaSLabel")
        Me.GavetaSLabel.ForeColor = System.Drawing.Color.Blue
        Me.GavetaSLabel.Name = "GavetaSLabel"
        '
        'Label50
        '
        resources.ApplyResources(Me.Label50, "Label50")
        Me.Label50.Name = "Label50"
        '
        'Label51
        '
        resources.ApplyResources(Me.Label51, "Label51")
        Me.Label51.Name = "Label51"
        '
        'Label52
        '
        resources.ApplyResources(Me.Label52, "Label52")
        Me.Label52.Name = "Label52"
        '
        'GavetaLabel
        '
        Me.GavetaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.GavetaLabel, "GavetaLabel")
        Me.GavetaLabel.ForeColor = System.Drawing.Color.Blue
        Me.GavetaLabel.Name = "GavetaLabel"
        '
        'BalancaLabel
        '
        Me.BalancaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.BalancaLabel, "BalancaLabel")
        Me.BalancaLabel.ForeColor = System.Drawing.Color.Blue
        Me.BalancaLabel.Name = "BalancaLabel"
        '
        'ChequeLabel
        '
        Me.ChequeLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.ChequeLabel, "ChequeLabel")
        Me.ChequeLabel.ForeColor = System.Drawing.Color.Blue
        Me.ChequeLabel.Name = "ChequeLabel"
        '
        'BalancaSLabel
        '
        Me.BalancaSLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.BalancaSLabel, "BalancaSLabel")
        Me.BalancaSLabel.ForeColor = System.Drawing.Color.Blue
        Me.BalancaSLabel.Name = "BalancaSLabel"
        '
        'ChequeSLabel
        '
        Me.ChequeSLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.ChequeSLabel, "ChequeSLabel")
        Me.ChequeSLabel.ForeColor = System.Drawing.Color.Blue
        Me.ChequeSLabel.Name = "ChequeSLabel"
        '
        'Label58
        '
        resources.ApplyResources(Me.Label58, "Label58")
        Me.Label58.Name = "Label58"
        '
        'VendaDinheiroLabel
        '
        Me.VendaDinheiroLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.VendaDinheiroLabel, "VendaDinheiroLabel")
        Me.VendaDinheiroLabel.Name = "VendaDinheiroLabel"
        '
        'VendaChequeLabel
        '
        Me.VendaChequeLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.VendaChequeLabel, "VendaChequeLabel")
        Me.VendaChequeLabel.Name = "VendaChequeLabel"
        '
        'VendaConvenioLabel
        '
        Me.VendaConvenioLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.VendaConvenioLabel, "VendaConvenioLabel")
        Me.VendaConvenioLabel.Name = "VendaConvenioLabel"
        '
        'VendaCartaoOnLabel
        '
        Me.VendaCartaoOnLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.VendaCartaoOnLabel, "VendaCartaoOnLabel")
        Me.VendaCartaoOnLabel.Name = "VendaCartaoOnLabel"
        '
        'VendaCartaoLabel
        '
        Me.VendaCartaoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.VendaCartaoLabel, "VendaCartaoLabel")
        Me.VendaCartaoLabel.Name = "VendaCartaoLabel"
        '
        'VendaOutrosLabel
        '
        Me.VendaOutrosLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.VendaOutrosLabel, "VendaOutrosLabel")
        Me.VendaOutrosLabel.Name = "VendaOutrosLabel"
        '
        'VendaClienteLabel
        '
        Me.VendaClienteLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.VendaClienteLabel, "VendaClienteLabel")
        Me.VendaClienteLabel.Name = "VendaClienteLabel"
        '
        'VendaContaLabel
        '
        Me.VendaContaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.VendaContaLabel, "VendaContaLabel")
        Me.VendaContaLabel.Name = "VendaContaLabel"
        '
        'EntradaOutrosLabel
        '
        Me.EntradaOutrosLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.EntradaOutrosLabel, "EntradaOutrosLabel")
        Me.EntradaOutrosLabel.ForeColor = System.Drawing.Color.Blue
        Me.EntradaOutrosLabel.Name = "EntradaOutrosLabel"
        '
        'EntradaClienteLabel
        '
        Me.EntradaClienteLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.EntradaClienteLabel, "EntradaClienteLabel")
        Me.EntradaClienteLabel.ForeColor = System.Drawing.Color.Blue
        Me.EntradaClienteLabel.Name = "EntradaClienteLabel"
        '
        'EntradaContaLabel
        '
        Me.EntradaContaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.EntradaContaLabel, "EntradaContaLabel")
        Me.EntradaContaLabel.ForeColor = System.Drawing.Color.Blue
        Me.EntradaContaLabel.Name = "EntradaContaLabel"
        '
        'EntradaConvenioLabel
        '
        Me.EntradaConvenioLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.EntradaConvenioLabel, "EntradaConvenioLabel")
        Me.EntradaConvenioLabel.ForeColor = System.Drawing.Color.Blue
        Me.EntradaConvenioLabel.Name = "EntradaConvenioLabel"
        '
        'EntradaCartaoOnLabel
        '
        Me.EntradaCartaoOnLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.EntradaCartaoOnLabel, "EntradaCartaoOnLabel")
        Me.EntradaCartaoOnLabel.ForeColor = System.Drawing.Color.Blue
        Me.EntradaCartaoOnLabel.Name = "EntradaCartaoOnLabel"
        '
        'EntradaCartaoLabel
        '
        Me.EntradaCartaoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.EntradaCartaoLabel, "EntradaCartaoLabel")
        Me.EntradaCartaoLabel.ForeColor = System.Drawing.Color.Blue
        Me.EntradaCartaoLabel.Name = "EntradaCartaoLabel"
        '
        'EntradaChequeLabel
        '
        Me.EntradaChequeLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.EntradaChequeLabel, "EntradaChequeLabel")
        Me.EntradaChequeLabel.ForeColor = System.Drawing.Color.Blue
        Me.EntradaChequeLabel.Name = "EntradaChequeLabel"
        '
        'EntradaDinheiroLabel
        '
        Me.EntradaDinheiroLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.EntradaDinheiroLabel, "EntradaDinheiroLabel")
        Me.EntradaDinheiroLabel.ForeColor = System.Drawing.Color.Blue
        Me.EntradaDinheiroLabel.Name = "EntradaDinheiroLabel"
        '
        'SaidaOutrosLabel
        '
        Me.SaidaOutrosLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.SaidaOutrosLabel, "SaidaOutrosLabel")
        Me.SaidaOutrosLabel.Name = "SaidaOutrosLabel"
        '
        'SaidaClienteLabel
        '
        Me.SaidaClienteLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.SaidaClienteLabel, "SaidaClienteLabel")
        Me.SaidaClienteLabel.Name = "SaidaClienteLabel"
        '
        'SaidaContaLabel
        '
        Me.SaidaContaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.SaidaContaLabel, "SaidaContaLabel")
        Me.SaidaContaLabel.Name = "SaidaContaLabel"
        '
        'SaidaConvenioLabel
        '
        Me.SaidaConvenioLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.SaidaConvenioLabel, "SaidaConvenioLabel")
        Me.SaidaConvenioLabel.Name = "SaidaConvenioLabel"
        '
        'SaidaCartaoOnLabel
        '
        Me.SaidaCartaoOnLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.SaidaCartaoOnLabel, "SaidaCartaoOnLabel")
        Me.SaidaCartaoOnLabel.Name = "SaidaCartaoOnLabel"
        '
        'SaidaCartaoLabel
        '
        Me.SaidaCartaoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.SaidaCartaoLabel, "SaidaCartaoLabel")
        Me.SaidaCartaoLabel.Name = "SaidaCartaoLabel"
        '
        'SaidaChequeLabel
        '
        Me.SaidaChequeLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.SaidaChequeLabel, "SaidaChequeLabel")
        Me.SaidaChequeLabel.Name = "SaidaChequeLabel"
        '
        'SaidaDinheiroLabel
        '
        Me.SaidaDinheiroLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.SaidaDinheiroLabel, "SaidaDinheiroLabel")
        Me.SaidaDinheiroLabel.Name = "SaidaDinheiroLabel"
        '
        'DevolucaoOutrosLabel
        '
        Me.DevolucaoOutrosLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.DevolucaoOutrosLabel, "DevolucaoOutrosLabel")
        Me.DevolucaoOutrosLabel.ForeColor = System.Drawing.Color.Blue
        Me.DevolucaoOutrosLabel.Name = "DevolucaoOutrosLabel"
        '
        'DevolucaoClienteLabel
        '
        Me.DevolucaoClienteLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.DevolucaoClienteLabel, "DevolucaoClienteLabel")
        Me.DevolucaoClienteLabel.ForeColor = System.Drawing.Color.Blue
        Me.DevolucaoClienteLabel.Name = "DevolucaoClienteLabel"
        '
        'DevolucaoContaLabel
        '
        Me.DevolucaoContaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.DevolucaoContaLabel, "DevolucaoContaLabel")
        Me.DevolucaoContaLabel.ForeColor = System.Drawing.Color.Blue
        Me.DevolucaoContaLabel.Name = "DevolucaoContaLabel"
        '
        'DevolucaoConvenioLabel
        '
        Me.DevolucaoConvenioLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.DevolucaoConvenioLabel, "DevolucaoConvenioLabel")
        Me.DevolucaoConvenioLabel.ForeColor = System.Drawing.Color.Blue
        Me.DevolucaoConvenioLabel.Name = "DevolucaoConvenioLabel"
        '
        'DevolucaoCartaoOnLabel
        '
        Me.DevolucaoCartaoOnLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.DevolucaoCartaoOnLabel, "DevolucaoCartaoOnLabel")
        Me.DevolucaoCartaoOnLabel.ForeColor = System.Drawing.Color.Blue
        Me.DevolucaoCartaoOnLabel.Name = "DevolucaoCartaoOnLabel"
        '
        'DevolucaoCartaoLabel
        '
        Me.DevolucaoCartaoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.DevolucaoCartaoLabel, "DevolucaoCartaoLabel")
        Me.DevolucaoCartaoLabel.ForeColor = System.Drawing.Color.Blue
        Me.DevolucaoCartaoLabel.Name = "DevolucaoCartaoLabel"
        '
        'DevolucaoChequeLabel
        '
        Me.DevolucaoChequeLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.DevolucaoChequeLabel, "DevolucaoChequeLabel")
        Me.DevolucaoChequeLabel.ForeColor = System.Drawing.Color.Blue
        Me.DevolucaoChequeLabel.Name = "DevolucaoChequeLabel"
        '
        'DevolucaoDinheiroLabel
        '
        Me.DevolucaoDinheiroLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.DevolucaoDinheiroLabel, "DevolucaoDinheiroLabel")
        Me.DevolucaoDinheiroLabel.ForeColor = System.Drawing.Color.Blue
        Me.DevolucaoDinheiroLabel.Name = "DevolucaoDinheiroLabel"
        '
        'SaldoOutrosLabel
        '
        Me.SaldoOutrosLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.SaldoOutrosLabel, "SaldoOutrosLabel")
        Me.SaldoOutrosLabel.ForeColor = System.Drawing.Color.Red
        Me.SaldoOutrosLabel.Name = "SaldoOutrosLabel"
        '
        'SaldoClienteLabel
        '
        Me.SaldoClienteLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.SaldoClienteLabel, "SaldoClienteLabel")
        Me.SaldoClienteLabel.ForeColor = System.Drawing.Color.Red
        Me.SaldoClienteLabel.Name = "SaldoClienteLabel"
        '
        'SaldoContaLabel
        '
        Me.SaldoContaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.SaldoContaLabel, "SaldoContaLabel")
        Me.SaldoContaLabel.ForeColor = System.Drawing.Color.Red
        Me.SaldoContaLabel.Name = "SaldoContaLabel"
        '
        'SaldoConvenioLabel
        '
        Me.SaldoConvenioLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.SaldoConvenioLabel, "SaldoConvenioLabel")
        Me.SaldoConvenioLabel.ForeColor = System.Drawing.Color.Red
        Me.SaldoConvenioLabel.Name = "SaldoConvenioLabel"
        '
        'SaldoCartaoOnLabel
        '
        Me.SaldoCartaoOnLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.SaldoCartaoOnLabel, "SaldoCartaoOnLabel")
        Me.SaldoCartaoOnLabel.ForeColor = System.Drawing.Color.Red
        Me.SaldoCartaoOnLabel.Name = "SaldoCartaoOnLabel"
        '
        'SaldoCartaoLabel
        '
        Me.SaldoCartaoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.SaldoCartaoLabel, "SaldoCartaoLabel")
        Me.SaldoCartaoLabel.ForeColor = System.Drawing.Color.Red
        Me.SaldoCartaoLabel.Name = "SaldoCartaoLabel"
        '
        'SaldoChequeLabel
        '
        Me.SaldoChequeLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.SaldoChequeLabel, "SaldoChequeLabel")
        Me.SaldoChequeLabel.ForeColor = System.Drawing.Color.Red
        Me.SaldoChequeLabel.Name = "SaldoChequeLabel"
        '
        'SaldoDinheiroLabel
        '
        Me.SaldoDinheiroLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.SaldoDinheiroLabel, "SaldoDinheiroLabel")
        Me.SaldoDinheiroLabel.ForeColor = System.Drawing.Color.Red
        Me.SaldoDinheiroLabel.Name = "SaldoDinheiroLabel"
        '
        'VendaTotalLabel
        '
        Me.VendaTotalLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.VendaTotalLabel, "VendaTotalLabel")
        Me.VendaTotalLabel.Name = "VendaTotalLabel"
        '
        'EntradaTotalLabel
        '
        Me.EntradaTotalLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.EntradaTotalLabel, "EntradaTotalLabel")
        Me.EntradaTotalLabel.ForeColor = System.Drawing.Color.Blue
        Me.EntradaTotalLabel.Name = "EntradaTotalLabel"
        '
        'DevolucaoTotalLabel
        '
        Me.DevolucaoTotalLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.DevolucaoTotalLabel, "DevolucaoTotalLabel")
        Me.DevolucaoTotalLabel.ForeColor = System.Drawing.Color.Blue
        Me.DevolucaoTotalLabel.Name = "DevolucaoTotalLabel"
        '
        'SaidaTotalLabel
        '
        Me.SaidaTotalLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.SaidaTotalLabel, "SaidaTotalLabel")
        Me.SaidaTotalLabel.Name = "SaidaTotalLabel"
        '
        'SaldoTotalLabel
        '
        Me.SaldoTotalLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.SaldoTotalLabel, "SaldoTotalLabel")
        Me.SaldoTotalLabel.ForeColor = System.Drawing.Color.Red
        Me.SaldoTotalLabel.Name = "SaldoTotalLabel"
        '
        'ContaCorrenteCheckBox
        '
        resources.ApplyResources(Me.ContaCorrenteCheckBox, "ContaCorrenteCheckBox")
        Me.ContaCorrenteCheckBox.Name = "ContaCorrenteCheckBox"
        Me.ContaCorrenteCheckBox.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'Label15
        '
        Me.Label15.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'Label18
        '
        Me.Label18.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.Name = "Label18"
        '
        'Label19
        '
        Me.Label19.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.Name = "Label19"
        '
        'Label20
        '
        Me.Label20.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Name = "Label20"
        '
        'Label21
        '
        Me.Label21.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.Name = "Label21"
        '
        'Label22
        '
        Me.Label22.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.Name = "Label22"
        '
        'Label23
        '
        Me.Label23.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.Name = "Label23"
        '
        'Label25
        '
        Me.Label25.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Label25, "Label25")
        Me.Label25.Name = "Label25"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.SimQtdRadioButton)
        Me.Panel1.Controls.Add(Me.NaoQtdRadioButton)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'DinheiroLink
        '
        Me.DinheiroLink.ActiveLinkColor = System.Drawing.Color.DarkRed
        resources.ApplyResources(Me.DinheiroLink, "DinheiroLink")
        Me.DinheiroLink.LinkColor = System.Drawing.SystemColors.ControlText
        Me.DinheiroLink.Name = "DinheiroLink"
        Me.DinheiroLink.TabStop = True
        Me.DinheiroLink.VisitedLinkColor = System.Drawing.Color.Navy
        '
        'prtDoc
        '
        '
        'ChequeLink
        '
        Me.ChequeLink.ActiveLinkColor = System.Drawing.Color.DarkRed
        resources.ApplyResources(Me.ChequeLink, "ChequeLink")
        Me.ChequeLink.LinkColor = System.Drawing.SystemColors.ControlText
        Me.ChequeLink.Name = "ChequeLink"
        Me.ChequeLink.TabStop = True
        Me.ChequeLink.VisitedLinkColor = System.Drawing.Color.Navy
        '
        'CartaoLink
        '
        Me.CartaoLink.ActiveLinkColor = System.Drawing.Color.DarkRed
        resources.ApplyResources(Me.CartaoLink, "CartaoLink")
        Me.CartaoLink.LinkColor = System.Drawing.SystemColors.ControlText
        Me.CartaoLink.Name = "CartaoLink"
        Me.CartaoLink.TabStop = True
        Me.CartaoLink.VisitedLinkColor = System.Drawing.Color.Navy
        '
        'CartaoTEFLink
        '
        Me.CartaoTEFLink.ActiveLinkColor = System.Drawing.Color.DarkRed
        resources.ApplyResources(Me.CartaoTEFLink, "CartaoTEFLink")
        Me.CartaoTEFLink.LinkColor = System.Drawing.SystemColors.ControlText
        Me.CartaoTEFLink.Name = "CartaoTEFLink"
        Me.CartaoTEFLink.TabStop = True
        Me.CartaoTEFLink.VisitedLinkColor = System.Drawing.Color.Navy
        '
        'ConvenioLink
        '
        Me.ConvenioLink.ActiveLinkColor = System.Drawing.Color.DarkRed
        resources.ApplyResources(Me.ConvenioLink, "ConvenioLink")
        Me.ConvenioLink.LinkColor = System.Drawing.Color.Red
        Me.ConvenioLink.Name = "ConvenioLink"
        Me.ConvenioLink.TabStop = True
        Me.ConvenioLink.VisitedLinkColor = System.Drawing.Color.Brown
        '
        'ContaCorrenteLink
        '
        Me.ContaCorrenteLink.ActiveLinkColor = System.Drawing.Color.DarkRed
        resources.ApplyResources(Me.ContaCorrenteLink, "ContaCorrenteLink")
        Me.ContaCorrenteLink.LinkColor = System.Drawing.SystemColors.ControlText
        Me.ContaCorrenteLink.Name = "ContaCorrenteLink"
        Me.ContaCorrenteLink.TabStop = True
        Me.ContaCorrenteLink.VisitedLinkColor = System.Drawing.Color.Navy
        '
        'ClienteLink
        '
        Me.ClienteLink.ActiveLinkColor = System.Drawing.Color.DarkRed
        resources.ApplyResources(Me.ClienteLink, "ClienteLink")
        Me.ClienteLink.LinkColor = System.Drawing.Color.Red
        Me.ClienteLink.Name = "ClienteLink"
        Me.ClienteLink.TabStop = True
        Me.ClienteLink.VisitedLinkColor = System.Drawing.Color.Brown
        '
        'OutrosLink
        '
        Me.OutrosLink.ActiveLinkColor = System.Drawing.Color.DarkRed
        resources.ApplyResources(Me.OutrosLink, "OutrosLink")
        Me.OutrosLink.LinkColor = System.Drawing.SystemColors.ControlText
        Me.OutrosLink.Name = "OutrosLink"
        Me.OutrosLink.TabStop = True
        Me.OutrosLink.VisitedLinkColor = System.Drawing.Color.Navy
        '
        'NaoImpRadioButton
        '
        resources.ApplyResources(Me.NaoImpRadioButton, "NaoImpRadioButton")
        Me.NaoImpRadioButton.Checked = True
        Me.NaoImpRadioButton.Name = "NaoImpRadioButton"
        Me.NaoImpRadioButton.TabStop = True
        Me.NaoImpRadioButton.UseVisualStyleBackColor = True
        '
        'SimImpRadioButton
        '
        resources.ApplyResources(Me.SimImpRadioButton, "SimImpRadioButton")
        Me.SimImpRadioButton.Name = "SimImpRadioButton"
        Me.SimImpRadioButton.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'TotalLink
        '
        Me.TotalLink.ActiveLinkColor = System.Drawing.Color.DarkRed
        resources.ApplyResources(Me.TotalLink, "TotalLink")
        Me.TotalLink.LinkColor = System.Drawing.SystemColors.ControlText
        Me.TotalLink.Name = "TotalLink"
        Me.TotalLink.TabStop = True
        Me.TotalLink.VisitedLinkColor = System.Drawing.Color.Navy
        '
        'F6Button
        '
        resources.ApplyResources(Me.F6Button, "F6Button")
        Me.F6Button.Name = "F6Button"
        Me.F6Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        resources.ApplyResources(Me.F9Button, "F9Button")
        Me.F9Button.Name = "F9Button"
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F12Button
        '
        resources.ApplyResources(Me.F12Button, "F12Button")
        Me.F12Button.Name = "F12Button"
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F8Button
        '
        resources.ApplyResources(Me.F8Button, "F8Button")
        Me.F8Button.Name = "F8Button"
        Me.F8Button.UseVisualStyleBackColor = True
        '
        'F7Button
        '
        resources.ApplyResources(Me.F7Button, "F7Button")
        Me.F7Button.Name = "F7Button"
        Me.F7Button.UseCompatibleTextRendering = True
        Me.F7Button.UseVisualStyleBackColor = True
        '
        'F5Button
        '
        resources.ApplyResources(Me.F5Button, "F5Button")
        Me.F5Button.Name = "F5Button"
        Me.F5Button.UseVisualStyleBackColor = True
        '
        'F4Button
        '
        resources.ApplyResources(Me.F4Button, "F4Button")
        Me.F4Button.Name = "F4Button"
        Me.F4Button.UseCompatibleTextRendering = True
        Me.F4Button.UseVisualStyleBackColor = True
        '
        'F3Button
        '
        resources.ApplyResources(Me.F3Button, "F3Button")
        Me.F3Button.Name = "F3Button"
        Me.F3Button.UseVisualStyleBackColor = True
        '
        'F2Button
        '
        resources.ApplyResources(Me.F2Button, "F2Button")
        Me.F2Button.Name = "F2Button"
        Me.F2Button.UseVisualStyleBackColor = True
        '
        'VendaPixLabel
        '
        Me.VendaPixLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.VendaPixLabel, "VendaPixLabel")
        Me.VendaPixLabel.Name = "VendaPixLabel"
        '
        'PixLink
        '
        Me.PixLink.ActiveLinkColor = System.Drawing.Color.DarkRed
        resources.ApplyResources(Me.PixLink, "PixLink")
        Me.PixLink.LinkColor = System.Drawing.SystemColors.ControlText
        Me.PixLink.Name = "PixLink"
        Me.PixLink.TabStop = True
        Me.PixLink.VisitedLinkColor = System.Drawing.Color.Navy
        '
        'PixCheckBox
        '
        resources.ApplyResources(Me.PixCheckBox, "PixCheckBox")
        Me.PixCheckBox.Name = "PixCheckBox"
        Me.PixCheckBox.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'EntradaPixLabel
        '
        Me.EntradaPixLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.EntradaPixLabel, "EntradaPixLabel")
        Me.EntradaPixLabel.ForeColor = System.Drawing.Color.Blue
        Me.EntradaPixLabel.Name = "EntradaPixLabel"
        '
        'SaidaPixLabel
        '
        Me.SaidaPixLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.SaidaPixLabel, "SaidaPixLabel")
        Me.SaidaPixLabel.Name = "SaidaPixLabel"
        '
        'DevolucaopixLabel
        '
        Me.DevolucaopixLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.DevolucaopixLabel, "DevolucaopixLabel")
        Me.DevolucaopixLabel.ForeColor = System.Drawing.Color.Blue
        Me.DevolucaopixLabel.Name = "DevolucaopixLabel"
        '
        'SaldoPixLabel
        '
        Me.SaldoPixLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.SaldoPixLabel, "SaldoPixLabel")
        Me.SaldoPixLabel.ForeColor = System.Drawing.Color.Red
        Me.SaldoPixLabel.Name = "SaldoPixLabel"
        '
        'FormPosicaoPix
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SaldoPixLabel)
        Me.Controls.Add(Me.DevolucaopixLabel)
        Me.Controls.Add(Me.SaidaPixLabel)
        Me.Controls.Add(Me.EntradaPixLabel)
        Me.Controls.Add(Me.PixLink)
        Me.Controls.Add(Me.PixCheckBox)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.VendaPixLabel)
        Me.Controls.Add(Me.TotalLink)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.F6Button)
        Me.Controls.Add(Me.NaoImpRadioButton)
        Me.Controls.Add(Me.SimImpRadioButton)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.OutrosLink)
        Me.Controls.Add(Me.ClienteLink)
        Me.Controls.Add(Me.ContaCorrenteLink)
        Me.Controls.Add(Me.ConvenioLink)
        Me.Controls.Add(Me.CartaoTEFLink)
        Me.Controls.Add(Me.CartaoLink)
        Me.Controls.Add(Me.ChequeLink)
        Me.Controls.Add(Me.DinheiroLink)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.SaldoTotalLabel)
        Me.Controls.Add(Me.DevolucaoTotalLabel)
        Me.Controls.Add(Me.SaidaTotalLabel)
        Me.Controls.Add(Me.EntradaTotalLabel)
        Me.Controls.Add(Me.SaldoOutrosLabel)
        Me.Controls.Add(Me.SaldoClienteLabel)
        Me.Controls.Add(Me.SaldoContaLabel)
        Me.Controls.Add(Me.SaldoConvenioLabel)
        Me.Controls.Add(Me.SaldoCartaoOnLabel)
        Me.Controls.Add(Me.SaldoCartaoLabel)
        Me.Controls.Add(Me.SaldoChequeLabel)
        Me.Controls.Add(Me.SaldoDinheiroLabel)
        Me.Controls.Add(Me.DevolucaoOutrosLabel)
        Me.Controls.Add(Me.DevolucaoClienteLabel)
        Me.Controls.Add(Me.DevolucaoContaLabel)
        Me.Controls.Add(Me.DevolucaoConvenioLabel)
        Me.Controls.Add(Me.DevolucaoCartaoOnLabel)
        Me.Controls.Add(Me.DevolucaoCartaoLabel)
        Me.Controls.Add(Me.DevolucaoChequeLabel)
        Me.Controls.Add(Me.DevolucaoDinheiroLabel)
        Me.Controls.Add(Me.SaidaOutrosLabel)
        Me.Controls.Add(Me.SaidaClienteLabel)
        Me.Controls.Add(Me.SaidaContaLabel)
        Me.Controls.Add(Me.SaidaConvenioLabel)
        Me.Controls.Add(Me.SaidaCartaoOnLabel)
        Me.Controls.Add(Me.SaidaCartaoLabel)
        Me.Controls.Add(Me.SaidaChequeLabel)
        Me.Controls.Add(Me.SaidaDinheiroLabel)
        Me.Controls.Add(Me.EntradaOutrosLabel)
        Me.Controls.Add(Me.EntradaClienteLabel)
        Me.Controls.Add(Me.EntradaContaLabel)
        Me.Controls.Add(Me.EntradaConvenioLabel)
        Me.Controls.Add(Me.EntradaCartaoOnLabel)
        Me.Controls.Add(Me.EntradaCartaoLabel)
        Me.Controls.Add(Me.EntradaChequeLabel)
        Me.Controls.Add(Me.EntradaDinheiroLabel)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F8Button)
        Me.Controls.Add(Me.F7Button)
        Me.Controls.Add(Me.F5Button)
        Me.Controls.Add(Me.F4Button)
        Me.Controls.Add(Me.F3Button)
        Me.Controls.Add(Me.F2Button)
        Me.Controls.Add(Me.Label58)
        Me.Controls.Add(Me.BalancaSLabel)
        Me.Controls.Add(Me.ChequeSLabel)
        Me.Controls.Add(Me.BalancaLabel)
        Me.Controls.Add(Me.ChequeLabel)
        Me.Controls.Add(Me.GavetaLabel)
        Me.Controls.Add(Me.Label51)
        Me.Controls.Add(Me.Label52)
        Me.Controls.Add(Me.Label50)
        Me.Controls.Add(Me.GavetaSLabel)
        Me.Controls.Add(Me.ImpressoraSLabel)
        Me.Controls.Add(Me.IdentificaClienteLabel)
        Me.Controls.Add(Me.Label46)
        Me.Controls.Add(Me.ImpressoraLabel)
        Me.Controls.Add(Me.Label44)
        Me.Controls.Add(Me.Label43)
        Me.Controls.Add(Me.ImpressaoLabel)
        Me.Controls.Add(Me.Label41)
        Me.Controls.Add(Me.VendedorCheckBox)
        Me.Controls.Add(Me.DescontoCheckBox)
        Me.Controls.Add(Me.Label40)
        Me.Controls.Add(Me.Label39)
        Me.Controls.Add(Me.DescontoMaxTextBox)
        Me.Controls.Add(Me.Label38)
        Me.Controls.Add(Me.Label36)
        Me.Controls.Add(Me.TerminalTextBox)
        Me.Controls.Add(Me.Label35)
        Me.Controls.Add(Me.Label34)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.Label30)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.OutrosCheckBox)
        Me.Controls.Add(Me.ContaCorrenteCheckBox)
        Me.Controls.Add(Me.CartaoOnCheckBox)
        Me.Controls.Add(Me.CartaoCheckBox)
        Me.Controls.Add(Me.ChequeCheckBox)
        Me.Controls.Add(Me.DinheiroCheckBox)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.HoraAberturaLabel)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.DataAberturaLabel)
        Me.Controls.Add(Me.DscCaixaLabel)
        Me.Controls.Add(Me.CaixaLabel)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.VendaTotalLabel)
        Me.Controls.Add(Me.VendaOutrosLabel)
        Me.Controls.Add(Me.VendaClienteLabel)
        Me.Controls.Add(Me.VendaContaLabel)
        Me.Controls.Add(Me.VendaConvenioLabel)
        Me.Controls.Add(Me.VendaCartaoOnLabel)
        Me.Controls.Add(Me.VendaCartaoLabel)
        Me.Controls.Add(Me.VendaChequeLabel)
        Me.Controls.Add(Me.VendaDinheiroLabel)
        Me.Controls.Add(Me.DscTerminalLabel)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label22)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "FormPosicaoPix"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
