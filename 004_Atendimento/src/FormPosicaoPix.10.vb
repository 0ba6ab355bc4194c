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
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _drCaixa = PegaDadosCaixa()
            If _drCaixa Is Nothing Then Exit Sub

            _sStsInicial = _drCaixa("STS_CAIXA").ToString
            _bFechado = Not (_sStsInicial = "A" OrElse _sStsInicial = "U")
            _bVisualiza = Conexao.Permissao.Autoriza_Modulo_Funcao(340, _drCaixa("COD_USUARIO_SISTEMA"), sCodLoja, _oComando.Connection)
            PreencheDadosCaixa(_bVisualiza)
            Parametros(False)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPosicaoPix_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' A user with no till leaves at once; a closed till waits for its terminal, an open one for F3.
    ''' </summary>
    Private Sub FormPosicaoPix_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If _drCaixa Is Nothing Then
            MessageBox.Show(Me, "Caixa " & _sCaixa & " Não Cadastrado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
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
        If _drCaixa IsNot Nothing Then _drCaixa = PegaDadosCaixa()
    End Sub

    Private Function PegaDadosCaixa() As DataRow
        Dim dt As New DataTable
        Try
            _oComando.Parameters.Clear()
            _oComando.CommandText = ComandoClass.SelectDadosCaixa(_sCaixa, sCodLoja)
            If _oAdo.GenericReadSql(dt, _oComando, "TB_DADOS_CAIXA") AndAlso dt.Rows.Count > 0 Then Return dt.Rows(0)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PegaDadosCaixa", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads the terminal's row; its printer code tells whether the terminal drives an ECF.
    ''' </summary>
    Private Function PegaTerminal(ByVal sTerminal As String) As DataRow
        Dim dt As New DataTable
        Try
            _oComando.Parameters.Clear()
            _oComando.CommandText = ComandoClass.SelectTerminal(sTerminal, True, sCodLoja)
            If _oAdo.GenericReadSql(dt, _oComando, "TB_TERMINAL") AndAlso dt.Rows.Count > 0 Then
                _bEcf = Not {"", "0", "M", "N"}.Contains(dt.Rows(0)("COD_IMPRESSORA_FISCAL").ToString.Trim)
                Return dt.Rows(0)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PegaTerminal", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens (True) or locks (False) the till's parameters; F4 asks for them while they are locked.
    ''' A closed till keeps its terminal open, so it can be chosen before F12 opens the till.
    ''' </summary>
    Private Sub Parametros(ByVal bEdita As Boolean)
        For Each oControle As Control In New Control() {DinheiroCheckBox, ChequeCheckBox, CartaoCheckBox, CartaoOnCheckBox, OutrosCheckBox, ContaCorrenteCheckBox, PixCheckBox,
                                                        DescontoMaxTextBox, DescontoCheckBox, VendedorCheckBox, SimQtdRadioButton, NaoQtdRadioButton, SimImpRadioButton, NaoImpRadioButton}
            oControle.Enabled = bEdita
        Next
        TerminalTextBox.Enabled = bEdita OrElse _bFechado
        F4Button.Enabled = Not bEdita
    End Sub

    ''' <summary>
    ''' Warns of the till's deliveries released since it opened and not yet received back.
    ''' </summary>
    Private Sub VerificaEntrega()
        Dim ds As New DataSet
        Try
            _oComando.Parameters.Clear()
            _oComando.CommandText = ComandoClass.VerificaEntrega(sCodLoja, _drCaixa("COD_USUARIO_SISTEMA").ToString, _oData.DToS(CDate(_drCaixa("DTA_ABERTURA"))), _oData.DToS(Date.Now))
            If _oAdo.GenericReadSql(ds, _oComando, "TB_VENDAS", Nothing, True) AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                MessageBox.Show(Me, ds.Tables(0).Rows.Count & " Entrega(s) Pendente(s) Neste Caixa !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificaEntrega", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Records a movement of the till: its TB_CAIXA row, the till's totals for the payment type and
    ''' what the movement screen left in sSql; then prints the slip on the terminal's printer. The
    ''' closing (bFecha) withdraws; a movement takes its way from FLG_OPERACAO. bImpressao comes back
    ''' True when the movement was recorded and only the slip failed.
    ''' </summary>
    Private Function Sangria(ByVal dt As DataTable, ByVal sMeio As String, ByVal bFecha As Boolean, ByVal dValor As Decimal, ByVal sSql As String,
                             ByRef bImpressao As Boolean, Optional ByRef sErro As String = "") As Boolean
        Dim strCaixa As New Almevik.ClassEstrutura.TB_CAIXA
        Dim strVlrCaixa As New Almevik.ClassEstrutura.TB_DADOS_CAIXA
        Dim sData As String = _oData.DToST(Conexao.Util.PegaData(), False)
        Dim sEspecie As String = CType(CInt(sMeio), MeioPagamento).ToString.ToUpper
        bImpressao = False
        sErro = String.Empty
        Try
            With dt.Rows(0)
                strCaixa.sCOD_LOJA = sCodLoja
                strCaixa.sCOD_CAIXA = _drCaixa("COD_USUARIO_SISTEMA").ToString
                strCaixa.sDTA_HRA_VENDA = sData
                strCaixa.sDTA_HRA_MOVCAIXA = sData
                strCaixa.sTIPO_MOVCAIXA = If(bFecha, "S", .Item("FLG_OPERACAO").ToString)
                strCaixa.sDSC_MOVCAIXA = If(bFecha, .Item("DSC_PLANO_CONTAS").ToString, .Item("DSC_MOVCAIXA").ToString)
                strCaixa.sCOD_MEIO_PAGAMENTO = sMeio
                strCaixa.sCOD_RELACIONADO = .Item("COD_RELACIONADO").ToString
                strCaixa.sFLG_RELACIONADO = .Item("FLG_RELACIONADO").ToString
                strCaixa.dVLR_MOVCAIXA = dValor
            End With

            strVlrCaixa.sCOD_LOJA = sCodLoja
            strVlrCaixa.sCOD_USUARIO_SISTEMA = strCaixa.sCOD_CAIXA
            strVlrCaixa.dVLR_SALDO = dValor
            Dim bEntrada As Boolean = strCaixa.sTIPO_MOVCAIXA = "E"
            Select Case CInt(sMeio)
                Case MeioPagamento.Dinheiro : If bEntrada Then strVlrCaixa.dVLR_DINHEIRO_ENTRADA = dValor Else strVlrCaixa.dVLR_DINHEIRO_SAIDA = dValor
                Case MeioPagamento.Cheque : If bEntrada Then strVlrCaixa.dVLR_CHEQUE_ENTRADA = dValor Else strVlrCaixa.dVLR_CHEQUE_SAIDA = dValor
                Case MeioPagamento.Cartao : If bEntrada Then strVlrCaixa.dVLR_CARTAO_ENTRADA = dValor Else strVlrCaixa.dVLR_CARTAO_SAIDA = dValor
                Case MeioPagamento.TEF : If bEntrada Then strVlrCaixa.dVLR_CARTAOON_ENTRADA = dValor Else strVlrCaixa.dVLR_CARTAOON_SAIDA = dValor
                Case MeioPagamento.Outros : If bEntrada Then strVlrCaixa.dVLR_OUTROS_ENTRADA = dValor Else strVlrCaixa.dVLR_OUTROS_SAIDA = dValor
                Case MeioPagamento.Conta_Corrente : If bEntrada Then strVlrCaixa.dVLR_CORRENTE_ENTRADA = dValor Else strVlrCaixa.dVLR_CORRENTE_SAIDA = dValor
                Case MeioPagamento.Convenio : If bEntrada Then strVlrCaixa.dVLR_CONVENIO_ENTRADA = dValor Else strVlrCaixa.dVLR_CONVENIO_SAIDA = dValor
                Case MeioPagamento.Crediario : If bEntrada Then strVlrCaixa.dVLR_CLIENTE_ENTRADA = dValor Else strVlrCaixa.dVLR_CLIENTE_SAIDA = dValor
                Case MeioPagamento.Pix : If bEntrada Then strVlrCaixa.dVLR_PIX_ENTRADA = dValor Else strVlrCaixa.dVLR_PIX_SAIDA = dValor
            End Select

            _oComando.Parameters.Clear()
            _oComando.CommandText = ComandoClass.InsertMovimentacaoCaixa(strCaixa) & vbCrLf & ComandoClass.UpdateVlrCaixa(strVlrCaixa, strCaixa.sTIPO_MOVCAIXA) & vbCrLf & sSql
            If Not _oAdo.GenericExecSqlNonQuery(_oComando, , , True) Then Return False

            bImpressao = True
            Select Case _drTerminal("COD_IMPRESSORA_FISCAL").ToString.Trim
                Case "0"
                    If _drCaixa("FLG_TIPO_TERMINAL").ToString.ToUpper.Trim = "S" Then
                        bImpressao = Not ImpSangriaSAT(strCaixa, sData, sEspecie)
                    Else
                        bImpressao = Not ImpSangriaNfcE(strCaixa, sEspecie, sData)
                    End If
                Case "M", "N"
                    Imprimir(_drCaixa("COD_USUARIO_SISTEMA").ToString, "** " & If(strCaixa.sTIPO_MOVCAIXA = "E", "ENTRADA", "SAIDA") & " **" & vbCrLf &
                             "Especie    : " & sEspecie & vbCrLf & "Valor      : " & objAUX.FormatDec(dValor, iCasasVlr, True) & vbCrLf &
                             "Data/Hora  : " & sData & vbCrLf & "Obs        : " & strCaixa.sDSC_MOVCAIXA)
                    bImpressao = False
                Case Else
                    If _bEcf Then bImpressao = Not SangriaEcf(_drTerminal("COD_IMPRESSORA_FISCAL").ToString.Trim, dValor.ToString, strCaixa.sTIPO_MOVCAIXA <> "E", sMeio)
            End Select
            If bImpressao Then sErro = "Impressão Não Realizada !"
            Return Not bImpressao
        Catch ex As Exception
            sErro = ex.Message
            MessageBox.Show(Me, ex.Message, "Erro Sangria", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The till's statement for the ECF and NFC-e reports and the plain printer: for each day, each
    ''' payment type's movements and total, the day's totals and the till's opening and closing,
    ''' one line for each sSeparador.
    ''' </summary>
    Private Function Extrato(ByVal dtVenda As DataTable, ByVal dtCaixaAbFec As DataTable, ByVal sCaixa As String, ByVal sSeparador As String) As String
        Dim alTexto() As String = New String() {}
        Dim dTotal(6) As Decimal
        Try
            For Each sData As String In dtVenda.AsEnumerable.Select(Function(r) r("DATA").ToString).Distinct
                Array.Clear(dTotal, 0, dTotal.Length)
                alTexto = alTexto.Concat({objSTR.PadC("** Extrato Cx. " & sCaixa & " - " & sData & " **", 45, " "c)}).ToArray
                For Each iMeio As MeioPagamento In {MeioPagamento.Cartao, MeioPagamento.TEF, MeioPagamento.Cheque, MeioPagamento.Conta_Corrente, MeioPagamento.Convenio, MeioPagamento.Crediario, MeioPagamento.Dinheiro, MeioPagamento.Outros, MeioPagamento.Pix}
                    MontaExtratoSat(dtVenda.Select("COD_MEIO_PAGAMENTO=" & CInt(iMeio) & " AND DATA='" & sData & "'"), iMeio.ToString.Replace("_", " "), dTotal(0), dTotal(1), dTotal(2), dTotal(3), dTotal(4), dTotal(5), dTotal(6), alTexto)
                Next
                alTexto = alTexto.Concat({objSTR.PadL("-", 45, "-"c), objSTR.PadR("Total", 19, "."c) & ":" & objSTR.PadL(objAUX.FormatDec(dTotal(0), iCasasVlr, True), 25, " "c)}).ToArray
                For Each dr As DataRow In dtCaixaAbFec.Select("DATA = '" & sData & "'")
                    alTexto = alTexto.Concat({objSTR.PadR(dr("DSC_MOVCAIXA").ToString, 19, "."c) & ":" & objSTR.PadL(dr("HORAS").ToString, 25, " "c)}).ToArray
                Next
            Next
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Extrato", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return String.Empty
        End Try
        Return String.Join(sSeparador, alTexto)
    End Function

    Private Sub PreencheDadosCaixa(ByVal bValores As Boolean)
        Dim aColuna() As String = {"DINHEIRO", "CHEQUE", "CARTAO", "CARTAOON", "CONVENIO", "CORRENTE", "CLIENTE", "OUTROS", "PIX"}
        Dim aTipo() As String = {"VENDAS", "ENTRADA", "SAIDA", "DEVOLUCAO"}
        Dim aValor()() As Label = {
            New Label() {VendaDinheiroLabel, VendaChequeLabel, VendaCartaoLabel, VendaCartaoOnLabel, VendaConvenioLabel, VendaContaLabel, VendaClienteLabel, VendaOutrosLabel, VendaPixLabel},
            New Label() {EntradaDinheiroLabel, EntradaChequeLabel, EntradaCartaoLabel, EntradaCartaoOnLabel, EntradaConvenioLabel, EntradaContaLabel, EntradaClienteLabel, EntradaOutrosLabel, EntradaPixLabel},
            New Label() {SaidaDinheiroLabel, SaidaChequeLabel, SaidaCartaoLabel, SaidaCartaoOnLabel, SaidaConvenioLabel, SaidaContaLabel, SaidaClienteLabel, SaidaOutrosLabel, SaidaPixLabel},
            New Label() {DevolucaoDinheiroLabel, DevolucaoChequeLabel, DevolucaoCartaoLabel, DevolucaoCartaoOnLabel, DevolucaoConvenioLabel, DevolucaoContaLabel, DevolucaoClienteLabel, DevolucaoOutrosLabel, DevolucaoPixLabel},
            New Label() {SaldoDinheiroLabel, SaldoChequeLabel, SaldoCartaoLabel, SaldoCartaoOnLabel, SaldoConvenioLabel, SaldoContaLabel, SaldoClienteLabel, SaldoOutrosLabel, SaldoPixLabel}}
        Dim aTotal() As Label = {VendaTotalLabel, EntradaTotalLabel, SaidaTotalLabel, DevolucaoTotalLabel, SaldoTotalLabel}
        Dim dTotal(4) As Decimal

        Try
            _drTerminal = Nothing
            With _drCaixa
                CaixaLabel.Text = .Item("COD_USUARIO_SISTEMA")
                DscCaixaLabel.Text = .Item("DSC_USUARIO_SISTEMA").ToString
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
                NaoQtdRadioButton.Checked = Not SimQtdRadioButton.Checked
                SimImpRadioButton.Checked = (.Item("FLG_IMPRIME").ToString = "S")
                NaoImpRadioButton.Checked = Not SimImpRadioButton.Checked

                If .Item("COD_TERMINAL").ToString <> String.Empty Then
                    _drTerminal = PegaTerminal(Trim(TerminalTextBox.Text))
                    PreencheTerminal(_drTerminal)
                End If

                ' Each payment type's row: sales and entries add to its balance, withdrawals and
                ' returns take from it; each column adds up in the totals.
                If bValores = True Then
                    For i As Integer = 0 To aColuna.Length - 1
                        Dim dSaldo As Decimal = 0
                        For t As Integer = 0 To aTipo.Length - 1
                            aValor(t)(i).Text = objAUX.FormatDec(.Item("VLR_" & aColuna(i) & "_" & aTipo(t)), iCasasVlr, True)
                            dTotal(t) += Convert.ToDecimal(aValor(t)(i).Text)
                            dSaldo += If(t < 2, 1, -1) * Convert.ToDecimal(aValor(t)(i).Text)
                        Next
                        aValor(4)(i).Text = objAUX.FormatDec(dSaldo, iCasasVlr, True)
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
                If Trim(.Item("DSC_IMPRESSORAS_FISCAL").ToString) = String.Empty Then
                    ImpressoraLabel.Text = strNenhuma
                ElseIf (.Item("COD_IMPRESSORA_FISCAL").ToString = "0") AndAlso _
                       (Trim(.Item("FLG_TIPO_TERMINAL").ToString) <> String.Empty) Then
                    ImpressoraLabel.Text = Trim(.Item("DSC_TIPO_TERMINAL").ToString)
                Else
                    ImpressoraLabel.Text = Trim(.Item("DSC_IMPRESSORAS_FISCAL").ToString)
                End If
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

                If .Item("COD_IMPRESSORA_FISCAL").ToString = "M" Then
                    ImpressaoLabel.Visible = True
                    SimImpRadioButton.Visible = True
                    NaoImpRadioButton.Visible = True
                Else
                    ImpressaoLabel.Visible = False
                    SimImpRadioButton.Visible = False
                    NaoImpRadioButton.Visible = False
                End If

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
            Me.Hide()
            Me.Close()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Function VerificaTerminal(ByRef sMsg As String) As Boolean
        Dim bRet As Boolean
        Dim sTxt As New String("")

        bRet = False

        Try

            If _drTerminal IsNot Nothing Then

                If _drTerminal.Item("COD_IMPRESSORA_FISCAL").ToString.Trim = String.Empty Then
                    sMsg = "Não Há NENHUMA Impressora Configurada Neste Terminal."
                    Exit Try
                End If

                If _bManual Then

                    If _drTerminal.Item("COD_IMPRESSORA_FISCAL").ToString.Trim <> "M" Then
                        sMsg = "Esse Não é um Terminal de Homologação."
                        Exit Try
                    End If
                End If

                If Me.TerminalTextBox.Text.Trim <> String.Empty Then

                    _strTerminal = Nothing

                    sTxt = CurDir() : objAUX.AjeitaPath(sTxt, "\") : sTxt = sTxt & "ECF" & objSTR.PadL(drEmpresa("COD_LOJA").ToString, 4, "0"c)
                    sTxt = sTxt & "." & objSTR.PadL(Me.TerminalTextBox.Text, 3, "0"c)

                    If IO.File.Exists(sTxt) Then

                        _strTerminal.sTerminal = Me.TerminalTextBox.Text
                        _strTerminal.sImpressora = _drTerminal.Item("DSC_IMPRESSORAS_FISCAL").ToString
                        _strTerminal.iVias = CInt(_drTerminal.Item("QTD_VIAS_CUPOM").ToString)
                        _strTerminal.sTexto = _drTerminal.Item("FLG_ARQUIVO_TEXTO").ToString
                        _strTerminal.sPorta = _drTerminal.Item("IDE_PORTA").ToString
                        _strTerminal.sTipo = _drTerminal.Item("COD_IMPRESSORA_FISCAL").ToString

                        If ImpressoraFiscal.Fiscal.ArquivoEcf(_strTerminal) Then
                            If _bEcf Then

                                ImpressoraFiscal.Fiscal.GravarTagInfoIni_SN(_strTerminal.sTipo, "ECF\RetornarAvisoErro", "RetornaErro")

                                If Verificaserie(_strTerminal.sNroSerie) Then
                                    bRet = ImpressoraFiscal.Fiscal.VerificaImpressora(_strTerminal.sTipo)
                                End If

                                sMsg = ImpressoraFiscal.Fiscal._sbErro.ToString

                                ImpressoraFiscal.Fiscal.VerificaImposto()

                            ElseIf Not _bFechado Then
                                bRet = True
                            Else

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
                                            impSat.sPortaCfg = objSTR.RetString(_drTerminal.Item("DSC_AUXILIAR").ToString.Trim, ";", 1) & ";"

                                            FechaShow(_oMsg)

                                            bRet = ClassSAT.SAT.ConsultarSAT(Me, impSat, vSat)

                                            If Not bRet Then
                                                sMsg = "Não Foi Possível Consultar SAT !"
                                            End If

                                            ImpressoraFiscal.Fiscal.VerificaImposto()

                                        Else

                                            ImpressoraFiscal.Nfce.oTela = Me
                                            ImpressoraFiscal.Nfce._sTerminal = CStr(_drCaixa.Item("COD_TERMINAL"))
                                            ImpressoraFiscal.Nfce._sNumSerie = _drCaixa("NRO_SERIE").ToString
                                            ImpressoraFiscal.Nfce.CtgValidade(Me, True, _drCaixa.Item("COD_TERMINAL").ToString.Trim)
                                            bRet = True
                                        End If

                                    Case "N"

                                        If _strTerminal.sImpressora = String.Empty Then
                                            sMsg = "Não Localizado o Tipo da Impressora !"
                                        Else
                                            bRet = True
                                        End If

                                        ImpressoraFiscal.Fiscal.VerificaImposto()

                                    Case "M" 'SAT Homologação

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

            If Not bRet Then
                Me.TerminalTextBox.Select()
                Me.TerminalTextBox.SelectAll()
            End If

            _oMsg.Close()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificaTerminal", MessageBoxButtons.OK, MessageBoxIcon.Error)
            bRet = False
        Finally
            FechaShow(_oMsg)
        End Try

        Return bRet

    End Function

    Private Function Autoriza(ByVal iMod As Integer, Optional ByVal bFecha As Boolean = False) As Boolean

        Dim oFormGenericLog As New Conexao.FormLogSql

        Dim bRegistro As Boolean = False

        Try
            Autoriza = False

            _sUsuarioAutoriza = _drCaixa("COD_USUARIO_SISTEMA")
            _drAcesso = _drUsuario

            oFormGenericLog._sCodLoja = sCodLoja

            oFormGenericLog._iModulo = iMod
            oFormGenericLog._bCaixa = True

            oFormGenericLog._oConexao = _oComando.Connection

            Call oFormGenericLog.ShowDialog(Me)

            If Not oFormGenericLog._bF9 AndAlso Not oFormGenericLog._drUsuario Is Nothing Then

                _sUsuarioAutoriza = oFormGenericLog._drUsuario("COD_USUARIO_SISTEMA")

                If Not bFecha Then

                    If oFormGenericLog._bAcesso Then
                        Autoriza = True
                        _drAcesso = oFormGenericLog._drUsuario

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
                        Exit Function

                    End If

                Else
                    Autoriza = True

                    bRegistro = Conexao.Util.Registra_Ocor("Usuário " + _sUsuarioAutoriza + " Confirmou Redução Z Antes do Horário Configurado (Caixa - " + _
                    _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim + ") .", _oData.DToST(Conexao.Util.PegaData), sCodLoja, _
                    "K", _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim, _sUsuarioAutoriza, _oComando.Connection)

                End If

                If Not bRegistro Then
                    MessageBox.Show(Me, "Não Foi Possível Gravar Ocorrência .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Autoriza", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Autoriza = False

        End Try

    End Function

End Class
