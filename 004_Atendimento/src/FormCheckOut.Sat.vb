' Sends the current sale, or a cancellation of the last sale, to the SAT device, and applies the
' total and cashier discounts typed at checkout. GravaSat builds the printer and sale structures
' from the register row, the sale header, the optional customer row, the promotional messages and
' the form's total labels. It passes them to Generico and reads the outcome back from form fields.
' DescTotal_KeyDown spreads a typed percentage over the grid rows within seller or authorizer
' limits, or folds a cashier discount into _dDescEcf, and then calls Finaliza. GravaSat later
' turns _dDescEcf into the discount amount when the liquid and final totals are equal and there is
' no service fee.
Imports System.Data.SqlClient
Imports Conexao.ADOSeven
Imports System.Windows.Forms.DataGridView
Imports ImpressoraFiscal.ClassBematech
Imports ImpressoraFiscal.ClassNCR
Imports ImpressoraFiscal.ClassSweda
Imports Microsoft.Reporting.WinForms
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Conexao
Imports clsBarrasQr
Imports ClassSAT.SAT
Imports clsBalanca
Imports CartaoDeCredito.Cartao
Imports Almevik.ProPublicas
Imports TorneRia.publica

Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the device's own success flag (_bRealizou) and appends any failure text to sError.
    ''' bCancel selects cancellation of the last sale instead of a new sale. lstFPGeral supplies the
    ''' SAT payments and the term total, dVlrLei12741 goes into the sale, and sLei12741 becomes the
    ''' sale's info text.
    ''' </summary>
    Private Function GravaSat(ByRef sError As String, bCancel As Boolean, lstFPGeral As clsFormasPagamentoCFCFe, Optional sLei12741 As String = "", Optional dVlrLei12741 As Decimal = 0) As Boolean
        Dim sComando As String = New String(String.Empty)
        ' Step trail: a line is appended before each stage, and the whole trail is written to the
        ' occurrence log on failure, so the last line shows where processing stopped.
        Dim sCupomAnterior As String = New String(String.Empty)
        Dim lstPgtsSAT As New List(Of ClassSAT.SAT.PagamentoSat)
        Dim dtRet As New DataTable
        Dim cm As New Conexao.GenericCommand
        Dim bRetorno As Boolean = False
        ' Marks that Generico was reached, so the Catch knows whether _bEmitiuSAT refers to this
        ' call.
        Dim bChamouSat As Boolean = False

        ' Cleared up front so a previous sale's value cannot survive an early Exit Try. It is set
        ' from _bEmitiuSAT only after the device call.
        bEmitiuFiscal = False

        Try
            cm.Connection = _oComandoLocal.Connection
            ' Waiting message; the Finally closes it on every exit, including Exit Try and
            ' exceptions.
            Auxiliares.Auxiliar.IniciaShow(_oMsg, "Aguardando Resposta [SAT]", Me, 0, True)

            ' A missing payment object is replaced by an empty one so the later reads of SAT and
            ' dTotalPrazo have an object to work on.
            If lstFPGeral Is Nothing Then
                lstFPGeral = New clsFormasPagamentoCFCFe
            End If

            sCupomAnterior = sCupomAnterior & "Alimenta Estrutura Impressora!" & vbNewLine

            _strImpressora = New ClassSAT.SAT.ImpressoraSat

            With _strImpressora
                .sTerminal = _drCaixa("COD_TERMINAL").ToString.Trim
                .sPorta = _drCaixa("IDE_PORTA").ToString.Trim
                .sPortaCfg = Publicas.objSTR.RetString(_drCaixa("DSC_AUXILIAR").ToString.Trim, ";", 1) & ";"


                sCupomAnterior = sCupomAnterior & "Alimenta DadosVenda!" & vbNewLine

                _strVendaCfe = New ClassSAT.SAT.VendaSat

                With _strVendaCfe
                    ' Defaults of "D$" with a zero amount, kept when none of the adjustment
                    ' branches below applies.
                    .sAcrDesc = "D$"
                    .sValorAcrDesc = 0
                    .sInfo = ""
                    .sNroVda = _strVenda.sNRO_VENDA
                    .sDtaVda = _strVenda.sDTA_HRA_VENDA
                    .sValorLei12741 = dVlrLei12741
                    .sNrSerie = _drCaixa("NRO_SERIE").ToString.Trim

                    sCupomAnterior = sCupomAnterior & "Verifica Serie!" & vbNewLine


                    ' A blank serial number aborts through Exit Try. bRetorno stays False and
                    ' sError is left untouched, so the caller gets False with no message text.
                    If .sNrSerie = String.Empty Then
                        MessageBox.Show(Me, "Número de Série Não Informado!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Conexao.Util.Registra_Ocor("(SAT) Número de Série Não Informado!", _oData.DToS(drEmpresa("DTA_FATURAMENTO")), sCodLoja, _
                                      "K", NroVendaTextBox.Text, sUser, _oComandoLocal.Connection)
                        Exit Try
                    End If

                    sCupomAnterior = sCupomAnterior & "Verifica CPF!" & vbNewLine

                    ' The customer document is optional; without a customer row both fields are
                    ' sent empty.
                    If Not _drCgCpf Is Nothing Then
                        .sCnpj = _drCgCpf("CNPJ_CPF").ToString.Trim
                        .sNome = _drCgCpf("NOME_FANTASIA").ToString.Trim
                    Else
                        .sCnpj = String.Empty
                        .sNome = String.Empty
                    End If

                    Dim iTipoDoc As Integer
                    ' Cancellation needs the access key of the previous CF-e in _strCfec;
                    ' lstPgtsSAT stays an empty list on this path.
                    If bCancel Then
                        .sStReg = "C"
                        iTipoDoc = TipoSat.CancelarUltimaVenda
                        sCupomAnterior = sCupomAnterior & "Verifica Cancelamento Ultima Venda!" & vbNewLine

                        ' When no key is held in memory, it is read from TB_CFEC by sale number,
                        ' sale date and store. The first row gives key, CNPJ and control number.
                        ' If no row is found the method aborts like the serial check.
                        If _strCfec.sChAcesso Is Nothing OrElse _strCfec.sChAcesso = String.Empty Then
                            dtRet = New DataTable
                            cm.CommandText = SelectVendaCfec(_strVenda.sNRO_VENDA.ToString, _strVenda.sDTA_HRA_VENDA, sCodLoja)

                            sCupomAnterior = sCupomAnterior & "Verifica Chave!" & vbNewLine

                            If _oAdo.GenericReadSql(dtRet, cm, "TB_CFEC", Nothing, True) AndAlso dtRet.Rows.Count > 0 Then
                                _strCfec = New ClassSAT.SAT.RetornoSat
                                _strCfec.sChAcesso = dtRet.Rows(0)("KEY_ACESSO").ToString.Trim
                                _strCfec.sCdCnpjCpf = dtRet.Rows(0)("NRO_CNPJ").ToString.Trim
                                _strCfec.sNrNum = dtRet.Rows(0)("NRO_CONTROLE").ToString.Trim
                            Else
                                MessageBox.Show(Me, "Chave Não Localizada, Não é Possível Cancelar Venda !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Conexao.Util.Registra_Ocor("(SAT) Chave Não Localizada, Não é Possível Cancelar Venda !", _oData.DToS(drEmpresa("DTA_FATURAMENTO")), sCodLoja, _
                                              "K", NroVendaTextBox.Text, sUser, _oComandoLocal.Connection)
                                Exit Try
                            End If
                        End If
                    Else
                        sCupomAnterior = sCupomAnterior & "Envia Dados Venda!" & vbNewLine

                        ' Sale path: status "V" and document type GerarVenda.
                        .sStReg = "V"
                        iTipoDoc = TipoSat.GerarVenda

                        'valor acrescimo
                        If LiquidoLabel.Text = String.Empty Then
                            ' An empty label is treated as zero so the decimal comparisons below
                            ' have text to convert.
                            LiquidoLabel.Text = "0,00"
                        End If

                        ' The first matching case wins. Liquid above final gives the difference
                        ' with "A$", e.g. 105,00 vs 100,00 gives 5,00. Liquid below final gives
                        ' the difference and keeps "D$". Equal totals fall to the service value,
                        ' then the service percentage, e.g. 200,00 at 10% gives 20,00 with "A".
                        ' The last fallback is _dDescEcf as the amount.
                        If Convert.ToDecimal(LiquidoLabel.Text) > Convert.ToDecimal(TotalFinalLabel.Text) Then
                            .sValorAcrDesc = Convert.ToDecimal(LiquidoLabel.Text) - Convert.ToDecimal(TotalFinalLabel.Text)
                            .sAcrDesc = "A$"
                        ElseIf Convert.ToDecimal(LiquidoLabel.Text) < Convert.ToDecimal(TotalFinalLabel.Text) Then
                            .sValorAcrDesc = Convert.ToDecimal(TotalFinalLabel.Text) - Convert.ToDecimal(LiquidoLabel.Text)
                        ElseIf _strOrcamento.dVLR_SERVICO > 0 Then
                            .sValorAcrDesc = _strOrcamento.dVLR_SERVICO
                            .sAcrDesc = "A"
                        ElseIf _strOrcamento.dPER_SERVICO > 0 Then
                            .sValorAcrDesc = Math.Round(Convert.ToDecimal(TotalFinalLabel.Text) * _strOrcamento.dPER_SERVICO / 100, 2)
                            .sAcrDesc = "A"
                        ElseIf _dDescEcf > 0 Then
                            .sValorAcrDesc = _dDescEcf
                        End If

                        ' Freight replaces any amount chosen above. The formatted two-place value
                        ' has its comma turned into a point, e.g. "12,50" becomes "12.50".
                        If _strOrcamento.dVLR_FRETE > 0 Then
                            .sAcrDesc = "A"
                            .sValorAcrDesc = objAUX.FormatDec(_strOrcamento.dVLR_FRETE, 2, True).Replace(",", ".")
                        End If

                        ' A new list copied from the SAT payment collection is handed to the
                        ' device call.
                        lstPgtsSAT = New List(Of ClassSAT.SAT.PagamentoSat)(lstFPGeral.SAT)

                        sCupomAnterior = sCupomAnterior & "Mensagem Promocional (6)!" & vbNewLine

                        ' Promotional messages 6, 8 and 9 are built before _aMsgPromocional is
                        ' read. Each receives a pipe-joined parameter; "S"/"N" says whether the
                        ' term total is positive.
                        MsgGeralPromocional("6", Nothing, Nothing, IIf(lstFPGeral.dTotalPrazo > 0, "S", "N") + "|" + _sEnderecoDependente, "F")

                        sCupomAnterior = sCupomAnterior & "Mensagem Promocional (8)!" & vbNewLine

                        MsgGeralPromocional("8", Nothing, Nothing, _sMsgEconomiaCupom & "|" & _dVlrDescTotalVenda.ToString, "F")

                        sCupomAnterior = sCupomAnterior & "Mensagem Promocional (9)!" & vbNewLine


                        MsgGeralPromocional("9", Nothing, Nothing, IIf(lstFPGeral.dTotalPrazo > 0, "S", "N"), "F")
                        .lsMsgPromocional = New List(Of String)

                        ' Copies every text currently held in _aMsgPromocional into the sale's
                        ' message list.
                        For i As Integer = 0 To _aMsgPromocional.Length - 1
                            .lsMsgPromocional.Add(_aMsgPromocional(i).sMensagem)
                        Next

                        ' Info text is the tax-transparency text followed by sComando, which this
                        ' method leaves empty.
                        .sInfo = sLei12741 & sComando

                    End If

                    Auxiliares.Auxiliar.FechaShow(_oMsg)

                    sCupomAnterior = sCupomAnterior & "SAT Generico!" & vbNewLine

                    ' Set before the call so an exception raised inside Generico still lets the
                    ' Catch consult _bEmitiuSAT.
                    bChamouSat = True
                    ' Generico receives document type, printer, payments, products, sale and the
                    ' last return. Its outcome comes back through _bRealizou, _bImprimiu,
                    ' _bEmitiuSAT and _strRetorno, which are read right after.
                    Generico(Me, iTipoDoc, _strImpressora, lstPgtsSAT, _strProdutoSat, _strVendaCfe, Nothing, _strCfec)

                    sCupomAnterior = sCupomAnterior & "Retorno SAT: " & _bRealizou & " Imprimiu: " & _bImprimiu & " EmitiuSAT: " & _bEmitiuSAT & " !" & vbNewLine
                    bEmitiuFiscal = _bEmitiuSAT
                    ' Keeping the new return lets a later call with bCancel find the access key in
                    ' memory and skip the TB_CFEC lookup.
                    _strCfec = _strRetorno

                    bRetorno = _bRealizou

                    ' The drawer is opened whatever the device result was.
                    AbreGaveta(Me, _drCaixa, _oComandoLocal, NroVendaTextBox.Text.Trim, _bEcf)

                    ' Success with printing: when there is a term amount and copies are
                    ' configured, a "P" management receipt for the term total is issued. Failure:
                    ' the step trail is logged and sError is set.
                    If bRetorno AndAlso _bImprimiu Then
                        If lstFPGeral.dTotalPrazo > 0 AndAlso _iVias > 0 Then
                            CupomGerencialSat("P", lstFPGeral.dTotalPrazo, String.Empty, 0)
                        End If
                    ElseIf Not bRetorno Then
                        Conexao.Util.Registra_Ocor("(SAT) Não Foi Possível Gravar Sat!" & vbNewLine & sCupomAnterior, _oData.DToS(drEmpresa("DTA_FATURAMENTO")), sCodLoja, _
                       "K", NroVendaTextBox.Text, sUser, _oComandoLocal.Connection)
                        sError = "Não Foi Possível Gravar Sat!"
                    End If
                End With
            End With

        Catch ex As Exception
            ' If the exception came after Generico but before bEmitiuFiscal was copied, the device
            ' flag is taken directly.
            If bEmitiuFiscal = False AndAlso bChamouSat Then
                bEmitiuFiscal = _bEmitiuSAT
            End If

            ' An emitted coupon is cancelled with CancelaCupomAtual, so bEmitiuFiscal ends True
            ' only when that cancellation reports failure.
            If bEmitiuFiscal Then
                _strCfec = _strRetorno
                bEmitiuFiscal = Not CancelaCupomAtual(Me, "GravaSat", _strImpressora, _strVendaCfe, _strCfec)
            End If
            ' Any exception makes the method return False, and the message is appended to sError.
            bRetorno = False
            sError = sError & "Erro GravaSat -" & ex.Message & vbNewLine

            ' Logging is wrapped so an error while writing the occurrence cannot escape the Catch.
            Try
                Conexao.Util.Registra_Ocor("(SAT) Erro GravaSat" & vbNewLine & sCupomAnterior & vbNewLine & ex.Message, _oData.DToS(drEmpresa("DTA_FATURAMENTO")), sCodLoja, "K", NroVendaTextBox.Text, sUser, _oComandoLocal.Connection)
            Catch exx As Exception

            End Try

        Finally
            Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try

        Return bRetorno
    End Function

    ''' <summary>
    ''' Serves both discount boxes and branches on the sender's name. Only Enter (13) and F12 (123)
    ''' do anything.
    ''' </summary>
    Private Sub DescTotal_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PerDescTotTextBox.KeyDown, VlrDescCxTextBox.KeyDown

        ' While _bPopKeyAll is set, the key is ignored after pumping pending messages.
        If _bPopKeyAll Then
            Application.DoEvents()
            Exit Sub
        End If

        Dim dPerDescP As Decimal = 0, dDescontoInc As Decimal = 0, dPerDescLimite As Decimal = 0, dVlrPbm As Decimal = 0, dTotalDoc As Decimal = 0
        Dim dPerDescLimitVend As Decimal = 0, dPercenDesc As Decimal = 0, dTotalPedido As Decimal = 0, dQtdeD As Decimal = 0
        Dim dtVend As New DataTable, dtProdutos As New DataTable, dtGerentes As New DataTable
        Dim bSair As Boolean, bCancelou As Boolean, bAcao As Boolean
        Dim sMsg As String = New String(String.Empty)
        Dim bSaida As Boolean

        Dim drItens As DataRow() = Nothing

        Dim drProduto As DataRow, drDesconto As DataRow

        Dim cm As New Conexao.GenericCommand

        ' Reentry guard, since dialogs and DoEvents during processing could raise another KeyDown.
        ' The Finally releases it.
        If _bBloquearEventos = False Then
            _bBloquearEventos = True

            Try
                bSair = False
                bCancelou = False
                bAcao = False

                If e.KeyValue = 13 OrElse e.KeyValue = 123 Then

                    dVlrPbm = 0
                    dTotalDoc = 0

                    Select Case sender.name.toupper

                        Case "PERDESCTOTTEXTBOX"

                            If PerDescTotTextBox.Text.Trim = "" Then
                                PerDescTotTextBox.Text = "0"
                            End If

                            ' The mirror box gets the formatted value, and dPerDescP takes the
                            ' typed text converted to decimal. A negative value skips straight to
                            ' the reset below.
                            PerDescTextBox.Text = objAUX.FormatDec(PerDescTotTextBox.Text, 2, True)
                            dPerDescP = PerDescTotTextBox.Text

                            drDesconto = Nothing

                            If dPerDescP >= 0 Then

                                'Guarda o Dados do Grid Antes do Desconto
                                Backup(_dgvBkp, ProdutoDataGridView)

                                ' The seller's typed-discount limit stays 0 without a seller or
                                ' with a null value, so any positive percentage then asks for
                                ' authorization.
                                If Not _drVendedor Is Nothing AndAlso Not _drVendedor("LIM_DESC_DIGITADO") Is DBNull.Value Then
                                    dPerDescLimite = _drVendedor("LIM_DESC_DIGITADO")
                                End If

                                ' Per-line limits for the seller. Without a seller an empty table
                                ' carrying only the filter column lets the later Select run and
                                ' return no rows.
                                If Not _drVendedor Is Nothing Then
                                    dtVend = DadosVendedor(Me, _drVendedor("COD_USUARIO_SISTEMA"), sCodLoja)
                                Else
                                    dtVend.Columns.Add("COD_LINHA_PRODUTO")
                                End If

                                '==============================================================================
                                'verifica se o limite é maior do que o perm. do vendedor
                                If dPerDescP > dPerDescLimite Then
                                    'chama popup de autorizacao
                                    cm.Connection = _oComandoLocal.Connection
                                    drDesconto = Nothing
                                    ' On approval, drDesconto holds the authorizer's row and
                                    ' dtGerentes their per-line limits. Otherwise drDesconto stays
                                    ' Nothing and the seller's row is used below.
                                    If AutorizaDesconto(Me, dPerDescP, True, cm, NroVendaTextBox.Text.Trim, _
                                                _drCaixa("COD_USUARIO_SISTEMA"), True, String.Empty, _
                                                drDesconto, False, False) Then
                                        dtGerentes = DadosVendedor(Me, drDesconto("COD_USUARIO_SISTEMA"), sCodLoja)
                                    End If
                                End If

                                '==============================================================================
                                _dDescEcf = 0
                                ' _dDescEcf was just zeroed so discounts are rebuilt from scratch.
                                ' MontaDtProd shapes a scratch table that holds one product row at
                                ' a time.
                                MontaDtProd(dtProdutos)
                                '==============================================================================
                                If ProdutoDataGridView.RowCount > 0 Then

                                    For J As Integer = 0 To ProdutoDataGridView.Rows.Count - 1

                                        drItens = Nothing
                                        dPerDescLimitVend = 0
                                        ' Re-read for every row so each row starts from the typed
                                        ' percentage.
                                        dPerDescP = PerDescTotTextBox.Text

                                        ' Rows whose column 7 holds "C", and rows whose column 14
                                        ' value is not positive, are left without discount.
                                        If ProdutoDataGridView.Rows(J).Cells(7).Value <> "C" AndAlso ProdutoDataGridView.Rows(J).Cells(14).Value > 0 Then

                                            ' Limits come from the authorizer's table when loaded,
                                            ' else from the seller's. The match is on column 63,
                                            ' and PER_LIMITADOR of the first match is used, or 0
                                            ' when none matches.
                                            If dtGerentes.Rows.Count = 0 Then
                                                drItens = dtVend.Select("COD_LINHA_PRODUTO = '" & ProdutoDataGridView.Rows(J).Cells(63).Value & "'")
                                            Else
                                                drItens = dtGerentes.Select("COD_LINHA_PRODUTO = '" & ProdutoDataGridView.Rows(J).Cells(63).Value & "'")
                                            End If

                                            If Not drItens Is Nothing AndAlso drItens.Length > 0 Then
                                                dPerDescLimitVend = drItens(0)("PER_LIMITADOR")
                                            End If

                                            ' Cleared so the scratch table's first row is always
                                            ' the current product.
                                            dtProdutos.Rows.Clear()

                                            dtProdutos.Rows.Add(ProdutoDataGridView.Rows(J).Cells(2).Value, _
                                                                ProdutoDataGridView.Rows(J).Cells(3).Value, _
                                                                ProdutoDataGridView.Rows(J).Cells(58).Value, _
                                                                ProdutoDataGridView.Rows(J).Cells(59).Value, _
                                                                 ProdutoDataGridView.Rows(J).Cells(55).Value, _
                                                                 ProdutoDataGridView.Rows(J).Cells(56).Value)
                                            drProduto = dtProdutos.Rows(0)

                                            ' Permission is checked against the authorizer when
                                            ' one approved, otherwise against the seller.
                                            If Not drDesconto Is Nothing Then
                                                bSaida = PermiteDesconto(Me, drProduto, drDesconto, oCliDataRow, _oComandoLocal, NroVendaTextBox.Text.Trim, _
                                                                                            True, String.Empty, dPerDescP, 0, False)
                                            Else
                                                bSaida = PermiteDesconto(Me, drProduto, _drVendedor, oCliDataRow, _oComandoLocal, NroVendaTextBox.Text.Trim, _
                                                                                            True, String.Empty, dPerDescP, 0, False)
                                            End If

                                            ' bAcao records whether at least one row accepted the
                                            ' discount.
                                            If bSaida AndAlso bAcao = False Then
                                                bAcao = True
                                            End If

                                            If bSaida Then
                                                ' Applies the percentage to this grid row.
                                                ' dDescontoInc, later read as the total discount
                                                ' amount, and _dDescEcf are passed along with both
                                                ' limits.
                                                Call DescontoVda(dPerDescP, False, ProdutoDataGridView.Rows(J), _strRetornoDesc, True, True, oCliDataRow, dDescontoInc, _
                                                                        dPerDescLimite, dPerDescLimitVend, _bEcf, _dDescEcf, 0)
                                            End If
                                        End If
                                    Next J

                                    'Quitacao
                                ElseIf _sVenda = sQuitacao Then

                                    ' Settlement mode without grid rows: discount = total ×
                                    ' percent / 100, e.g. 250,00 × 4 / 100 = 10,00.
                                    If dPerDescP >= 0 Then
                                        bAcao = True

                                        If dPerDescP > 0 Then
                                            dDescontoInc = objAUX.FormatDec((Convert.ToDecimal(TotalVlrLabel.Text) * dPerDescP) / 100, 2, True)
                                        End If

                                    End If
                                End If
                                '==============================================================================

                                If drEmpresa("FLG_SOBRE_DESCONTO") = "S" Then
                                    ' With FLG_SOBRE_DESCONTO "S", the base is rebuilt from
                                    ' non-"C" rows as (col12 − col27 − col29) × col14, e.g. (3 − 1
                                    ' − 0) × 10,00 = 20,00. Otherwise the total label is used.
                                    dTotalPedido = 0
                                    For i As Integer = 0 To ProdutoDataGridView.RowCount - 1
                                        With ProdutoDataGridView.Rows(i)

                                            If ProdutoDataGridView.Rows(i).Cells(7).Value <> "C" Then
                                                dQtdeD = .Cells(12).Value - .Cells(27).Value - .Cells(29).Value
                                                dTotalPedido = dTotalPedido + (dQtdeD * .Cells(14).Value)
                                            End If
                                        End With
                                    Next
                                Else
                                    dTotalPedido = Convert.ToDecimal(TotalVlrLabel.Text)
                                End If

                                ' Effective percentage = discount × 100 / base, e.g. 10,00 on
                                ' 250,00 gives 4,00, rounded to four places then two. A zero base
                                ' with a positive discount raises DivideByZeroException, which the
                                ' Catch handles.
                                If dDescontoInc > 0 Then
                                    dPercenDesc = dDescontoInc * 100
                                    dPercenDesc = dPercenDesc / dTotalPedido

                                    PerDescTotTextBox.Text = objAUX.FormatDec(objAUX.FormatDec(dPercenDesc, 4, False), 2, False)
                                Else
                                    PerDescTotTextBox.Text = objAUX.FormatDec(0, 2, True)
                                End If

                                ' Set here with iCasasVlr places, then set again with two places
                                ' after the grid refresh.
                                VlrDescTLabel.Text = objAUX.FormatDec(dDescontoInc, iCasasVlr, True)

                                'Verifica Descontos do Grid Para Exibir nos Produtos
                                VerificaGrid(False, False, False)

                                ' After VerificaGrid, the liquid label is set equal to the final
                                ' total. GravaSat compares these two labels to pick the
                                ' adjustment, so equal labels lead it to the service-fee and
                                ' _dDescEcf cases.
                                dTotalDoc = Convert.ToDecimal(TotalFinalLabel.Text)
                                LiquidoLabel.Text = objAUX.FormatDec(dTotalDoc, 2, True)

                                '====================================================================================================
                                VlrDescTLabel.Text = objAUX.FormatDec(dDescontoInc, 2, True)
                                '====================================================================================================
                            End If

                            ' No row accepted the discount: the field is zeroed and selected for
                            ' retyping. Otherwise the field is locked, bSair arms the cancellation
                            ' path, and the sale is finalized.
                            If Not bAcao Then
                                PerDescTotTextBox.Text = objAUX.FormatDec(0, 2, True)
                                PerDescTotTextBox.Focus()
                                PerDescTotTextBox.SelectAll()
                            Else
                                PerDescTotTextBox.Enabled = False
                                bSair = True
                                Finaliza(dTotalDoc)
                            End If

                        Case "VLRDESCCXTEXTBOX"

                            ' An empty box is treated as "0".
                            If VlrDescCxTextBox.Text = "" Then
                                VlrDescCxTextBox.Text = "0"
                            End If

                            ' _dDescEcf is dropped when the register disallows discount, the
                            ' seller's limit is non-numeric or zero, or a present customer has a
                            ' missing, non-numeric or zero discount.
                            If _drCaixa("FLG_DESCONTO").ToString = "N" OrElse Not objAUX.TestNumero(_drVendedor("LIM_DESC_DIGITADO")) _
                                OrElse _drVendedor("LIM_DESC_DIGITADO") = 0 OrElse _
                                (Not oCliDataRow Is Nothing AndAlso (oCliDataRow("DESCONTO") Is DBNull.Value OrElse _
                                                                               Not objAUX.TestNumero(oCliDataRow("DESCONTO")) _
                                                                               OrElse Convert.ToDecimal(oCliDataRow("DESCONTO")) = 0)) Then
                                _dDescEcf = 0
                            End If

                            ' With a PBM amount, the cashier discount is capped at liquid minus
                            ' PBM, e.g. 80,00 − 30,00 = 50,00, so a typed 60 becomes 50,00.
                            If _strPbmAut.dVlrPbm > 0 Then

                                If LiquidoLabel.Text = String.Empty Then
                                    LiquidoLabel.Text = "0,00"
                                End If

                                dVlrPbm = Convert.ToDecimal(LiquidoLabel.Text) - _strPbmAut.dVlrPbm

                                If Convert.ToDecimal(VlrDescCxTextBox.Text) > dVlrPbm Then
                                    VlrDescCxTextBox.Text = objAUX.FormatDec(dVlrPbm, iCasasVlr, True)
                                End If

                            End If

                            'Verifica Desconto de Acordo com o Caixa
                            VerificaDescCx(Me, VlrDescCxTextBox.Text, LiquidoLabel.Text, _drCaixa, _dPDescCaixa, _dVDescCaixa, NroVendaTextBox.Text, _oComandoLocal)

                            ' A positive cashier discount value from VerificaDescCx is added to
                            ' _dDescEcf, which GravaSat may send as the discount amount.
                            If _dVDescCaixa > 0 Then
                                _dDescEcf = _dDescEcf + _dVDescCaixa
                            End If

                            dTotalDoc = Convert.ToDecimal(LiquidoLabel.Text)

                            ' Set before the Leave handler and Finaliza, so a failure in either
                            ' reaches the cancellation path in the Catch.
                            bSair = True

                            VlrDescCxTextBox_Leave(sender, e)
                            Me.Finaliza(dTotalDoc)
                    End Select

                End If
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message, "Erro DescTotal_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)

                ' Only errors after finalization started are acted on. In _bEcf mode _bF6 is set
                ' and Cancel_Devolucao runs, and the logged text records whether that cancellation
                ' completed.
                If bSair Then
                    Try
                        bCancelou = False
                        If _bEcf Then
                            _bF6 = True
                            Call Cancel_Devolucao(NroVendaTextBox.Text.Trim, True)
                            bCancelou = True
                        End If
                    Catch exx As Exception
                        MessageBox.Show(Me, "Não Foi Possivél Cancelar Cupom Fiscal", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try

                    If bCancelou Then
                        sMsg = "VlrDescCxTextBox_KeyDown (" & NroVendaTextBox.Text & ")=> " & ex.Message & vbNewLine & "Cancelamento Cupom Fiscal " & vbNewLine & sMsg
                    Else
                        sMsg = "VlrDescCxTextBox_KeyDown (" & NroVendaTextBox.Text & ")=> " & ex.Message & vbNewLine & sMsg
                    End If

                    Conexao.Util.Registra_Ocor(sMsg, _oData.DToS(drEmpresa("DTA_FATURAMENTO")), sCodLoja, "K", NroVendaTextBox.Text, sUser, _oComandoLocal.Connection)

                End If

            Finally
                ' Always releases the reentry guard, including after errors.
                _bBloquearEventos = False
            End Try
        End If
    End Sub

End Class
