' Applies an amount typed into one payment-method box to the payment table of the form. The Name
' of the sender picks a branch. Each branch adds a row to _dtPagamento for its MeioPagamento, adds
' to a row, replaces one or removes one. Dinheiro, Outros and PIX keep a single row per method.
' Cheque and Cartao go through their own dialogs and keep the details in _dtCheque and _dtCartao.
' The TEF branch runs a card sale and keeps approved returns in FormCheckOut._lstTEFRET, while the
' Prazo branch identifies the client, checks blocked lines and discount rules, and may open
' FormCrediario. Branches finish with AtualizaCampo and VerificaFocusDown, and a completed pass
' then calls AtualizaRecebido and Confirma.
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Almevik
Imports clsTEF
Imports Conexao.ADOSeven

Partial Public Class FormPagamentoPix
    Inherits System.Windows.Forms.Form

#Region "FUNÇÕES"
    ''' <summary>
    ''' Reads the amount from the sender and records it for the matching method. Nothing is
    ''' returned. The results are the changed tables (_dtPagamento, _dtCheque, _dtCartao, _dtCred),
    ''' FormCheckOut._lstTEFRET, oFatura and _drCrediario, the refreshed boxes and labels, and the
    ''' final Confirma call. iPos only selects which oTextBoxes2 entry is reformatted first.
    ''' </summary>
    Private Sub ValidarPagamento(ByVal sender As Object, iPos As Integer)
        ' frmShow is only created by the pending-TEF alert. The Finally block closes it on every
        ' exit path.
        Dim frmShow As FrmShowAlert = Nothing
        ' dVlrTroco has two uses. Most branches use it to hold the result of VerificaTroco, but
        ' the Prazo recalculation uses it as a running sum of grid values.
        Dim dTotalRestante As Decimal = 0, dValor As Decimal = 0, dDescFin As Decimal = 0, dVlrTroco As Decimal = 0, dVlrVenda As Decimal = 0
        Dim bAchou As Boolean = False, bAutorizado As Boolean = False, bRecalc As Boolean = False
        Dim dPerDesc As Decimal, bLimDesc As Boolean
        Dim oCartao As FormCartao, oCheque As FormCheque, oCrediario As FormCrediario, oClienteF9 As Identificacao.rtCli001
        Dim sCodMeioPgto As String = New String(String.Empty), sCodEcf As String = New String(String.Empty), sModalidade As String = New String(String.Empty),
            sRetLinhas As String = New String(String.Empty), sCodSisAdm As String = New String(String.Empty), sCodLimitador As String
        ' oCommand, oADOSeven and dtTable serve only the Prazo branch: the connection check and
        ' the blocked-line query.
        Dim dtTable As New DataTable, oADOSeven As New GenericSql, oCommand As New Conexao.GenericCommand
        Try
            ' Modal dialogs and message boxes run their own message loop, so the same step can be
            ' raised again while one is open. The flag drops any such nested call until the
            ' running pass clears it.
            If bValidandoPagamento Then Exit Sub
            bValidandoPagamento = True

            bAchou = False
            ' The box at iPos is normalised to two decimals before the sender's text is read.
            ' Convert.ToDecimal throws on text that is not a number, which ends the pass in the
            ' Catch block.
            oTextBoxes2(iPos).oText.Text = objAUX.FormatDec(oTextBoxes2(iPos).oText.Text, 2)
            dValor = Convert.ToDecimal(sender.text)

            ' _sLog is appended to and not reset here, so traces of earlier passes stay in it
            ' until it is written or cleared elsewhere.
            _sLog &= "---------------------------------------" & vbCrLf
            ' The control name is compared in upper case. A name that matches no Case skips every
            ' branch but still gets the refresh and Confirma after the Select.
            Select Case sender.NAME.ToString.ToUpper
                Case "DINHEIROTEXTBOX"
                    _sLog &= "SELECIONOU TIPO DE PAGAMENTO DINHEIRO" & vbCrLf
                    If (_dtPagamento.Rows.Count > 0) Then
                        For cnt As Integer = 0 To _dtPagamento.Rows.Count - 1
                            ' Only the first Dinheiro row is examined. A positive entry is added
                            ' to its value, so typing 20 over an existing 30 stores 50, while zero
                            ' or less deletes the row. Removing the row inside the loop is
                            ' harmless because Exit For follows at once.
                            If (_dtPagamento.Rows(cnt).Item("COD_MEIO_PAGAMENTO") = FormPagamentoPix.MeioPagamento.Dinheiro) Then
                                If (dValor > 0) Then
                                    dValor += _dtPagamento.Rows(cnt).Item("VLR_PAGAMENTO")
                                    _dtPagamento.Rows(cnt).Item("VLR_PAGAMENTO") = dValor
                                    bAchou = True
                                    _sLog &= "- SOMOU" & vbCrLf
                                Else
                                    _sLog &= "- REMOVEU" & vbCrLf
                                    _dtPagamento.Rows.Remove(_dtPagamento.Rows(cnt))
                                End If
                                Exit For
                            End If
                        Next
                    End If
                    ' VerificaTroco runs only for a new Dinheiro row, not when an existing one is
                    ' summed. A positive dVlrTroco is added to the stored value and also kept in
                    ' the sixth value. For example, 50 typed with 10 from VerificaTroco stores 60,
                    ' with 10 beside it.
                    If (Not bAchou) Then
                        If (dValor > 0) Then
                            VerificaTroco(dValor, dVlrTroco)
                            If (dVlrTroco > 0) Then
                                dValor += dVlrTroco
                            End If
                            ' Row layout for every Add in this method: method code, value
                            ' formatted to ProPublicas.iCasasVlr decimals, a one-letter code, two
                            ' code slots, the sixth value, then five text slots. The Cartao and
                            ' TEF branches fill the code and text slots.
                            _dtPagamento.Rows.Add(New Object() {MeioPagamento.Dinheiro.GetHashCode,
                                                                objAUX.FormatDec(dValor, ProPublicas.iCasasVlr), "Q",
                                                                String.Empty, String.Empty, objAUX.FormatDec(dVlrTroco, ProPublicas.iCasasVlr),
                                                                String.Empty, String.Empty, String.Empty, String.Empty, String.Empty})
                            _sLog &= "- ADICIONOU FORMA DE PAGAMENTO" & vbCrLf
                        End If
                    End If
                    ' Each branch ends by passing the sender and a method code to AtualizaCampo
                    ' and moving focus with VerificaFocusDown. The local dValor is not passed to
                    ' either.
                    AtualizaCampo(sender, MeioPagamento.Dinheiro)
                    VerificaFocusDown(FormPagamentoPix.MeioPagamento.Dinheiro)
                Case "CHEQUETEXTBOX"
                    _sLog &= "SELECIONOU TIPO DE PAGAMENTO CHEQUE" & vbCrLf
                    oCheque = New FormCheque
                    If (dValor > 0) Then
                        ' A new FormCheque is built on every entry. For a positive amount it is
                        ' seeded with the cheques already entered or, for a first cheque, with the
                        ' identified client's CNPJ_CPF stripped of '.', '/' and '-'.
                        If (_dtCheque.Rows.Count > 0) Then
                            oCheque._dtCheque = _dtCheque
                            _sLog &= "- PUXOU INFORMAÇÕES CHEQUE JA INFORMADO" & vbCrLf
                        Else
                            If (TorneRia.publica.oCliDataRow IsNot Nothing) Then
                                oCheque._sCnpjCpf = TorneRia.publica.oCliDataRow.Item("CNPJ_CPF").ToString.Replace(".", "").Replace("/", "").Replace("-", "")
                                _sLog &= "- PEGOU DADOS Do CLIENTE" & vbCrLf
                            End If
                        End If
                        oCheque._dValor = dValor
                        _sLog &= "- CHAMADA CHEQUE" & vbCrLf
                        ' After the dialog closes, its _dtCheque becomes the shared cheque list.
                        ' Cheques dropped inside the dialog are therefore gone from _dtCheque as
                        ' well.
                        oCheque.ShowDialog(Me)
                        _dtCheque = New DataTable
                        _dtCheque = oCheque._dtCheque
                    Else
                        _sLog &= "- REMOVEU" & vbCrLf
                        ' Zero or less discards every cheque entered so far.
                        _dtCheque = New DataTable
                    End If
                    ' The amount is rebuilt from the cheque rows, so the typed value only seeds
                    ' the dialog. Cheques of 50 and 30 give 80 even if 100 was typed.
                    dValor = 0
                    If (_dtCheque.Rows.Count > 0) Then
                        For i = 0 To _dtCheque.Rows.Count - 1
                            dValor += Convert.ToDecimal(_dtCheque.Rows(i).Item("VLR_CHEQUE"))
                        Next
                        If (_dtPagamento.Rows.Count > 0) Then
                            For contador = 0 To _dtPagamento.Rows.Count - 1
                                With _dtPagamento.Rows(contador)
                                    ' This loop has no Exit For, so every Cheque row in
                                    ' _dtPagamento is set to the cheque total.
                                    If (.Item("COD_MEIO_PAGAMENTO") = FormPagamentoPix.MeioPagamento.Cheque) Then
                                        .Item("VLR_PAGAMENTO") = dValor
                                        bAchou = True
                                        _sLog &= "- ENCONTROU" & vbCrLf
                                    End If
                                End With
                            Next
                        End If
                        If (Not bAchou) Then
                            _dtPagamento.Rows.Add(New Object() {MeioPagamento.Cheque.GetHashCode, objAUX.FormatDec(CStr(dValor), ProPublicas.iCasasVlr), "Q",
                                                                String.Empty, String.Empty, "0,00",
                                                                String.Empty, String.Empty, String.Empty, String.Empty, String.Empty})
                            _sLog &= "- ADICIONOU FORMA DE PAGAMENTO" & vbCrLf
                        End If
                    ElseIf (_dtPagamento.Rows.Count > 0) Then
                        For ind = 0 To _dtPagamento.Rows.Count - 1
                            If (_dtPagamento.Rows.Item(ind).Item("COD_MEIO_PAGAMENTO") = FormPagamentoPix.MeioPagamento.Cheque) Then
                                _dtPagamento.Rows.Remove(_dtPagamento.Rows(ind))
                                Exit For
                            End If
                        Next
                        _sLog &= "- REMOVEU INFORMAÇOES DO PAGAMENTO" & vbCrLf
                    End If
                    AtualizaCampo(sender, MeioPagamento.Cheque)
                    VerificaFocusDown(FormPagamentoPix.MeioPagamento.Cheque)
                Case "CARTAOTEXTBOX"
                    _sLog &= "SELECIONOU TIPO DE PAGAMENTO CARTAO" & vbCrLf
                    oCartao = New FormCartao
                    If (dValor > 0) Then
                        ' The dialog amount is taken from CartaoTextBox itself, formatted to two
                        ' decimals, rather than from dValor.
                        oCartao._dValor = objAUX.FormatDec(CartaoTextBox.Text, 2)
                        ' A _drCaixa row whose table has no COD_TERMINAL column sends terminal "0"
                        ' to the dialog.
                        If (_drCaixa.Table.Columns.IndexOf("COD_TERMINAL") >= 0) Then
                            oCartao._sTerminal = _drCaixa.Item("COD_TERMINAL")
                        Else
                            oCartao._sTerminal = "0"
                        End If
                        _sLog &= "- CHAMADA CARTAO" & vbCrLf
                        oCartao.ShowDialog(Me)
                        ' Nothing is recorded when the dialog returns no rows. For a first card
                        ' the dialog's table becomes _dtCartao; later cards append only the
                        ' dialog's first row, column by column, to the existing table.
                        If (oCartao._dtCartao.Rows.Count > 0) Then
                            If (_dtCartao.Rows.Count = 0) Then
                                _dtCartao = oCartao._dtCartao
                                _sLog &= "- UM CARTAO INFORMADO" & vbCrLf
                            Else
                                With oCartao._dtCartao.Rows(0)
                                    _dtCartao.Rows.Add(New Object() {.Item("COD_CARTAO"), .Item("DSC_CARTAO"), .Item("NRO_CARTAO"),
                                                                     .Item("QTD_PARCELA"), .Item("DTA_CARTAO"), .Item("NRO_AUTORIZA"),
                                                                     .Item("VLR_CARTAO"), .Item("VLR_DESCONTO"), .Item("NRO_DIAPRC"),
                                                                     .Item("IDE_TRANSACAO"), .Item("NRO_CGCPF"), .Item("NRO_NSU")})
                                End With
                                _sLog &= "- N's CARTOES INFORMADOS" & vbCrLf
                            End If
                            ' Each confirmed card gets its own Cartao payment row and is never
                            ' merged with an earlier one. The row takes COD_CARTAO, "A", NRO_NSU
                            ' and NRO_AUTORIZA from the dialog's first row, and a positive
                            ' dVlrTroco is added to its value as in the Dinheiro branch.
                            VerificaTroco(dValor, dVlrTroco)
                            If (dVlrTroco > 0) Then
                                dValor += dVlrTroco
                            End If
                            _dtPagamento.Rows.Add(New Object() {MeioPagamento.Cartao.GetHashCode,
                                                                            objAUX.FormatDec(dValor, ProPublicas.iCasasVlr), "Q",
                                                                            oCartao._dtCartao.Rows(0).Item("COD_CARTAO"), "A",
                                                                            objAUX.FormatDec(dVlrTroco, ProPublicas.iCasasVlr), String.Empty, String.Empty,
                                                                            oCartao._dtCartao.Rows(0).Item("NRO_NSU"), String.Empty, oCartao._dtCartao.Rows(0).Item("NRO_AUTORIZA")})

                            _sLog &= "- ADICIONOU PAGAMENTO" & vbCrLf
                        End If
                    ElseIf (_dtPagamento.Rows.Count > 0) Then
                        _sLog &= "- INFORMOU 0" & vbCrLf
                        ' Zero or less removes every Cartao row. The loop runs backwards so a
                        ' Remove never skips the row that moves into the freed index. _dtCartao is
                        ' emptied only if a row was actually removed.
                        For i = _dtPagamento.Rows.Count - 1 To 0 Step -1
                            If (_dtPagamento.Rows.Item(i).Item("COD_MEIO_PAGAMENTO") = FormPagamentoPix.MeioPagamento.Cartao) Then
                                _dtPagamento.Rows.Remove(_dtPagamento.Rows(i))
                                bAchou = True
                                _sLog &= "- REMOVEU PAGAMENTO" & vbCrLf
                            End If
                        Next
                        If (bAchou) Then
                            _dtCartao = New DataTable
                            _sLog &= "- LIMPOU CARTÕES" & vbCrLf
                        End If
                    End If
                    ' The card total is rebuilt from _dtCartao and goes only into the log.
                    If (_dtCartao.Rows.Count > 0) Then
                        dValor = 0
                        For i = 0 To _dtCartao.Rows.Count - 1
                            dValor += Convert.ToDecimal(_dtCartao.Rows(i).Item("VLR_CARTAO"))
                        Next
                        _sLog &= "- SOMA PGT " & CStr(dValor) & vbCrLf
                    End If
                    AtualizaCampo(sender, MeioPagamento.Cartao)
                    VerificaFocusDown(FormPagamentoPix.MeioPagamento.Cartao)
                Case "CARTAOONTEXTBOX"
                    Dim posPagto As Integer = 0, dValorCartao As Decimal, oParamet As clsVenderCartao,
                        oRetCart As clsRetornoComprovante = Nothing
                    _sLog &= "SELECIONOU TIPO DE PAGAMENTO TEF" & vbCrLf
                    ' posPagto is declared outside the loop, so after Exit For it still points at
                    ' the existing TEF row used further down. If nothing matches it ends one past
                    ' the last row, but bAchou then stays False and the index is not read.
                    If (_dtPagamento.Rows.Count > 0) Then
                        For posPagto = 0 To _dtPagamento.Rows.Count - 1
                            If (_dtPagamento.Rows(posPagto).Item("COD_MEIO_PAGAMENTO") = FormPagamentoPix.MeioPagamento.TEF) Then
                                If (dValor > 0) Then
                                    bAchou = True
                                Else
                                    ' A TEF row cannot be cleared. A zero entry only shows this
                                    ' warning, and since dValor is zero the rest of the branch
                                    ' records nothing, so the row stays.
                                    MessageBox.Show(Me, "Não é Possível Remover Valor(es) de" & vbCrLf & "Pagamento(s) ON-LINE, já Autorizado(s) !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                End If
                                Exit For
                            End If
                        Next
                    End If
                    If (dValor > 0) Then
                        dValorCartao = dValor
                        ' VerificaTroco works on a copy, so dValor is untouched. Any positive
                        ' dVlrTroco rejects the whole entry by setting dValor to zero.
                        VerificaTroco(dValorCartao, dVlrTroco)
                        If (dVlrTroco > 0) Then
                            dValor = 0
                            _sLog &= "- Nao aceita troco" & vbCrLf
                            MessageBox.Show(Me, "Venda em Cartão ON-LINE Não Permite TROCO !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    End If
                    If (dValor > 0) Then
                        bAutorizado = True
                        ' The pending-transaction check runs only until the first TEF return of
                        ' this checkout is stored, and never in atendimento. When VerTEFPendente
                        ' refuses, a timed alert is shown and bAutorizado stays False.
                        If ((FormCheckOut._lstTEFRET Is Nothing) AndAlso (Not _bAtendimento)) Then
                            bAutorizado = Administracao.FuncaoClass.VerTEFPendente(Me, _drCaixa.Item("COD_TERMINAL"), _drCaixa)
                            If (Not bAutorizado) Then
                                Auxiliar.IniciaShow(frmShow, "Transação(ões) TEF, Pendente(s) !", Me, 2000)
                            End If
                        End If
                        ' In atendimento no TEF call is made. bAutorizado stays True, dValor is
                        ' kept, and the row below is recorded with the typed amount.
                        If ((bAutorizado) AndAlso (Not _bAtendimento)) Then
                            FormCheckOut._oTEF = New clsTEF.clsTEF(Nothing)
                            oRetCart = New clsTEF.clsRetornoComprovante
                            oParamet = New clsTEF.clsVenderCartao

                            oParamet._dVlrTrn = dValor
                            ' The amount still to receive is _dFalta minus this transaction. For
                            ' example, 150 due with 100 on this card sends 50.
                            oParamet._dVlrAReceber = _dFalta - dValor
                            ' The linked document is the fiscal document number when one exists,
                            ' otherwise the sale number.
                            If (String.IsNullOrEmpty(_strPgto.sDocFiscal)) Then
                                oParamet._sDocFiscVinc = _strPgto.sNroVenda
                            Else
                                oParamet._sDocFiscVinc = _strPgto.sDocFiscal
                            End If
                            ProdutosTEF(oParamet)
                            oRetCart = FormCheckOut._oTEF.TEF_VenderCartao(_drCaixa.Item("COD_TERMINAL"), oParamet)

                            ' Only the result "000000" counts as approved. Any other result sets
                            ' dValor to zero, so no row is added and the return is not kept.
                            If (oRetCart._Resultado = "000000") Then
                                If (FormCheckOut._lstTEFRET Is Nothing) Then
                                    FormCheckOut._lstTEFRET = New List(Of clsTEF.clsRetornoComprovante)
                                End If
                                Dim drAdm As DataRow, sCodGerAnt As String
                                ' The administrator named in the TEF return goes through
                                ' FuncoesClass.CadastraAdministradora. When a row comes back, its
                                ' COD_BANCO becomes the row's fourth value and is copied into the
                                ' return. NRO_DIAPRC always replaces the return's period, while
                                ' IDE_TRANSACAO and NRO_CGCPF replace their fields only when not
                                ' blank.
                                drAdm = FuncoesClass.CadastraAdministradora(oRetCart._SistemaDescAdm, oRetCart._SistemaDebCredAdm, oRetCart._TEFCNPJCartaoOuAdministradora, 30, _sLog)
                                If (drAdm IsNot Nothing) Then
                                    sCodEcf = "A"
                                    sCodSisAdm = drAdm.Item("COD_BANCO").ToString.Trim
                                    oRetCart._SistemaCodigoAdm = sCodSisAdm
                                    sCodGerAnt = drAdm.Item("IDE_TRANSACAO").ToString.Trim
                                    If (sCodGerAnt <> String.Empty) Then oRetCart._SistemaDebCredAdm = sCodGerAnt
                                    oRetCart._SistemaNrPeriodo = drAdm.Item("NRO_DIAPRC")
                                    sCodGerAnt = drAdm.Item("NRO_CGCPF").ToString.Trim
                                    If (sCodGerAnt <> String.Empty) Then oRetCart._TEFCNPJCartaoOuAdministradora = sCodGerAnt
                                Else
                                    ' Without an administrator row the fourth value stays empty.
                                    ' The fifth value is "A" in either case.
                                    sCodSisAdm = String.Empty
                                    sCodEcf = "A"
                                End If
                                ' Approved returns are collected in FormCheckOut._lstTEFRET. Once
                                ' the list exists, later entries skip the pending check.
                                FormCheckOut._lstTEFRET.Add(oRetCart)
                            Else
                                dValor = 0
                                _sLog &= "- Erro na Transacao TEF" & vbCrLf
                            End If
                        Else
                            ' Outside atendimento, reaching this point means the pending check
                            ' refused, so nothing is recorded.
                            If (Not _bAtendimento) Then
                                dValor = 0
                                _sLog &= "- Erro na Transacao TEF (PENDENTE)" & vbCrLf
                            End If
                        End If
                    End If
                    If (dValor > 0) Then

                        If (bAchou) Then
                            _sLog &= "- ENCONTROU" & vbCrLf
                            ' Outside atendimento a new TEF row is always added, never merged. Its
                            ' stored value is the amount on the TEF return, and the accumulated
                            ' dValor is not used. In atendimento the earlier TEF row is replaced
                            ' by one holding the summed amount.
                            dValor += _dtPagamento.Rows(posPagto).Item("VLR_PAGAMENTO")
                            If (_bAtendimento) Then _dtPagamento.Rows.Remove(_dtPagamento.Rows(posPagto))
                        Else
                            _sLog &= "- ADICIONOU" & vbCrLf
                        End If
                        ' Outside atendimento the seventh to eleventh values come from _CdTef,
                        ' _TEFRedeAdquirente, _NSU, _TEFCodigoControle and _TEFCodigoAutorizacao
                        ' of the return. Nothing becomes an empty string before Trim. In
                        ' atendimento those slots and the two code slots keep their initial
                        ' values.
                        If (Not _bAtendimento) Then
                            _dtPagamento.Rows.Add(New Object() {MeioPagamento.TEF.GetHashCode,
                                                            objAUX.FormatDec(oRetCart._dVlrTrn, ProPublicas.iCasasVlr), "Q",
                                                            sCodSisAdm, sCodEcf, "0,00", oRetCart._CdTef, If(oRetCart._TEFRedeAdquirente, "").Trim,
                                                            If(oRetCart._NSU, "").Trim, If(oRetCart._TEFCodigoControle, "").Trim, If(oRetCart._TEFCodigoAutorizacao, "").Trim})
                        Else
                            _dtPagamento.Rows.Add(New Object() {MeioPagamento.TEF.GetHashCode,
                                                            objAUX.FormatDec(dValor, ProPublicas.iCasasVlr), "Q",
                                                            sCodSisAdm, sCodEcf, "0,00", String.Empty, String.Empty, String.Empty, String.Empty, String.Empty})
                        End If
                    End If
                    AtualizaCampo(sender, MeioPagamento.TEF)
                    VerificaFocusDown(MeioPagamento.TEF)
                Case "PRAZOTEXTBOX"
                    _sLog &= "SELECIONOU TIPO DE PAGAMENTO PRAZO" & vbCrLf
                    ' sCodMeioPgto starts as the Prazo code and may be replaced by a client-type
                    ' code below. AtualizaCampo receives it at the end of the branch.
                    sCodMeioPgto = MeioPagamento.Prazo
                    ' With item discounts on the sale, a _drVendedor row whose FLAG_DESCONTO_PRAZO
                    ' is "N" blocks the whole Prazo entry. No payment row is changed.
                    If ((_strPgto.bDescontoItem) AndAlso (_drVendedor.Item("FLAG_DESCONTO_PRAZO").ToString.Trim.ToUpper = "N")) Then
                        MessageBox.Show(Me, "Vendedor Sem Permissão Para Venda" & vbCrLf & "a Prazo, Com Desconto em Produtos !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        _sLog &= "- USUARIO NAO PERMITIDO" & vbCrLf
                    Else
                        If (_dtPagamento.Rows.Count > 0) Then
                            For cnt As Integer = _dtPagamento.Rows.Count - 1 To 0 Step -1
                                With _dtPagamento.Rows(cnt)
                                    ' Any earlier credit-type row is deleted so the new entry
                                    ' replaces it. All other rows are summed into
                                    ' dTotalRestante; the loop runs backwards so a deletion does
                                    ' not shift the rows still to be checked.
                                    If ((.Item("COD_MEIO_PAGAMENTO") = FormPagamentoPix.MeioPagamento.Crediario) OrElse
                                        (.Item("COD_MEIO_PAGAMENTO") = FormPagamentoPix.MeioPagamento.ContaCorrente) OrElse
                                        (.Item("COD_MEIO_PAGAMENTO") = FormPagamentoPix.MeioPagamento.Convenio)) Then
                                        _dtPagamento.Rows(cnt).Delete()
                                    Else
                                        dTotalRestante += objAUX.FormatDec(_dtPagamento.Rows(cnt).Item("VLR_PAGAMENTO"), 2)
                                        _sLog &= "- SOMA" & vbCrLf
                                    End If
                                End With
                            Next
                        End If
                        ' sModalidade keeps the client code from before the identification dialog.
                        ' After the dialog this shows whether a different client was chosen.
                        If (TorneRia.publica.oCliDataRow IsNot Nothing) Then
                            sModalidade = TorneRia.publica.oCliDataRow.Item("COD_CLIENTE")
                            If (TorneRia.publica.oCliDataRow.Item("DESCONTO") IsNot System.DBNull.Value) Then
                                dPerDesc = TorneRia.publica.oCliDataRow.Item("DESCONTO")
                            End If
                            bLimDesc = (TorneRia.publica.oCliDataRow.Item("COD_LIMITADOR_DESCONTO").ToString = "S")
                            _sLog &= "- PEGA INFORMAÇÕES" & vbCrLf
                        End If
                        If (dValor > 0) Then
                            ' The value is capped at the net total minus the other payments.
                            ' With net 100 and 30 in cash, typing 90 or 120 gives 70.
                            If (dValor > _strPgto.dLiquido) Then
                                dValor = _strPgto.dLiquido - dTotalRestante
                            Else
                                dVlrVenda = _strPgto.dLiquido - dTotalRestante
                                If (dValor > dVlrVenda) Then
                                    dValor = dVlrVenda
                                End If
                            End If
                            ' The capped value is written back into PrazoTextBox before the form
                            ' hides for the identification dialog.
                            PrazoTextBox.Text = objAUX.FormatDec(dValor, 2)
                            Me.Hide()
                            oClienteF9 = New Identificacao.rtCli001
                            ' The OnLine key in section Geral of Clien.ini under sWinDir picks the
                            ' connection. It is remote unless the key reads "N" or _sOnline is
                            ' "1"; otherwise it is local.
                            objINI.VarIni("Geral", "OnLine", sRetLinhas, sWinDir & "Clien.ini", "RW")
                            If ((sRetLinhas <> "N") AndAlso (_sOnline <> "1")) Then
                                oClienteF9._tpConexao = Auxiliares.Auxiliar.TipoConexao.Remoto
                                _sLog &= "- ONLINE" & vbCrLf
                            Else
                                oClienteF9._tpConexao = Auxiliares.Auxiliar.TipoConexao.Local
                                _sLog &= "- LOCAL" & vbCrLf
                            End If
                            ' Without a connection, the warning is shown and Sair is called, then
                            ' the method leaves. AtualizaRecebido and Confirma are not reached on
                            ' this path.
                            If (Not FuncoesClass.ConectarRemoto(oCommand, oClienteF9._tpConexao = Auxiliares.Auxiliar.TipoConexao.Remoto)) Then
                                MessageBox.Show(Me, "Conexão Com a Base Fechada .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                Sair()
                                _sLog &= "- SEM CONEXAO" & vbCrLf
                                Exit Sub
                            End If
                            oClienteF9._oDadosVda.valorVendaPRZ = dValor
                            oClienteF9._sCaixa = _drCaixa.Item("COD_USUARIO_SISTEMA").ToString
                            _sLog &= "- CHAMADA A PRAZO" & vbCrLf
                            ' The identification dialog receives the capped value and
                            ' COD_USUARIO_SISTEMA from _drCaixa. Its observation is kept in
                            ' FuncoesClass._sObservacaoAPrazo, and the form is shown again before
                            ' any further checks.
                            DirectCast(oClienteF9, Form).ShowDialog(Me)
                            FuncoesClass._sObservacaoAPrazo = RTrim(oClienteF9.txtObservacao)
                            Me.Show()
                            _sLog &= "- MOSTRA PAGAMENTO" & vbCrLf
                            ' If the dialog did not set _bF9 and a client is identified, that
                            ' client's blocked lines for this store are read from the local base.
                            ' A grid row matching a blocked COD_LINHA_PRODUTO in cell 63, with a
                            ' positive number in cell 14, shows a warning naming cell 3 and sets
                            ' _bF9, which skips the rest of the entry. Exit For leaves only the
                            ' inner loop, so one warning can appear for each matching grid row.
                            If ((Not oClienteF9._bF9) AndAlso (TorneRia.publica.oCliDataRow IsNot Nothing) AndAlso (FuncoesClass.ConectarLocal(oCommand))) Then
                                oCommand.CommandText = ComandoClass.SelectLinhaBloqueada(TorneRia.publica.oCliDataRow.Item("COD_CLIENTE"), ProPublicas.sCodLoja)
                                If (oADOSeven.GenericReadSql(dtTable, oCommand, "TB_LINHA_BLOQUEADA")) AndAlso (dtTable.Rows.Count > 0) Then
                                    For atu = 0 To _ProdutoDataGridView.Rows.Count - 1
                                        With _ProdutoDataGridView.Rows(atu)
                                            For i = 0 To dtTable.Rows.Count - 1
                                                If ((.Cells(63).Value = dtTable.Rows(i).Item("COD_LINHA_PRODUTO")) AndAlso
                                                    (objAUX.TestNumero(.Cells(14).Value)) AndAlso (.Cells(14).Value > 0)) Then
                                                    MessageBox.Show(Me, "Produto " & .Cells(3).Value & vbCrLf & "Com Linha Bloqueada Para Venda !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                                    oClienteF9._bF9 = True
                                                    Exit For
                                                End If
                                            Next
                                        End With
                                    Next
                                End If
                            End If
                            If ((Not oClienteF9._bF9) AndAlso (TorneRia.publica.oCliDataRow IsNot Nothing)) Then
                                With _strPgto
                                    ' Discounts are reviewed only when iTipoOpe is 3 and the
                                    ' identified client differs from the one before the dialog.
                                    ' For COD_LIMITADOR_DESCONTO "N", any discount triggers a
                                    ' recalculation, and "L" recalculates in both of its branches
                                    ' with only the message differing. For "S" it recalculates
                                    ' only on a Yes answer, and other codes leave bRecalc False.
                                    If ((.iTipoOpe = 3) AndAlso (sModalidade <> TorneRia.publica.oCliDataRow.Item("COD_CLIENTE"))) Then
                                        bRecalc = False
                                        sCodLimitador = TorneRia.publica.oCliDataRow.Item("COD_LIMITADOR_DESCONTO").ToString.Trim
                                        Select Case sCodLimitador
                                            Case "N"
                                                If (.dPerDesconto > 0) Then
                                                    bRecalc = True
                                                    MessageBox.Show(Me, "Cliente Identificado Não Permite Descontos, Recalculando !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                                End If
                                            Case "L"
                                                If ((TorneRia.publica.oCliDataRow.Item("DESCONTO") IsNot System.DBNull.Value) AndAlso
                                                    (.dPerDesconto > TorneRia.publica.oCliDataRow.Item("DESCONTO"))) Then
                                                    bRecalc = True
                                                    MessageBox.Show(Me, "Cliente Identificado Desconto Limitado " & TorneRia.publica.oCliDataRow.Item("DESCONTO") & "%, Recalculando !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                                Else
                                                    MessageBox.Show(Me, "Desconto do Cliente de " &
                                                                    objAUX.FormatDec(TorneRia.publica.oCliDataRow.Item("DESCONTO"), 2) &
                                                                    "% Supera Informado," & vbCrLf &
                                                                    "Os Valores Serão Recalculados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                                    bRecalc = True
                                                End If
                                            Case "S"
                                                ' "S" asks only when the client has a DESCONTO value
                                                ' that differs from the current percentage. The
                                                ' wording depends on whether any discount was given.
                                                If ((TorneRia.publica.oCliDataRow.Item("DESCONTO") IsNot System.DBNull.Value) AndAlso
                                                    (.dPerDesconto <> TorneRia.publica.oCliDataRow.Item("DESCONTO"))) Then
                                                    If (.dPerDesconto = 0) Then
                                                        If (MessageBox.Show(Me, "Cliente Identificado, Recalcula Valores Sobre Descontos " & objAUX.FormatDec(TorneRia.publica.oCliDataRow.Item("DESCONTO"), 2) & "% ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes) Then
                                                            bRecalc = True
                                                        End If
                                                    Else 'Descontos Diferentes
                                                        If (MessageBox.Show(Me, "Desconto de " & objAUX.FormatDec(.dPerDesconto, 2) & "% " & vbCrLf &
                                                                            "Difere do Cadastro de Clientes de " & objAUX.FormatDec(TorneRia.publica.oCliDataRow.Item("DESCONTO"), 2) & "% !" & vbCrLf &
                                                                            "Recalcula Valores Sobre " & objAUX.FormatDec(TorneRia.publica.oCliDataRow.Item("DESCONTO"), 2) & "% ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes) Then
                                                            bRecalc = True
                                                        End If
                                                    End If
                                                End If
                                        End Select
                                        ' The recalculation first uses dVlrTroco as scratch. It
                                        ' sums cell 27 times cell 14 over grid rows whose cell 7
                                        ' is not "C", then becomes _strPgto.dVlrDesconto minus
                                        ' that sum.
                                        If (bRecalc) Then
                                            _bRecal = True
                                            dVlrTroco = 0
                                            For i = 0 To _ProdutoDataGridView.RowCount - 1
                                                With _ProdutoDataGridView.Rows(i)
                                                    If ((.Cells(7).Value <> "C")) Then
                                                        dVlrTroco += (.Cells(27).Value * .Cells(14).Value)
                                                    End If
                                                End With
                                            Next
                                            dVlrTroco = .dVlrDesconto - dVlrTroco
                                            ' dDescFin holds _dDescEcf from before
                                            ' CalculaDesconto. A positive _dArred is taken out of
                                            ' dDescFin and added to both dValor and RecebidoLabel,
                                            ' so _dArred 0.05 on a dValor of 70 gives 70.05.
                                            dDescFin = _dDescEcf
                                            If (_dArred > 0) Then
                                                dDescFin -= _dArred
                                                dValor += _dArred
                                                RecebidoLabel.Text = objAUX.FormatDec(CStr(Convert.ToDecimal(RecebidoLabel.Text) + _dArred), 2)
                                            End If
                                            ' CalculaDesconto recomputes the discounts from
                                            ' _dDescEcf, and AtualizaCampo refreshes the Prazo box
                                            ' before _dFalta is compared.
                                            CalculaDesconto(_dDescEcf)
                                            AtualizaCampo(sender, sCodMeioPgto)

                                            ' If more is owed than the Prazo value, e.g. _dFalta
                                            ' 80 against dValor 70, the box gets 80 selected and
                                            ' the method leaves with the flag cleared. No row is
                                            ' added, and the new amount is confirmed in a later
                                            ' pass.
                                            If ((_dFalta - dValor) > 0) Then
                                                PrazoTextBox.Text = objAUX.FormatDec(_dFalta, 2)
                                                PrazoTextBox.SelectAll()
                                                bValidandoPagamento = False
                                                Exit Sub
                                            Else
                                                ' When more is received than the net total,
                                                ' dVlrTroco becomes an amount to take off dValor. If
                                                ' net plus _dDescEcf differs from the received
                                                ' total, dVlrDesconto cancels out: a grid sum of 4
                                                ' and _dDescEcf of 2 give 10−4−(2+10)=−6, made 6
                                                ' below. Otherwise the amount is _dDescEcf alone.
                                                If ((CType(RecebidoLabel.Text, Double) > Convert.ToDouble(.dLiquido))) Then
                                                    If ((.dLiquido + _dDescEcf) <> Convert.ToDecimal(RecebidoLabel.Text)) Then
                                                        dVlrTroco = (dVlrTroco - (_dDescEcf + .dVlrDesconto))
                                                    Else
                                                        dVlrTroco = _dDescEcf
                                                    End If
                                                    If (dVlrTroco < 0) Then dVlrTroco = -dVlrTroco
                                                    ' dVlrDescFinal is also taken off, but only when
                                                    ' dDescFin is zero, _bEcf is False and the net total
                                                    ' differs from dValor minus the current dVlrTroco.
                                                    If ((dDescFin = 0) AndAlso (.dVlrDescFinal > 0) AndAlso (Not _bEcf) AndAlso (.dLiquido <> (dValor - dVlrTroco))) Then
                                                        dVlrTroco -= .dVlrDescFinal
                                                    End If
                                                    dValor -= dVlrTroco
                                                    ' A Prazo value pushed below zero is not recorded:
                                                    ' bAutorizado becomes False, dValor becomes 0 and
                                                    ' InicializaTela resets the screen.
                                                    If (dValor < 0) Then
                                                        bAutorizado = False
                                                        dValor = 0
                                                        InicializaTela()
                                                    End If
                                                End If
                                            End If
                                            ' The value saved in dDescFin is added back to
                                            ' _dDescEcf. RecebidoLabel is reset to the net total
                                            ' plus _strPgto.dTroco.
                                            If (dDescFin > 0) Then _dDescEcf += dDescFin
                                            RecebidoLabel.Text = objAUX.FormatDec(_strPgto.dLiquido + _strPgto.dTroco, 2)
                                        End If
                                    End If
                                    ' VerificaFaturamento runs for any identified client with a
                                    ' positive PERCT_FATURA, whether or not a recalculation
                                    ' happened.
                                    If ((TorneRia.publica.oCliDataRow.Item("PERCT_FATURA") IsNot System.DBNull.Value) AndAlso
                                        (TorneRia.publica.oCliDataRow.Item("PERCT_FATURA") > 0)) Then
                                        VerificaFaturamento(dValor, _strPgto.dLiquido, TorneRia.publica.oCliDataRow.Item("PERCT_FATURA"))
                                    End If
                                End With
                                ' The client type sets the method code and the authorization.
                                ' ContaCorrente and Convenio are recorded with "A", and Crediario
                                ' with iTipoOpe 1 is recorded with "D" at once. Other Crediario
                                ' cases need FormCrediario to return either a FaturaCrediario with
                                ' entries in ListaFaturas or a _drCred row, and any other type
                                ' leaves bAutorizado False.
                                Select Case TorneRia.publica.oCliDataRow.Item("COD_TIPO_CLIENTE")
                                    Case FormPagamentoPix.TipoCliente.ContaCorrente
                                        sCodMeioPgto = MeioPagamento.ContaCorrente.GetHashCode
                                        sCodEcf = "A"
                                        bAutorizado = True
                                    Case FormPagamentoPix.TipoCliente.Convenio
                                        sCodMeioPgto = MeioPagamento.Convenio.GetHashCode
                                        sCodEcf = "A"
                                        bAutorizado = True
                                    Case FormPagamentoPix.TipoCliente.Crediario
                                        sCodMeioPgto = MeioPagamento.Crediario.GetHashCode
                                        If (_strPgto.iTipoOpe = 1) Then
                                            sCodEcf = "D"
                                            bAutorizado = True
                                        Else
                                            ' _drCrediario and oFatura are cleared before the
                                            ' dialog opens, so afterwards they hold only what this
                                            ' dialog returned.
                                            _drCrediario = Nothing
                                            oFatura = Nothing
                                            Me.Hide()
                                            sCodEcf = "Q"
                                            oCrediario = New FormCrediario
                                            oCrediario._drCliente = TorneRia.publica.oCliDataRow
                                            oCrediario._dVlrVenda = dValor
                                            oCrediario.bAtendimento = _bAtendimento
                                            oCrediario.ShowDialog(Me)
                                            If ((oCrediario.oFatura IsNot Nothing) AndAlso (oCrediario.oFatura.ListaFaturas IsNot Nothing) AndAlso (oCrediario.oFatura.ListaFaturas.Any)) Then
                                                oFatura = New FaturaCrediario
                                                oFatura = oCrediario.oFatura.Clone
                                                bAutorizado = True
                                            Else
                                                If (oCrediario._drCred IsNot Nothing) Then
                                                    _drCrediario = oCrediario._drCred : bAutorizado = True
                                                End If
                                                ' _dtCred is replaced only when the dialog left rows
                                                ' in it, so an empty result keeps the earlier table.
                                                If (oCrediario._dtCred.Rows.Count > 0) Then _dtCred = oCrediario._dtCred
                                            End If
                                        End If
                                End Select
                                If ((bAutorizado) AndAlso (dValor > 0)) Then
                                    ' In this row the one-letter slot takes sCodEcf ("A", "D" or
                                    ' "Q"), where the other branches always write "Q".
                                    _dtPagamento.Rows.Add(New Object() {sCodMeioPgto, objAUX.FormatDec(dValor, ProPublicas.iCasasVlr), sCodEcf,
                                                                    String.Empty, String.Empty, "0,00",
                                                                    String.Empty, String.Empty, String.Empty, String.Empty, String.Empty})
                                End If
                            End If
                        Else
                            ' A zero Prazo entry adds nothing, and the credit-type rows were
                            ' already deleted above. The client type only picks the code for
                            ' AtualizaCampo, with ContaCorrente for any type not listed; with no
                            ' client identified, the Prazo code stays.
                            If (TorneRia.publica.oCliDataRow IsNot Nothing) Then
                                Select Case TorneRia.publica.oCliDataRow.Item("COD_TIPO_CLIENTE")
                                    Case FormPagamentoPix.TipoCliente.Convenio
                                        sCodMeioPgto = MeioPagamento.Convenio.GetHashCode
                                    Case FormPagamentoPix.TipoCliente.Crediario
                                        sCodMeioPgto = MeioPagamento.Crediario.GetHashCode
                                    Case Else
                                        sCodMeioPgto = MeioPagamento.ContaCorrente.GetHashCode
                                End Select
                            End If
                        End If
                    End If
                    If (Not bAutorizado) Then dValor = 0
                    AtualizaCampo(sender, sCodMeioPgto)
                    VerificaFocusDown(MeioPagamento.Prazo)
                Case "OUTROSTEXTBOX"
                    _sLog &= "SELECIONOU TIPO DE PAGAMENTO OUTROS" & vbCrLf
                    If (_dtPagamento.Rows.Count > 0) Then
                        For cnt As Integer = 0 To _dtPagamento.Rows.Count - 1
                            ' Outros follows the Dinheiro rules without VerificaTroco. The first
                            ' Outros row is summed into or removed, and a new row carries "0,00"
                            ' in the sixth value.
                            If (_dtPagamento.Rows(cnt).Item("COD_MEIO_PAGAMENTO") = FormPagamentoPix.MeioPagamento.Outros) Then
                                If (dValor > 0) Then
                                    dValor += _dtPagamento.Rows(cnt).Item("VLR_PAGAMENTO")
                                    _dtPagamento.Rows(cnt).Item("VLR_PAGAMENTO") = dValor
                                    bAchou = True
                                Else
                                    _dtPagamento.Rows.Remove(_dtPagamento.Rows(cnt))
                                End If
                                Exit For
                            End If
                        Next
                    End If
                    If (Not bAchou) Then
                        If (dValor > 0) Then
                            _dtPagamento.Rows.Add(New Object() {MeioPagamento.Outros.GetHashCode,
                                                                objAUX.FormatDec(dValor, ProPublicas.iCasasVlr), "Q",
                                                                String.Empty, String.Empty, "0,00",
                                                                String.Empty, String.Empty, String.Empty, String.Empty, String.Empty})
                        End If
                    End If
                    AtualizaCampo(sender, MeioPagamento.Outros)
                    VerificaFocusDown(FormPagamentoPix.MeioPagamento.Outros)
                Case "PIXTEXTBOX"
                    _sLog &= "SELECIONOU TIPO DE PAGAMENTO PIX" & vbCrLf
                    If (_dtPagamento.Rows.Count > 0) Then
                        For cnt As Integer = 0 To _dtPagamento.Rows.Count - 1
                            ' The first PIX row is summed into when the entry is positive and
                            ' removed when it is zero or less, as in the Dinheiro branch.
                            If (_dtPagamento.Rows(cnt).Item("COD_MEIO_PAGAMENTO") = FormPagamentoPix.MeioPagamento.PIX) Then
                                If (dValor > 0) Then
                                    dValor += _dtPagamento.Rows(cnt).Item("VLR_PAGAMENTO")
                                    _dtPagamento.Rows(cnt).Item("VLR_PAGAMENTO") = dValor
                                    bAchou = True
                                    _sLog &= "- SOMOU" & vbCrLf
                                Else
                                    _sLog &= "- REMOVEU" & vbCrLf
                                    _dtPagamento.Rows.Remove(_dtPagamento.Rows(cnt))
                                End If
                                Exit For
                            End If
                        Next
                    End If
                    If (Not bAchou) Then
                        If (dValor > 0) Then
                            VerificaTroco(dValor, dVlrTroco)
                            ' Outside atendimento, a new PIX row needs PixPayLoad to accept the
                            ' amount, passed as text before dVlrTroco is added. When it refuses,
                            ' no row is added even though VerificaTroco has already run.
                            If (_bAtendimento OrElse PixPayLoad(dValor.ToString)) Then
                                If (dVlrTroco > 0) Then
                                    dValor += dVlrTroco
                                End If
                                _dtPagamento.Rows.Add(New Object() {MeioPagamento.PIX.GetHashCode,
                                                                objAUX.FormatDec(dValor, ProPublicas.iCasasVlr), "Q",
                                                                String.Empty, String.Empty, objAUX.FormatDec(dVlrTroco, ProPublicas.iCasasVlr),
                                                                String.Empty, String.Empty, String.Empty, String.Empty, String.Empty})
                                _sLog &= "- ADICIONOU FORMA DE PAGAMENTO" & vbCrLf
                            End If
                        End If
                    End If
                    AtualizaCampo(sender, MeioPagamento.PIX)
                    VerificaFocusDown(FormPagamentoPix.MeioPagamento.PIX)
            End Select
            _sLog &= "---------------------------------------" & vbCrLf
            ' Only a pass that gets through its branch reaches this point. The received total is
            ' rebuilt from _dtPagamento and Confirma runs before the flag is released.
            AtualizaRecebido(_dtPagamento)
            Confirma()
            bValidandoPagamento = False
        Catch ex As Exception
            ' Any exception ends the step with a message. The flag is cleared so the next entry
            ' is still processed.
            bValidandoPagamento = False
            MessageBox.Show(Me, ex.Message, "Erro ValidarPagamento", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The Finally block runs on every exit, including the early ones. It closes the
            ' pending-TEF alert and, when _bDebug is set, writes the whole _sLog through
            ' FuncoesClass.GravaDebug.
            FechaShowAndNull(frmShow)
            If (_bDebug) Then FuncoesClass.GravaDebug(_sLog)
        End Try
    End Sub
#End Region
End Class
