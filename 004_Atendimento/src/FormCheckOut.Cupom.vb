' Drives a sale through the fiscal printer and prepares electronic invoice data. ImprimeItemVenda
' checks the printer, opens the receipt when asked (cancelling any receipt left open first) and
' prints one item. FinalizaPagamento totalizes with one discount or surcharge, prints promotional
' messages, registers the payments and calls EncerraCupom to close the receipt. CupomTef prints
' the linked card receipt and its extra copies, AlimentaProdutosNfcE appends the current item to
' the NFC-e product list, and BuscaCodMunic looks up a municipality code. The methods share form
' state: the _oMsg progress window, the _drCaixa terminal row, _strOrcamento, _strItensMov and the
' printer module's _sbErro error buffer.
Imports System.Math
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares
Imports Almevik
Imports Almevik.ClassEstrutura
Imports Almevik.StringConexao
Imports System.Data.SqlClient
Imports ClassSAT.ClassSAT
Imports ClassNota.ClassNota
Imports ClassNota.ClassNota.ClassNfce
Imports TEF
Imports TEF.clsTEF
Imports ImpressoraFiscal.Fiscal
Imports ImpressoraFiscal.Nfce
Imports ImpressoraFiscal.ClassUtf
Imports Auxiliares.DAuxiliar
Imports ClassPrint
Imports PDVVUF.ClasseFuncoes
Imports ClassNota.ClassNota.enus
Imports Boleto.Boleto

Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

#Region " Declarações "


#End Region

