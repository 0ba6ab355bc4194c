' Runs the Pix till position screen from loading to closing, including the Pix column in every
' payment list. Load reads the till row and sets the state the screen shares: _drCaixa, _bFechado,
' _bVisualiza, _drTerminal and _bEcf. PreencheDadosCaixa fills the labels and calls PegaTerminal,
' which sets _bEcf; VerificaTerminal, Sangria and PreencheTerminal then read that flag and the
' terminal row. Queries, the delivery warning, the withdrawal and the statement are handled by
' FormPosicao's shared helpers, which receive this screen's own printers and the MontaExtratoSat
' block. Autoriza asks another user through the login dialog and records the permission as an
' occurrence.
Partial Public Class FormPosicaoPix

    ''' <summary>
    ''' The lines of the ECF steps, written to the terminal's log through GravaLog.
    ''' </summary>
    Private _sbLog As New System.Text.StringBuilder

    ''' <summary>
    ''' Reads the till of the user the caller names in _sCaixa, keeps its status for F9 and fills
    ''' the screen; the values show only for a user with function 340.
    ''' </summary>
    Private Sub FormPosicaoPix_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' The shared command gets its connection before anything else, because PegaDadosCaixa
            ' and the permission check both run on it.
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _drCaixa = PegaDadosCaixa()
            ' With no till row the load stops here and leaves _drCaixa Nothing; Shown then warns
            ' and closes the screen.
            If _drCaixa Is Nothing Then Exit Sub
            _sStsInicial = _drCaixa("STS_CAIXA").ToString
            ' Only statuses A and U count as open. Any other status, an empty one included, marks
            ' the till closed, and that changes the date labels and the terminal box.
            _bFechado = Not {"A", "U"}.Contains(_sStsInicial)
            _bVisualiza = Conexao.Permissao.Autoriza_Modulo_Funcao(340, _drCaixa("COD_USUARIO_SISTEMA"), sCodLoja, _oComando.Connection)
            ' This has to come after _bFechado is set, because PreencheDadosCaixa picks the
            ' opening date or the billing date from it.
            PreencheDadosCaixa(_bVisualiza)
            Parametros(False)
            ' From here on a terminal typed in its box is looked up when the box is left; F9 stops it.
            _bVerEcf = True
        Catch ex As Exception
            ' On an error the message is shown and the screen still opens with whatever was filled
            ' so far.
            MessageBox.Show(Me, ex.Message, "Erro FormPosicaoPix_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' A user with no till leaves at once; a closed till waits for its terminal, an open one for F3.
    ''' </summary>
    Private Sub FormPosicaoPix_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If _drCaixa Is Nothing Then
            MessageBox.Show(Me, "Caixa " & _sCaixa & " Não Cadastrado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' _drCaixa is Nothing here, so FormClosing skips re-reading the row while Sair closes
            ' the screen.
            Sair()
        ElseIf _bFechado Then
            TerminalTextBox.Select()
        Else
            F3Button.Select()
        End If
    End Sub

    ''' <summary>
    ''' Hands the caller the till row as it stands when the screen closes.
    ''' </summary>
    Private Sub FormPosicaoPix_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Re-reads the row so the caller sees the totals and status left by this screen's
        ' movements, opening and closing.
        If _drCaixa IsNot Nothing Then _drCaixa = PegaDadosCaixa()
    End Sub

    Private Function PegaDadosCaixa() As DataRow
        ' PrimeiraLinha clears the shared command's parameters and replaces its text, so this must
        ' not run while another query on _oComando is half built.
        Return FormPosicao.PrimeiraLinha(_oComando, ComandoClass.SelectDadosCaixa(_sCaixa, sCodLoja), "TB_DADOS_CAIXA")
    End Function

    ''' <summary>
    ''' Reads the terminal's row; its printer code tells whether the terminal drives an ECF.
    ''' </summary>
    Private Function PegaTerminal(ByVal sTerminal As String) As DataRow
        Dim drTerminal As DataRow = FormPosicao.PrimeiraLinha(_oComando, ComandoClass.SelectTerminal(sTerminal, True, sCodLoja), "TB_TERMINAL")
        ' Example codes: a missing row, "", "0" (SAT or NFC-e, by FLG_TIPO_TERMINAL), "M" or "N"
        ' each give _bEcf False. Any other code, such as "2", counts as an ECF.
        _bEcf = drTerminal IsNot Nothing AndAlso Not {"", "0", "M", "N"}.Contains(drTerminal("COD_IMPRESSORA_FISCAL").ToString.Trim)
        Return drTerminal
    End Function

    ''' <summary>
    ''' Opens (True) or locks (False) the till's parameters; F4 asks for them while they are locked.
    ''' A closed till keeps its terminal open, so it can be chosen before F12 opens the till.
    ''' </summary>
    Private Sub Parametros(ByVal bEdita As Boolean)
        ' The checkboxes, the discount box and the two radio pairs switch together; these are the
        ' values F4 unlocks.
        For Each oControle As Control In New Control() {DinheiroCheckBox, ChequeCheckBox, CartaoCheckBox, CartaoOnCheckBox, OutrosCheckBox, ContaCorrenteCheckBox, PixCheckBox,
                                                        DescontoMaxTextBox, DescontoCheckBox, VendedorCheckBox, SimQtdRadioButton, NaoQtdRadioButton, SimImpRadioButton, NaoImpRadioButton}
            oControle.Enabled = bEdita
        Next
        ' Example: locked (False) on a closed till leaves the terminal box enabled, so a terminal
        ' can still be chosen.
        TerminalTextBox.Enabled = bEdita OrElse _bFechado
        ' F4 is offered only while the parameters are locked.
        F4Button.Enabled = Not bEdita
    End Sub

    Private Sub VerificaEntrega()
        ' The pending deliveries are counted from the till's DTA_ABERTURA up to now.
        FormPosicao.EntregasPendentes(Me, _oComando, _drCaixa)
    End Sub

    Private Function Sangria(ByVal dt As DataTable, ByVal sMeio As String, ByVal bFecha As Boolean, ByVal dValor As Decimal, ByVal sSql As String,
                             ByRef bImpressao As Boolean, Optional ByRef sErro As String = "") As Boolean
        ' The first row of dt is the movement's definition: GravaSangria reads FLG_OPERACAO, the
        ' descriptions and the related codes from it.
        Return FormPosicao.GravaSangria(Me, _oComando, _drCaixa, _drTerminal, _bEcf, dt.Rows(0), sMeio, bFecha, dValor, sSql, bImpressao, sErro,
                                AddressOf ImpSangriaSAT, AddressOf ImpSangriaNfcE, AddressOf Imprimir, AddressOf SangriaEcf)
    End Function

    Private Function Extrato(ByVal dtVenda As DataTable, ByVal dtCaixaAbFec As DataTable, ByVal sCaixa As String, ByVal sSeparador As String) As String
        ' The order of this list is the order of the statement's blocks within each day, and Pix
        ' comes last; MontaExtratoSat builds each block.
        Return FormPosicao.MontaExtrato(Me, dtVenda, dtCaixaAbFec, sCaixa, sSeparador, AddressOf MontaExtratoSat, {MeioPagamento.Cartao, MeioPagamento.TEF, MeioPagamento.Cheque, MeioPagamento.Conta_Corrente, MeioPagamento.Convenio, MeioPagamento.Crediario, MeioPagamento.Dinheiro, MeioPagamento.Outros, MeioPagamento.Pix})
    End Function

    Private Sub PreencheDadosCaixa(ByVal bValores As Boolean)
        ' VLR_<column>_<type> names the till row's fields, for example VLR_PIX_SAIDA; the indexes
        ' of aColuna and aTipo line up with the rows and columns of aValor.
        Dim aColuna() As String = {"DINHEIRO", "CHEQUE", "CARTAO", "CARTAOON", "CONVENIO", "CORRENTE", "CLIENTE", "OUTROS", "PIX"}
        Dim aTipo() As String = {"VENDAS", "ENTRADA", "SAIDA", "DEVOLUCAO"}
        ' The rows follow aTipo's order, and one more row at index 4 holds each column's balance.
        ' The columns follow aColuna, so a new payment type needs a label in every row and a name
        ' in aColuna.
        Dim aValor()() As Label = {
            New Label() {VendaDinheiroLabel, VendaChequeLabel, VendaCartaoLabel, VendaCartaoOnLabel, VendaConvenioLabel, VendaContaLabel, VendaClienteLabel, VendaOutrosLabel, VendaPixLabel},
            New Label() {EntradaDinheiroLabel, EntradaChequeLabel, EntradaCartaoLabel, EntradaCartaoOnLabel, EntradaConvenioLabel, EntradaContaLabel, EntradaClienteLabel, EntradaOutrosLabel, EntradaPixLabel},
            New Label() {SaidaDinheiroLabel, SaidaChequeLabel, SaidaCartaoLabel, SaidaCartaoOnLabel, SaidaConvenioLabel, SaidaContaLabel, SaidaClienteLabel, SaidaOutrosLabel, SaidaPixLabel},
            New Label() {DevolucaoDinheiroLabel, DevolucaoChequeLabel, DevolucaoCartaoLabel, DevolucaoCartaoOnLabel, DevolucaoConvenioLabel, DevolucaoContaLabel, DevolucaoClienteLabel, DevolucaoOutrosLabel, DevolucaoPixLabel},
            New Label() {SaldoDinheiroLabel, SaldoChequeLabel, SaldoCartaoLabel, SaldoCartaoOnLabel, SaldoConvenioLabel, SaldoContaLabel, SaldoClienteLabel, SaldoOutrosLabel, SaldoPixLabel}}
        ' aTotal and dTotal have one slot for each row of aValor: sales, entries, withdrawals,
        ' returns and balance.
        Dim aTotal() As Label = {VendaTotalLabel, EntradaTotalLabel, SaidaTotalLabel, DevolucaoTotalLabel, SaldoTotalLabel}
        Dim dTotal(4) As Decimal

        Try
            ' It is cleared first, so a till with no terminal leaves _drTerminal Nothing for
            ' VerificaTerminal and Sangria.
            _drTerminal = Nothing
            With _drCaixa
                CaixaLabel.Text = .Item("COD_USUARIO_SISTEMA")
                DscCaixaLabel.Text = .Item("DSC_USUARIO_SISTEMA").ToString
                ' An open till shows when it was opened. A closed one shows the company's billing
                ' date and the current time, which is when it would open.
                If _bFechado = False Then
                    DataAberturaLabel.Text = _oData.DToC(CDate(.Item("DTA_ABERTURA")))
                    HoraAberturaLabel.Text = _oData.DToHS(CDate(.Item("DTA_ABERTURA")))
                Else
                    DataAberturaLabel.Text = _oData.DToC(CDate(drEmpresa("DTA_FATURAMENTO")))
                    HoraAberturaLabel.Text = _oData.DToHS(Date.Now)
                End If
                DinheiroCheckBox.Checked = (.Item("FLG_DINHEIRO").ToString = "S")
                ChequeCheckBox.Checked = (.Item("FLG_CHEQUE").ToString = "S")
                CartaoCheckBox.Checked = (.Item("FLG_CARTAO").ToString = "S")
                CartaoOnCheckBox.Checked = (.Item("FLG_CARTAO_ON").ToString = "S")
                ContaCorrenteCheckBox.Checked = (.Item("FLG_CONTA_CORRENTE").ToString = "S")
                OutrosCheckBox.Checked = (.Item("FLG_OUTROS").ToString = "S")
                PixCheckBox.Checked = (.Item("FLG_PIX").ToString = "S")
                TerminalTextBox.Text = .Item("COD_TERMINAL").ToString
                DscTerminalLabel.Text = .Item("DSC_TERMINAL").ToString
                DescontoMaxTextBox.Text = objAUX.FormatDec(.Item("PER_DESCONTO_MAXIMO"), 2, True)
                DescontoCheckBox.Checked = (.Item("FLG_DESCONTO").ToString = "S")
                VendedorCheckBox.Checked = (.Item("FLG_ALTERA_VENDEDOR").ToString = "S")
                SimQtdRadioButton.Checked = (.Item("FLG_DIGITA_QUANTIDADE").ToString = "S")
                ' Each radio pair takes one flag, and its "Não" button is simply the opposite of
                ' "Sim".
                NaoQtdRadioButton.Checked = Not SimQtdRadioButton.Checked
                SimImpRadioButton.Checked = (.Item("FLG_IMPRIME").ToString = "S")
                NaoImpRadioButton.Checked = Not SimImpRadioButton.Checked

                If .Item("COD_TERMINAL").ToString <> String.Empty Then
                    ' PegaTerminal also sets _bEcf, so the ECF flag follows the till's stored
                    ' terminal from load onward.
                    _drTerminal = PegaTerminal(Trim(TerminalTextBox.Text))
                    PreencheTerminal(_drTerminal)
                End If

                ' Each payment type's row: sales and entries add to its balance, withdrawals and
                ' returns take from it; each column adds up in the totals.
                If bValores = True Then
                    ' Example for one column: sales 100, entries 20, withdrawals 30, returns 5
                    ' give a balance of 100 + 20 − 30 − 5 = 85.
                    For i As Integer = 0 To aColuna.Length - 1
                        Dim dSaldo As Decimal = 0
                        For t As Integer = 0 To aTipo.Length - 1
                            aValor(t)(i).Text = objAUX.FormatDec(.Item("VLR_" & aColuna(i) & "_" & aTipo(t)), iCasasVlr, True)
                            ' The total adds the value parsed back from the label's formatted
                            ' text, so it matches the rounded figures shown rather than the raw
                            ' field.
                            dTotal(t) += Convert.ToDecimal(aValor(t)(i).Text)
                            ' t below 2 covers sales and entries, which add; withdrawals and
                            ' returns subtract.
                            dSaldo += If(t < 2, 1, -1) * Convert.ToDecimal(aValor(t)(i).Text)
                        Next
                        aValor(4)(i).Text = objAUX.FormatDec(dSaldo, iCasasVlr, True)
                        ' The balance total is also taken from the formatted label, like the other
                        ' rows' totals.
                        dTotal(4) += Convert.ToDecimal(aValor(4)(i).Text)
                    Next
                    For t As Integer = 0 To aTotal.Length - 1
                        aTotal(t).Text = objAUX.FormatDec(dTotal(t), iCasasVlr, True)
                    Next
                End If
            End With

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PreencheDadosCaixa", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub PreencheTerminal(ByVal drTerminal As DataRow)
        Dim strNenhuma As String = "NENHUMA"

        Try
            With drTerminal
                DscTerminalLabel.Text = Trim(.Item("DSC_TERMINAL").ToString)
                ' Without a fiscal printer description the label shows NENHUMA. With code "0" and
                ' a terminal type, the type's description (SAT or NFC-e) replaces the printer's
                ' name.
                If Trim(.Item("DSC_IMPRESSORAS_FISCAL").ToString) = String.Empty Then
                    ImpressoraLabel.Text = strNenhuma
                ElseIf (.Item("COD_IMPRESSORA_FISCAL").ToString = "0") AndAlso _
                       (Trim(.Item("FLG_TIPO_TERMINAL").ToString) <> String.Empty) Then
                    ImpressoraLabel.Text = Trim(.Item("DSC_TIPO_TERMINAL").ToString)
                Else
                    ImpressoraLabel.Text = Trim(.Item("DSC_IMPRESSORAS_FISCAL").ToString)
                End If
                ' Empty ports show "-" and empty devices show NENHUMA.
                ImpressoraSLabel.Text = IIf(Trim(.Item("IDE_PORTA").ToString) = String.Empty, _
                                            "-", Trim(.Item("IDE_PORTA").ToString))
                GavetaLabel.Text = IIf(Trim(.Item("COD_GAVETA").ToString) = String.Empty, _
                                       strNenhuma, _
                                       Trim(.Item("COD_GAVETA").ToString))
                GavetaSLabel.Text = IIf(Trim(.Item("IDE_PORTA_GAVETA").ToString) = String.Empty, _
                                            "-", Trim(.Item("IDE_PORTA_GAVETA").ToString))
                ChequeLabel.Text = IIf(Trim(.Item("DSC_IMPRESSORAS_CHEQUE").ToString) = String.Empty, _
                                       strNenhuma, _
                                       Trim(.Item("DSC_IMPRESSORAS_CHEQUE").ToString))
                ChequeSLabel.Text = IIf(Trim(.Item("IDE_PORTA_CHEQUE").ToString) = String.Empty, _
                                            "-", Trim(.Item("IDE_PORTA_CHEQUE").ToString))
                BalancaLabel.Text = IIf(Trim(.Item("DSC_BALANCA").ToString) = String.Empty, _
                                        strNenhuma, _
                                        Trim(.Item("DSC_BALANCA").ToString))
                BalancaSLabel.Text = IIf(Trim(.Item("IDE_PORTA_BALANCA").ToString) = String.Empty, _
                                             "-", Trim(.Item("IDE_PORTA_BALANCA").ToString))

                ' The print yes/no choice appears only for code "M" terminals.
                If .Item("COD_IMPRESSORA_FISCAL").ToString = "M" Then
                    ImpressaoLabel.Visible = True
                    SimImpRadioButton.Visible = True
                    NaoImpRadioButton.Visible = True
                Else
                    ImpressaoLabel.Visible = False
                    SimImpRadioButton.Visible = False
                    NaoImpRadioButton.Visible = False
                End If

                ' Only "N" shows "Não"; any other value, empty included, shows "Sim".
                If .Item("FLG_IDENTIFICACAO").ToString = "N" Then
                    IdentificaClienteLabel.Text = "Não"
                Else
                    IdentificaClienteLabel.Text = "Sim"
                End If
            End With

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PreencheTerminal", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub Sair()

        Try
            ' Hiding first takes the screen away before Close runs FormClosing, which re-reads the
            ' till row.
            Me.Hide()
            Me.Close()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Decides whether the chosen terminal can work with this till: True means ready, otherwise
    ''' sMsg holds the reason or the printer library's error text. With no terminal row or an empty
    ''' box it returns False and leaves sMsg as it was. Exit Try jumps to the focus handling at the
    ''' end.
    ''' </summary>
    Private Function VerificaTerminal(ByRef sMsg As String) As Boolean
        Dim bRet As Boolean
        Dim sTxt As New String("")

        bRet = False

        Try

            If _drTerminal IsNot Nothing Then

                ' An empty printer code means the terminal has nothing to print on.
                If _drTerminal.Item("COD_IMPRESSORA_FISCAL").ToString.Trim = String.Empty Then
                    sMsg = "Não Há NENHUMA Impressora Configurada Neste Terminal."
                    Exit Try
                End If

                ' In manual mode only a code "M" terminal is accepted.
                If _bManual Then

                    If _drTerminal.Item("COD_IMPRESSORA_FISCAL").ToString.Trim <> "M" Then
                        sMsg = "Esse Não é um Terminal de Homologação."
                        Exit Try
                    End If
                End If

                If Me.TerminalTextBox.Text.Trim <> String.Empty Then

                    ' The terminal structure is reset so no values from an earlier terminal
                    ' remain.
                    _strTerminal = Nothing

                    ' The ECF file's name comes from the working folder, the store code padded to
                    ' 4 digits and the terminal padded to 3. Example: store 12, terminal 5 gives
                    ' ECF0012.005.
                    sTxt = CurDir() : objAUX.AjeitaPath(sTxt, "\") : sTxt = sTxt & "ECF" & objSTR.PadL(drEmpresa("COD_LOJA").ToString, 4, "0"c)
                    sTxt = sTxt & "." & objSTR.PadL(Me.TerminalTextBox.Text, 3, "0"c)

                    If IO.File.Exists(sTxt) Then

                        _strTerminal.sTerminal = Me.TerminalTextBox.Text
                        _strTerminal.sImpressora = _drTerminal.Item("DSC_IMPRESSORAS_FISCAL").ToString
                        _strTerminal.iVias = CInt(_drTerminal.Item("QTD_VIAS_CUPOM").ToString)
                        _strTerminal.sTexto = _drTerminal.Item("FLG_ARQUIVO_TEXTO").ToString
                        _strTerminal.sPorta = _drTerminal.Item("IDE_PORTA").ToString
                        _strTerminal.sTipo = _drTerminal.Item("COD_IMPRESSORA_FISCAL").ToString

                        ' If ArquivoEcf returns False, bRet stays False and no message is set
                        ' here.
                        If ImpressoraFiscal.Fiscal.ArquivoEcf(_strTerminal) Then
                            If _bEcf Then

                                ' For an ECF the library is told to return errors. The printer is
                                ' checked only when Verificaserie accepts the serial number, and
                                ' sMsg always takes the library's error buffer, which may be
                                ' empty.
                                ImpressoraFiscal.Fiscal.GravarTagInfoIni_SN(_strTerminal.sTipo, "ECF\RetornarAvisoErro", "RetornaErro")

                                If Verificaserie(_strTerminal.sNroSerie) Then
                                    bRet = ImpressoraFiscal.Fiscal.VerificaImpressora(_strTerminal.sTipo)
                                End If

                                sMsg = ImpressoraFiscal.Fiscal._sbErro.ToString

                                ImpressoraFiscal.Fiscal.VerificaImposto()

                            ElseIf Not _bFechado Then
                                bRet = True
                            Else

                                ' A closed till on a non-ECF terminal checks its device by printer
                                ' code before it can open.
                                Select Case _drTerminal.Item("COD_IMPRESSORA_FISCAL").ToString.Trim
                                    Case "0" 'SAT Sat Bematech 2X

                                        Dim impSat As ClassSAT.SAT.ImpressoraSat
                                        Dim vSat As ClassSAT.SAT.VendaSat

                                        If _drTerminal.Item("FLG_TIPO_TERMINAL").ToString.Trim = "S" Then

                                            vSat = Nothing
                                            impSat = Nothing

                                            _oMsg = New Auxiliares.FrmShowAlert
                                            _oMsg.lblMSG.Text = "Aguardando Resposta [SAT]"
                                            _oMsg.Show(Me)
                                            _oMsg.Refresh()
                                            _oMsg.lblMSG.Refresh()

                                            impSat.sTerminal = _drTerminal("COD_TERMINAL").ToString.Trim
                                            impSat.sPorta = _drTerminal.Item("IDE_PORTA").ToString.Trim
                                            ' The SAT port setting is the first ";"-separated
                                            ' field of DSC_AUXILIAR with the ";" put back.
                                            impSat.sPortaCfg = objSTR.RetString(_drTerminal.Item("DSC_AUXILIAR").ToString.Trim, ";", 1) & ";"

                                            ' The waiting alert is closed before ConsultarSAT
                                            ' runs.
                                            FechaShow(_oMsg)

                                            bRet = ClassSAT.SAT.ConsultarSAT(Me, impSat, vSat)

                                            If Not bRet Then
                                                sMsg = "Não Foi Possível Consultar SAT !"
                                            End If

                                            ImpressoraFiscal.Fiscal.VerificaImposto()

                                        Else

                                            ImpressoraFiscal.Nfce.oTela = Me
                                            ' For NFC-e the terminal and series come from the till
                                            ' row, not the terminal row. After the contingency
                                            ' check the terminal is accepted whatever that check
                                            ' showed.
                                            ImpressoraFiscal.Nfce._sTerminal = CStr(_drCaixa.Item("COD_TERMINAL"))
                                            ImpressoraFiscal.Nfce._sNumSerie = _drCaixa("NRO_SERIE").ToString
                                            ImpressoraFiscal.Nfce.CtgValidade(Me, True, _drCaixa.Item("COD_TERMINAL").ToString.Trim)
                                            bRet = True
                                        End If

                                    Case "N"

                                        ' A text printer needs a printer description, which comes
                                        ' from the terminal row filled above.
                                        If _strTerminal.sImpressora = String.Empty Then
                                            sMsg = "Não Localizado o Tipo da Impressora !"
                                        Else
                                            bRet = True
                                        End If

                                        ImpressoraFiscal.Fiscal.VerificaImposto()

                                    Case "M" 'SAT Homologação

                                        ' A homologation SAT is checked by VerificaSAThomo; on
                                        ' success any message it left is cleared.
                                        bRet = VerificaSAThomo(Me.TerminalTextBox.Text.Trim, sMsg)

                                        If bRet Then
                                            sMsg = String.Empty
                                        End If

                                    Case Else
                                        sMsg = "Não Localizado o Tipo da Impressora !"
                                        bRet = False
                                End Select

                            End If

                        End If

                    Else
                        sMsg = "Não Existe Arquivo ECF para o Terminal " & Me.TerminalTextBox.Text & "!"
                    End If
                End If
            End If

            ' On failure the terminal code is selected so the user can type it again at once.
            If Not bRet Then
                Me.TerminalTextBox.Select()
                Me.TerminalTextBox.SelectAll()
            End If

            _oMsg.Close()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificaTerminal", MessageBoxButtons.OK, MessageBoxIcon.Error)
            bRet = False
        Finally
            ' FechaShow also runs when an exception occurred, so the alert never stays open.
            FechaShow(_oMsg)
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Opens the login dialog for module iMod and returns True only when the user identified there
    ''' may use it, or, with bFecha, when anyone confirms the early Z reduction. Each permission
    ''' granted is recorded as an occurrence of type "K" against the till.
    ''' </summary>
    Private Function Autoriza(ByVal iMod As Integer, Optional ByVal bFecha As Boolean = False) As Boolean

        Dim oFormGenericLog As New Conexao.FormLogSql

        Dim bRegistro As Boolean = False

        Try
            Autoriza = False

            ' Until the dialog returns a user, the authorizer defaults to the till's user and the
            ' access row to the current user.
            _sUsuarioAutoriza = _drCaixa("COD_USUARIO_SISTEMA")
            _drAcesso = _drUsuario

            oFormGenericLog._sCodLoja = sCodLoja

            oFormGenericLog._iModulo = iMod
            oFormGenericLog._bCaixa = True

            oFormGenericLog._oConexao = _oComando.Connection

            Call oFormGenericLog.ShowDialog(Me)

            ' F9 or no user identified leaves the result False and records nothing.
            If Not oFormGenericLog._bF9 AndAlso Not oFormGenericLog._drUsuario Is Nothing Then

                _sUsuarioAutoriza = oFormGenericLog._drUsuario("COD_USUARIO_SISTEMA")

                ' In the Z reduction path the user is accepted without _bAcesso being checked;
                ' only the confirmation is recorded.
                If Not bFecha Then

                    If oFormGenericLog._bAcesso Then
                        Autoriza = True
                        _drAcesso = oFormGenericLog._drUsuario

                        ' Modules 353, 340, 324 and 343 each write their own occurrence text
                        ' naming the authorizer and the till.
                        Select Case iMod

                            Case 353
                                bRegistro = Conexao.Util.Registra_Ocor("Usuário " + _sUsuarioAutoriza + " Autorizou Acesso ao Acerto Caixa-F6 (Caixa - " + _
                                                          _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim + ") ao Usuário" & _
                                                          _drCaixa("COD_USUARIO_SISTEMA") & " .", _oData.DToST(Conexao.Util.PegaData), _
                                                          sCodLoja, "K", _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim, _sUsuarioAutoriza, _oComando.Connection)

                            Case 340
                                bRegistro = Conexao.Util.Registra_Ocor("Usuário " + _sUsuarioAutoriza + " Autorizou Acesso à Posição de Caixa - " + _
                                _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim, _oData.DToST(Conexao.Util.PegaData), sCodLoja, _
                                "K", _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim, _sUsuarioAutoriza, _oComando.Connection)

                            Case 324
                                bRegistro = Conexao.Util.Registra_Ocor("Usuário " + _sUsuarioAutoriza + " Autorizou Acesso a Administração (Caixa - " + _
                                _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim + ").", _oData.DToST(Conexao.Util.PegaData), sCodLoja, _
                                "K", _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim, _sUsuarioAutoriza, _oComando.Connection)

                            Case 343
                                bRegistro = Conexao.Util.Registra_Ocor("Usuário " + _sUsuarioAutoriza + " Autorizou Sangria (Caixa - " + _
                                _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim + ").", _oData.DToST(Conexao.Util.PegaData), sCodLoja, _
                                "K", _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim, _sUsuarioAutoriza, _oComando.Connection)

                        End Select

                    Else
                        MessageBox.Show(Me, "Usuário Não Autorizado", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        ' Leaving here returns False, and no occurrence is written.
                        Exit Function

                    End If

                Else
                    Autoriza = True

                    bRegistro = Conexao.Util.Registra_Ocor("Usuário " + _sUsuarioAutoriza + " Confirmou Redução Z Antes do Horário Configurado (Caixa - " + _
                    _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim + ") .", _oData.DToST(Conexao.Util.PegaData), sCodLoja, _
                    "K", _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim, _sUsuarioAutoriza, _oComando.Connection)

                End If

                ' A failed record only warns; the permission already granted stands.
                If Not bRegistro Then
                    MessageBox.Show(Me, "Não Foi Possível Gravar Ocorrência .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Autoriza", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Any exception denies the permission.
            Autoriza = False

        End Try

    End Function

End Class