#Region " Métodos "

    ''' <summary>
    ''' Returns True once every copy is printed, or False if printing fails and the operator
    ''' declines to retry. Only the first copy goes through the linked-receipt commands, and only
    ''' while _bCpvVinculado is set. Every other copy is printed as a management report with the
    ''' same text.
    ''' </summary>
    Private Function CupomTef(ByVal sCoo As String, ByVal dValor As Decimal, ByVal sFormaPgt As String, ByVal sTexto As String, ByVal strDCupom As ImpressoraFiscal.Fiscal.DadosCupom, Optional ByVal iVias As Integer = 0) As Boolean

        '====================================================================================================
        '= Finalidade....: Imprimir o Cupom Fiscal de TEF Vinculado                                       
        '----------------------------------------------------------------------------------------------------
        '= Parametros....: sCoo    = COO do Cupom Fiscal 
        '=                 dValor  = Valor do Cupom Fiscal
        '=                 sTexto  = Texto do Cupom TEF
        '=                 iVias  = Quantidade de Vias do Cupom
        '----------------------------------------------------------------------------------------------------
        '= Retorno.......: (Boolean) True - Finalizado OK / False - Problemas
        '====================================================================================================

        Dim objTEF As New ImpressoraFiscal.Fiscal.Tef
        ' bRetorno is both the result and the loop exit condition, so the loop runs until it
        ' becomes True.
        Dim bRetorno As Boolean = False

        Try

            ' Any progress window still open from an earlier step is closed before this one opens,
            ' so only one is shown at a time.
            Call FechaShow(_oMsg)
            Call IniciaShow(_oMsg, "Imprimindo Cupom Vinculado...", Me)

            Dim iVm As Integer = 1
            Dim sCodImp As String = String.Empty

            '---------------------------------------------------------
            ' Variaveis do Cupom Vinculado

            objTEF.sCOO = sCoo
            objTEF.sValor = objAUX.FormatDec(dValor, iCasasVlr, True)
            objTEF.sFormaPgto = sFormaPgt

            ' A negative iVias forces that many copies and ignores the terminal setting. For
            ' example, -3 gives 3 copies.
            If iVias < 0 Then
                iVm = Abs(iVias)
            Else
                ' The terminal setting QTD_VIAS_CUPOM wins only when it is numeric and above 1.
                ' For example, a setting of 3 gives 3 copies, while a setting of 1 falls back to
                ' iVias.
                If objAUX.TestNumeroInt(_drCaixa("QTD_VIAS_CUPOM")) AndAlso _drCaixa("QTD_VIAS_CUPOM") > 1 Then
                    iVm = _drCaixa("QTD_VIAS_CUPOM")
                Else
                    iVm = iVias
                End If
            End If


            ' A count of zero or less becomes 2. With the default iVias of 0 and a terminal
            ' setting of 1, the receipt prints twice.
            If iVm <= 0 Then
                iVm = 2
            End If

            ' The printer code is trimmed and upper-cased once here and reused by every printer
            ' call in the loop.
            sCodImp = _drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper.Trim
            ' Each pass reprints whatever copies remain. A failed pass ends with the operator
            ' choosing whether to try again.
            Do While Not bRetorno

                ' The flag is cleared right after the opening attempt. A retry therefore never
                ' reopens the linked receipt and sends every copy through the report path instead.
                If _bCpvVinculado Then
                    bRetorno = ImpressoraFiscal.Fiscal.AbrirTef(sCodImp, objTEF, _sTerminal)
                    _bCpvVinculado = False

                    ' The text is sent only if the opening succeeded, because AndAlso
                    ' short-circuits. Line breaks are sent as CR alone.
                    bRetorno = bRetorno AndAlso ImpressoraFiscal.Fiscal.EnviaTextoTef(sCodImp, sTexto.Replace(vbCrLf, vbCr), _sTerminal)


                    If Not bRetorno Then
                        Call ImpressoraFiscal.Fiscal.ExibirMensagemErro("")
                    End If

                    ' The linked receipt is closed even after a failure. In PAF mode, any document
                    ' number the printer returns is recorded through GravaCupom.
                    ImpressoraFiscal.Fiscal.FechaTef(sCodImp, _sTerminal, strDCupom)
                    If _bPaf AndAlso Not strDCupom.sCOO Is Nothing AndAlso strDCupom.sCOO <> String.Empty Then
                        FuncoesClass.GravaCupom(sCodLoja, _drCaixa("COD_TERMINAL").ToString, _strVenda.sDTA_HRA_VENDA, "CC", "TEF", _strVenda.sNRO_VENDA, _strVenda.sDTA_HRA_VENDA, strDCupom.sCOO, strDCupom.sCCF, strDCupom.sCDC, strDCupom.sGRG, strDCupom.sGNF, "S", dValor, dValor)
                    End If

                    ' Only a successful linked copy counts. With two copies, one remains for the
                    ' report path.
                    If bRetorno Then
                        '-- Diminuir a Via que acabou de imprimir
                        iVm -= 1
                    End If
                Else
                    ' With the linked receipt already done, the pass is treated as successful so
                    ' the remaining copies can print as reports.
                    bRetorno = True
                End If

                If iVm > 0 Then
                    If bRetorno Then
                        For ii As Integer = 0 To iVm - 1
                            ' Report text uses a backslash as the line separator and a width of 48
                            ' characters.
                            bRetorno = ImpressoraFiscal.Fiscal.EnviaTextoRelatorio(sCodImp, sTexto.Replace(vbCrLf, "\"), "\", _sTerminal, 48)
                            If Not bRetorno Then
                                Call ImpressoraFiscal.Fiscal.ExibirMensagemErro("")
                            End If

                            ImpressoraFiscal.Fiscal.FechaRelatorio(sCodImp, _sTerminal, strDCupom)
                            If _bPaf AndAlso Not strDCupom.sCOO Is Nothing AndAlso strDCupom.sCOO <> String.Empty Then
                                FuncoesClass.GravaCupom(sCodLoja, _drCaixa("COD_TERMINAL").ToString, _strVenda.sDTA_HRA_VENDA, "CC", "TEF", _strVenda.sNRO_VENDA, _strVenda.sDTA_HRA_VENDA, strDCupom.sCOO, strDCupom.sCCF, strDCupom.sCDC, strDCupom.sGRG, strDCupom.sGNF, "S", dValor, dValor)
                            End If

                            ' The first failed copy stops the loop. iVm is not reduced in this
                            ' loop, so a retry prints all iVm report copies again.
                            If Not bRetorno Then Exit For
                        Next
                    End If
                End If

                '-- Verificações Finais se Está Tudo Ok
                If Not bRetorno AndAlso MessageBox.Show(Me, _
                                                "Tenta Novamente ?", _
                                                "Atenção", _
                                                MessageBoxButtons.YesNo, _
                                                MessageBoxIcon.Exclamation) = DialogResult.No Then
                    ' Answering No leaves the loop with bRetorno False, which is what the caller
                    ' receives.
                    Exit Do
                End If

            Loop

        Catch ex As Exception
            ' Any exception is rethrown with the method name added, so the caller sees where it
            ' came from.
            Throw New Exception("CupomTef - " & vbCrLf & ex.Message)
        Finally
            ' The progress window is closed on every path, including errors.
            Call FechaShow(_oMsg)
        End Try

        Return bRetorno

    End Function

    ''' <summary>
    ''' Returns the printer's result for closing the receipt. Any printer error is shown to the user
    ''' whatever the outcome.
    ''' </summary>
    Private Function EncerraCupom(ByVal sTipoImp As String) As Boolean

        '====================================================================================================
        '= Finalidade....: Enviar Mensagem para Rodapé do Cupom Fiscal                  
        '----------------------------------------------------------------------------------------------------
        '= Parametros....: sTipoImp - Define TP ou MATRICIAL   
        '----------------------------------------------------------------------------------------------------
        '= Retorno.......: (Boolean) True - Finalizado OK / False - Problemas
        '====================================================================================================

        Dim sMsgErroImpressora As String = String.Empty
        Dim bRetorno As Boolean = False

        Try

            ' The shared closing structure is reset so no footer text from an earlier sale is
            ' printed again.
            With _strEncFiscal
                .bAdicional = False
                .sMensagem = String.Empty
            End With

            bRetorno = ImpressoraFiscal.Fiscal.EncerrarCupom(sTipoImp, _strEncFiscal, sMsgErroImpressora, _sTerminal, False)

            ' ExibirMensagemErro is called even on success, so a pending printer message is never
            ' left unshown.
            Call ImpressoraFiscal.Fiscal.ExibirMensagemErro("")

        Catch ex As Exception
            Throw New Exception("Erro EncerraCupom" & vbCrLf & ex.Message)
        End Try

        Return bRetorno

    End Function

    ''' <summary>
    ''' Runs three printer steps in order: totalize, pay, close. Each later step runs only if the
    ''' one before succeeded. lstFPGeral.StatusEncerramento records the stage reached, and a failed
    ''' step writes the printer error buffer to the log. The result is True only if the receipt is
    ''' closed.
    ''' </summary>
    Private Function FinalizaPagamento(ByVal sTipoImp As String, ByVal sLei12741 As String, ByRef lstFP As List(Of ImpressoraFiscal.Fiscal.Pagamento), ByRef lstFPGeral As clsFormasPagamentoCFCFe) As Boolean

        '====================================================================================================
        '= Finalidade....: Finalizar Cupom Fiscal                     
        '----------------------------------------------------------------------------------------------------
        '= Parametros....: sTipoImp - Define TP ou MATRICIAL   
        '=                 SLEI - Indicador Lei da Transparencia S ou N
        '----------------------------------------------------------------------------------------------------
        '= Retorno.......: (Boolean) True - Finalizado OK / False - Problemas
        '====================================================================================================

        Dim strDesconto As ImpressoraFiscal.Fiscal.Desconto
        Dim lstDesconto As New List(Of ImpressoraFiscal.Fiscal.Desconto)
        Dim lstPag As List(Of ImpressoraFiscal.Fiscal.Pagamento)
        Dim bParcelado As Boolean
        Dim bRetorno As Boolean = False


        Try


            ' This method opens a new progress window for its own status messages.
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Totalizando Cupom..."
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            ' The default adjustment is a fixed discount of 0. If none of the cases below apply,
            ' the receipt is totalized with no adjustment.
            strDesconto.sTipo = "$"
            strDesconto.sValor = 0
            strDesconto.sFlag = "D"

            ' An empty net label is set to zero so the decimal conversions below have a value to
            ' read.
            If LiquidoLabel.Text = String.Empty Then
                LiquidoLabel.Text = "0,00"
            End If
            ' Cases are checked in order and the first match wins. If the net value is above the
            ' total, the difference becomes a surcharge: net 105 and total 100 give a surcharge of
            ' 5. Otherwise a fixed or a percentage service charge is used. Otherwise, if the net
            ' value is below the total, the difference becomes a discount: total 100 and net 90
            ' give a discount of 10. Otherwise _dDescEcf is used.
            If Convert.ToDecimal(LiquidoLabel.Text) > Convert.ToDecimal(TotalFinalLabel.Text) Then
                strDesconto.sValor = Convert.ToDecimal(LiquidoLabel.Text) - Convert.ToDecimal(TotalFinalLabel.Text)
                strDesconto.sFlag = "A"
            ElseIf _strOrcamento.dVLR_SERVICO > 0 AndAlso _strOrcamento.sFLG_TIPO_ACRESCIMO = "V" Then
                strDesconto.sTipo = "$"
                strDesconto.sValor = _strOrcamento.dVLR_SERVICO
                strDesconto.sFlag = "A"
            ElseIf _strOrcamento.dPER_SERVICO > 0 AndAlso _strOrcamento.sFLG_TIPO_ACRESCIMO = "P" Then
                strDesconto.sTipo = "%"
                strDesconto.sValor = _strOrcamento.dPER_SERVICO
                strDesconto.sFlag = "A"
            ElseIf Convert.ToDecimal(LiquidoLabel.Text) < Convert.ToDecimal(TotalFinalLabel.Text) Then
                strDesconto.sValor = Convert.ToDecimal(TotalFinalLabel.Text) - Convert.ToDecimal(LiquidoLabel.Text)
            ElseIf _dDescEcf > 0 Then
                strDesconto.sValor = _dDescEcf
            End If

            ' Freight replaces whatever adjustment was chosen above with a surcharge of the
            ' freight value, formatted to two decimals. The sTipo set above is left as it is.
            If _strOrcamento.dVLR_FRETE > 0 Then
                strDesconto.sFlag = "A"
                strDesconto.sValor = objAUX.FormatDec(_strOrcamento.dVLR_FRETE, 2, True)
            End If

            'Teste para liberação de gaveta
            Call ImpressoraFiscal.Fiscal.AbrirGaveta(sTipoImp)

            ' The status is set before each printer step, so after a failure the caller can tell
            ' which step did not finish.
            lstFPGeral.StatusEncerramento = clsFormasPagamentoCFCFe.enumEncerramentoCupom.Totalizando
            If ImpressoraFiscal.Fiscal.TotalizaCupom(sTipoImp, False, strDesconto, _sTerminal) Then   '-- TotalizarCupom
                lstFPGeral.StatusEncerramento = clsFormasPagamentoCFCFe.enumEncerramentoCupom.Totalizado
                ' The sale counts as instalments when any amount is on term. Promotional messages
                ' 7 and 9 receive this as S or N.
                bParcelado = lstFPGeral.dTotalPrazo > 0
                ' Both lists are new copies of the ECF payments. lstFP goes back to the caller in
                ' the original order, while lstPag is sorted below.
                lstPag = New List(Of ImpressoraFiscal.Fiscal.Pagamento)(lstFPGeral.ECF)
                lstFP = New List(Of ImpressoraFiscal.Fiscal.Pagamento)(lstPag)

                ' The progress text is refreshed by hand before each slow printer call, so the
                ' window repaints while the UI thread is busy.
                _oMsg.lblMSG.Text = "Menssagem Promocional(7)..."
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                '-- Mostrar Menssagem Promocional
                Call FuncoesClass.MsgGeralPromocional("7", , , IIf(bParcelado, "S", "N"), "F")
                _oMsg.lblMSG.Text = "Menssagem Promocional(8)..."
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                ' Message 8 receives the economy text and the total sale discount joined by a pipe
                ' character.
                Call FuncoesClass.MsgGeralPromocional("8", , , _sMsgEconomiaCupom & "|" & _dVlrDescTotalVenda.ToString(), "F")

                _oMsg.lblMSG.Text = "Menssagem Promocional(9)..."
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                Call FuncoesClass.MsgGeralPromocional("9", , , IIf(bParcelado, "S", "N"), "F")

                '-- Preencher Forma de Pagamento com valor
                _oMsg.lblMSG.Text = "Pagamento Cupom..."
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                ' Payments are sent to the printer in ascending order of value.
                lstPag = (From x As ImpressoraFiscal.Fiscal.Pagamento In lstPag Order By x.dValor).ToList

                lstFPGeral.StatusEncerramento = clsFormasPagamentoCFCFe.enumEncerramentoCupom.Pagando
                If ImpressoraFiscal.Fiscal.PagamentoCupom(sTipoImp, lstPag, False, _sTerminal) Then '-- Pagar o cupom
                    lstFPGeral.StatusEncerramento = clsFormasPagamentoCFCFe.enumEncerramentoCupom.Pago

                    _oMsg.lblMSG.Text = "Encerrando Cupom..."
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()

                    ' The printer's promotional list is rebuilt for every sale from
                    ' FuncoesClass._aMsgPromocional. It is left empty when that array is Nothing
                    ' or empty.
                    ImpressoraFiscal.Fiscal._lsMsgPromocional = New List(Of String)
                    If Not FuncoesClass._aMsgPromocional Is Nothing AndAlso FuncoesClass._aMsgPromocional.Length > 0 Then
                        For iMsg As Integer = 0 To FuncoesClass._aMsgPromocional.Length - 1
                            ImpressoraFiscal.Fiscal._lsMsgPromocional.Add(FuncoesClass._aMsgPromocional(iMsg).sMensagem.ToString)
                        Next
                    End If

                    lstFPGeral.StatusEncerramento = clsFormasPagamentoCFCFe.enumEncerramentoCupom.Encerrando
                    ' The receipt is closed only after totalizing and payment have both succeeded.
                    ' This result becomes the method's return value.
                    bRetorno = EncerraCupom(sTipoImp)
                    If bRetorno Then
                        lstFPGeral.StatusEncerramento = clsFormasPagamentoCFCFe.enumEncerramentoCupom.Encerrado
                    Else
                        ' When closing fails, the printer error buffer is logged if it exists.
                        If Not ImpressoraFiscal.Fiscal._sbErro Is Nothing Then
                            objLogERR.LogSimples(vbTab & ">> Retorno Impressora EncerraCupom: " & ImpressoraFiscal.Fiscal._sbErro.ToString)
                        End If
                    End If

                Else

                    If Not ImpressoraFiscal.Fiscal._sbErro Is Nothing Then
                        objLogERR.LogSimples(vbTab & ">> Retorno Impressora PagamentoCupom: " & ImpressoraFiscal.Fiscal._sbErro.ToString)
                    End If

                End If 'PAGAMENTO
                ' Any printer error from the payment or closing steps is shown before the window
                ' closes.
                Call ImpressoraFiscal.Fiscal.ExibirMensagemErro("")

                Call FechaShow(_oMsg)

                ' The window is closed directly as well as through FechaShow.
                _oMsg.Close()

            Else

                If Not ImpressoraFiscal.Fiscal._sbErro Is Nothing Then
                    objLogERR.LogSimples(vbTab & ">> Retorno Impressora TotalizaCupom: " & ImpressoraFiscal.Fiscal._sbErro.ToString)
                End If

            End If 'TOTALIZADOR

        Catch ex As Exception
            Throw New Exception("FinalizaPagamento - " & vbCrLf & ex.Message)
        Finally
            ' The finally block also closes the window when totalizing fails or an exception
            ' occurs.
            Call FechaShow(_oMsg)
        End Try

        Return bRetorno

    End Function

    ''' <summary>
    ''' Never throws. Failures come back as False, with the reason in sMsgErro and _bErro set. When
    ''' bAbreCupom is True, the receipt is opened first with the customer identification. The item
    ''' is printed only if the printer check, and the opening when requested, succeeded.
    ''' </summary>
    Private Function ImprimeItemVenda(ByVal sTipoImp As String, ByRef sMsgErro As String, ByVal strPrdFiscal As ImpressoraFiscal.Fiscal.Item, ByVal strEstPrdFiscal As ImpressoraFiscal.Fiscal.EstProduto, ByVal bAbreCupom As Boolean) As Boolean

        '====================================================================================================
        '= Finalidade....: Imprimir os Itens Vendidos - Comunicação com a Impressora Fiscal   
        '----------------------------------------------------------------------------------------------------
        '= Parametros....: sTipoImp - Define TP ou MATRICIAL  
        '----------------------------------------------------------------------------------------------------
        '= Retorno.......: Boolean
        '====================================================================================================
        Dim bRetorno As Boolean
        Dim sPafCodSitTrib As String = New String("")
        Dim dt As DataTable = New DataTable

        Try

            ' sMsgErro is cleared at the start, so the caller never sees a message left from an
            ' earlier call.
            sMsgErro = String.Empty

            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Verificando Impressora..."
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            ' The printer error buffer is copied right after the check, so a failed check can
            ' report the printer's own text.
            bRetorno = ImpressoraFiscal.Fiscal.VerificaImpressora(sTipoImp)
            sMsgErro = ImpressoraFiscal.Fiscal._sbErro.ToString()

            Call FechaShow(_oMsg)

            If bRetorno Then
                If bAbreCupom Then

                    ' A receipt left open by an earlier sale is cancelled before a new one is
                    ' opened. The cancellation uses the quote number, the quote date and the net
                    ' value.
                    If Not ImpressoraFiscal.Fiscal.CupomFechado(sTipoImp) Then '-- Encerrar Cupom Aberto
                        ' An empty net label is set to zero so the conversion passed to
                        ' CancelaCupom has a value.
                        If LiquidoLabel.Text = String.Empty Then
                            LiquidoLabel.Text = objAUX.FormatDec("0", 2, True)
                        End If

                        Call CancelaCupom(sTipoImp, _strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sDTA_ORCAMENTO, Convert.ToDecimal(LiquidoLabel.Text))
                    End If

                    ' Fresh identification and opening structures are created each time, so
                    ' customer data from an earlier sale is not reused.
                    _strIdeFiscal = New ImpressoraFiscal.Fiscal.Identificacao
                    _strEstFiscal = New ImpressoraFiscal.Fiscal.EstAbreCupom

                    ' Customer fields are filled only when a CPF/CNPJ row exists. Empty address
                    ' parts are skipped with their separators, for example "Rua X,12 - Centro -
                    ' Cidade/UF".
                    If Not _drCgCpf Is Nothing Then
                        With _strIdeFiscal
                            .sCpf = objSTR.FormatCnpjCpf(_drCgCpf("CNPJ_CPF").ToString)

                            .sNome = _drCgCpf("NOME_FANTASIA").ToString
                            .sEndereco = _drCgCpf("NOME_LOGRADOURO").ToString & _
                                         IIf(_drCgCpf("NRO_IMOVEL").ToString.Trim <> String.Empty, "," & _drCgCpf("NRO_IMOVEL").ToString.Trim, String.Empty) & _
                                         IIf(_drCgCpf("BAIRRO").ToString.Trim <> String.Empty, " - " & _drCgCpf("BAIRRO").ToString.Trim, String.Empty) & _
                                         IIf(_drCgCpf("MUNICIPIO").ToString.Trim <> String.Empty, " - " & _drCgCpf("MUNICIPIO").ToString.Trim, String.Empty) & _
                                         IIf(_drCgCpf("UF").ToString.Trim <> String.Empty, "/" & _drCgCpf("UF").ToString.Trim, String.Empty)
                        End With
                    End If

                    Call IniciaShow(_oMsg, "Abrindo Cupom Fiscal", Me)
                    bRetorno = ImpressoraFiscal.Fiscal.AbrirCupom(sTipoImp, _strIdeFiscal, _strEstFiscal, sPafCodSitTrib, _sTerminal)
                    Call FechaShow(_oMsg)

                    Call ImpressoraFiscal.Fiscal.ExibirMensagemErro("")
                    ' The customer identification button is disabled after the opening attempt.
                    IdentificaCPFButton.Enabled = False
                End If

                ' If the printer check or the opening failed, a receipt that may still be open is
                ' cancelled instead of printing the item.
                If bRetorno Then
                    Call IniciaShow(_oMsg, "Imprimindo Item", Me)
                    bRetorno = ImpressoraFiscal.Fiscal.ItemCupom(sTipoImp, strPrdFiscal, strEstPrdFiscal, False, _sTerminal)
                    Call FechaShow(_oMsg)

                    Call ImpressoraFiscal.Fiscal.ExibirMensagemErro("")
                Else
                    If Not ImpressoraFiscal.Fiscal.CupomFechado(sTipoImp) Then
                        Call CancelaCupom(sTipoImp, _strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sDTA_ORCAMENTO, Convert.ToDecimal(LiquidoLabel.Text))
                    End If
                End If
                ' _bErro mirrors the final result for other code on the form.
                _bErro = Not bRetorno
            Else
                ' If the check failed without printer text, a generic no-response message is used.
                If sMsgErro = String.Empty Then
                    sMsgErro = "Impressora Não Responde"
                End If
            End If

        Catch ex As Exception
            ' Exceptions are turned into the error message instead of being rethrown.
            sMsgErro = "ImprimeItemVenda - " & vbCrLf & ex.Message
            bRetorno = False
            _bErro = True
        Finally
            Call FechaShow(_oMsg)
        End Try

        Return bRetorno

    End Function

    ''' <summary>
    ''' Copies the current item in _strItensMov into an NFC-e product and appends it to
    ''' _strProdutoNfcE. Returns False without appending when the tax situation code is empty or an
    ''' exception occurs, and shows a message in either case.
    ''' </summary>
    Private Function AlimentaProdutosNfcE(ByVal sCodCest As String, ByVal dDescTotal As Decimal) As Boolean
        Dim strPrdNfcE As ImpressoraFiscal.Nfce.ProdutoNfcE = Nothing
        Try

            AlimentaProdutosNfcE = False

            If _strItensMov.sCOD_SITUACAO = String.Empty Then
                System.Windows.Forms.MessageBox.Show(Me, "Situação Tributária do Produto " & _strItensMov.sDSC_PRODUTO & " (" & _strItensMov.sCOD_PRODUTO & ") Inválida ." & vbCrLf & "Verifique Cadastro .",
                          "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                strPrdNfcE.sCodSitIcms = _strItensMov.sCOD_SITUACAO
                strPrdNfcE.sCodPrd = _strItensMov.sCOD_PRODUTO
                ' _bTecnica chooses the technical description over the normal one.
                strPrdNfcE.sDscPrd = If(_bTecnica, _strItensMov.sDSC_TECNICO, _strItensMov.sDSC_PRODUTO)
                strPrdNfcE.sCfop = _strItensMov.sNRO_CFOP
                ' PIS and COFINS codes are left-padded with zeros to two digits, so "1" becomes
                ' "01".
                strPrdNfcE.sCodCofins = (objSTR.PadL(_strItensMov.sCOD_COFINS, 2, "0"c))
                strPrdNfcE.sPerCofins = (objAUX.FormatDec(_strItensMov.dPER_COFINS, 2, True))
                strPrdNfcE.sCodPis = (objSTR.PadL(_strItensMov.sCOD_PIS, 2, "0"c))
                strPrdNfcE.sPerPis = (objAUX.FormatDec(_strItensMov.dPER_PIS, 2, True))
                strPrdNfcE.sNcm = (_strItensMov.sDSC_CLASSIFICACAO)
                Select Case _strItensMov.sCOD_TRIBUTACAO
                    Case "F"
                        strPrdNfcE.sIcms = "FF"
                    Case "I"
                        strPrdNfcE.sIcms = "II"
                    Case "N"
                        strPrdNfcE.sIcms = "NN"
                    Case "T"
                        strPrdNfcE.sIcms = "T"
                        strPrdNfcE.sIcms += objSTR.PadL(_strItensMov.dPER_TRIBUTACAO.ToString.Replace(",", ""), 4, "0"c)
                    Case Else
                        strPrdNfcE.sIcms = String.Empty
                End Select
                strPrdNfcE.sQtd = _strItensMov.dQTD_PEDIDO
                strPrdNfcE.sUnidade = _strItensMov.sCOD_UNIDADE
                ' The item discount uses the form's value precision, iCasasVlr, while the PIS,
                ' COFINS and ICMS rates use two decimals.
                strPrdNfcE.sVlrDesconto = objAUX.FormatDec(dDescTotal, iCasasVlr, True)
                strPrdNfcE.sVlrUnitario = _strItensMov.dVLR_ITEM
                strPrdNfcE.sOrigem = _strItensMov.sCOD_ORIGEM
                strPrdNfcE.sPerIcms = objAUX.FormatDec(_strItensMov.dPER_TRIBUTACAO, 2, True)
                strPrdNfcE.sCEST = sCodCest

                ' The product is appended only after all fields are set. Each successful call adds
                ' one entry.
                _strProdutoNfcE.Add(strPrdNfcE)

                AlimentaProdutosNfcE = True
            End If
        Catch ex As Exception
            AlimentaProdutosNfcE = False
            MessageBox.Show(Me, ex.Message, "Erro AlimentaProdutosNfcE", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Returns the COD_MUNICIPIO of the first matching row from the local database. Returns an
    ''' empty string when the read fails or no row matches.
    ''' </summary>
    Private Function BuscaCodMunic(ByVal sUf As String, ByVal sMunicipio As String) As String

        Dim objCmd As New GenericCommand
        Dim dtMunic As New DataTable

        Try

            BuscaCodMunic = String.Empty

            ' The command is opened against the local connection before the query text is set.
            Call FuncoesClass.ConectarLocal(objCmd)
            objCmd.CommandText = PesquisaIbge(sUf, sMunicipio)
            If _oAdo.GenericReadSql(dtMunic, objCmd, "TB_CEP") AndAlso dtMunic.Rows.Count > 0 Then
                BuscaCodMunic = dtMunic.Rows(0)("COD_MUNICIPIO").ToString
            End If

        Catch ex As Exception
            ' Exceptions are rethrown with the method name added. Only a failed read or an empty
            ' result produces the empty string.
            Throw New Exception("BuscaCodMunic - " & vbCrLf & ex.Message)
        End Try

    End Function

#End Region

End Class
