' Cancels a recorded sale from the checkout form. When the sale is not found and the call is not
' forced, it switches the form into return ("D") mode by opening a new quote instead.
' Cancel_Devolucao finds the sale, then checks that its series or terminal matches this caixa. It
' checks the user's permission, with an optional authorization prompt, asks for confirmation, and
' builds one SQL batch from StringCancel plus any Brinde text. _bEcf and COD_IMPRESSORA_FISCAL
' pick the fiscal path (coupon, nota, SAT, NFCe or homologation); except for homologation, the
' batch runs only after that fiscal step succeeds. Form fields such as _drCaixa, _oComandoLocal,
' _strOrcamento, _sVenda and _oMsg carry state between this method and the form's other members.
Imports System.Data.SqlClient
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Almevik
Imports Almevik.ClassEstrutura
Imports Almevik.ProPublicas
Imports ClassNota
Imports ClassSAT
Imports Conexao
Imports ImpressoraFiscal
Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

    'variaveis Globais

    Private Sub Cancel_Devolucao(sNroVda As String, Optional bForca As Boolean = False)

        ' dtRet is replaced several times: by the date lookup, then by the full sale query, and at
        ' the return-mode step by an empty table. The bForca branch near the end tests whatever it
        ' holds at that point.
        Dim dtRet As DataTable = New DataTable
        Dim bCancelado As Boolean = False
        ' Set as soon as the sale is found, whether or not the cancel later succeeds. It sends the
        ' method to FinalizaOrc/EncerraTelaCheck and keeps it out of return mode.
        Dim bMsgCancelado As Boolean = False
        Dim sAux As String = New String("")
        Dim sTpImpFiscal As String = New String("")
        ' sMsgAux is a trail of the steps reached so far. It is only shown when an exception is
        ' rethrown, so the error text tells how far the cancel got.
        Dim sMsgAux As String = New String("")
        Dim sTpImpressora As String = New String("")
        Dim sNroSerieECF As String = New String("")
        Dim sMilhagem As String = New String("")
        Dim sBrinde As String = New String("")
        Dim sMsg As String = String.Empty
        Dim bAux As Boolean
        ' Set to True when the nota selection dialog already supplied the sale, so the first
        ' lookup query is skipped.
        Dim bTemVenda As Boolean

        Try

            bTemVenda = False
            sAux = ""

            ' The fiscal printer code is read once here. "N" selects the selection dialog and the
            ' series check below.
            sTpImpFiscal = _drCaixa.Item("COD_IMPRESSORA_FISCAL").ToString.Trim.ToUpper

            ' With bForca, the selection dialog and the empty-number check are both skipped, and
            ' the method goes straight to the lookup.
            If bForca = False Then

                If sTpImpFiscal = "N" Then
                    sMsgAux = "Seleciona Venda NFe" & vbCrLf
                    ' On success the chosen number is shown in NroVendaTextBox, and sAux is then
                    ' used as the sale date for the second query.
                    If Nota.CancelarVendaSelecao(Me, sNroVda, sAux) Then
                        NroVendaTextBox.Text = sNroVda
                        NroVendaTextBox.Refresh()
                        bTemVenda = True
                    End If
                    ' The trail is reset so that it restarts at "Seleciona Venda" for every
                    ' caller.
                    sMsgAux = ""
                End If

                ' With no number to look up, focus goes back to the number box and the method
                ' returns. The Finally block still runs.
                If sNroVda.Trim = "" Then
                    NroVendaTextBox.Select()
                    NroVendaTextBox.Focus()
                    Exit Sub
                End If

            End If

            sMsgAux = "Seleciona Venda" & vbCrLf

            If bTemVenda = False Then

                ' This first query is only needed to obtain the sale's date and time, which
                ' SelectVendaByVenda takes as a key together with the number.
                _oComandoLocal.CommandText = ComandoClass.SelectVendaC(sCodLoja, sNroVda)
                ' Both conditions must hold: the read must succeed and return at least one row. A
                ' successful read with zero rows counts as not found.
                bTemVenda = _oAdo.GenericReadSql(dtRet, _oComandoLocal, "TB_VENDAS", Nothing, True) AndAlso dtRet.Rows.Count > 0

                If bTemVenda Then
                    ' The date is formatted with DToST(…, False), the same form used later for
                    ' @DTAHRAVENDA.
                    sAux = objDATA.DToST(CDate(dtRet.Rows(0).Item("dta_hra_venda")), False)
                End If

            End If

            If bTemVenda Then

                ' Not _bEcf is passed to the full query, so the selection depends on whether this
                ' terminal uses the coupon printer.
                _oComandoLocal.CommandText = ComandoClass.SelectVendaByVenda(sCodLoja, Not _bEcf, sNroVda, True, sAux)

                ' A fresh table keeps rows from the first query out of the result of this one.
                dtRet = New DataTable
                bTemVenda = _oAdo.GenericReadSql(dtRet, _oComandoLocal, "TB_VENDAS", Nothing, True) AndAlso dtRet.Rows.Count > 0

            End If

            If bTemVenda Then

                ' From here on, the method ends by closing the checkout screen rather than
                ' entering return mode, even if the cancel fails.
                bMsgCancelado = True

                sMsgAux = sMsgAux & "Venda Encontrada" & vbCrLf

                If sTpImpFiscal = "N" Then

                    ' Both series are padded to three digits with zeros before comparing. For
                    ' example, "1" and "001" both become "001" and match. A mismatch only warns,
                    ' but bAux stays False and stops the cancel.
                    bAux = _drCaixa.Item("nro_serie").ToString.Trim.PadLeft(3, CChar("0")) =
                           dtRet.Rows(0).Item("nro_serie1").ToString.Trim.PadLeft(3, CChar("0"))

                    If bAux = False Then
                        MessageBox.Show(Me, "NFe Emitida com Série " & dtRet.Rows(0).Item("nro_serie1").ToString.Trim.PadLeft(3, CChar("0")) &
                                        ", Difere da " & vbCrLf & "Série " & _drCaixa.Item("nro_serie").ToString.Trim.PadLeft(3, CChar("0")) &
                                        " deste Terminal." & vbCrLf & " Verifique ! ", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If

                Else

                    ' Terminals without the "N" code must be the same terminal that made the sale.
                    ' Otherwise the user is warned and the cancel stops.
                    bAux = _drCaixa.Item("COD_TERMINAL").ToString.Trim = dtRet.Rows(0).Item("COD_TERMINAL").ToString.Trim

                    If bAux = False Then
                        MessageBox.Show(Me, "Venda Realizada no Terminal " & dtRet.Rows(0).Item("COD_TERMINAL").ToString.Trim & ", Verifique !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If

                End If

                If bAux Then

                    ' The caixa user is checked for function 341. If refused, answering Yes (the
                    ' default is No) asks FuncoesClass.Autoriza for the same function, and its
                    ' result decides whether to continue.
                    bAux = Permissao.Autoriza_Modulo_Funcao(341, CStr(_drCaixa.Item("COD_USUARIO_SISTEMA")), sCodLoja, _oComandoLocal.Connection, False, "",
                                                            False)

                    If bAux = False Then
                        sMsgAux = sMsgAux & "Não Autorizado" & vbCrLf
                        If MessageBox.Show(Me, "Usuário Não Autorizado a Efetuar Cancelamento ." & vbCrLf & "Autoriza?", "Atenção",
                                           MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                            bAux = FuncoesClass.Autoriza(341, True, _oComandoLocal, NroVendaTextBox.Text.Trim, _drCaixa.Item("COD_USUARIO_SISTEMA").ToString.Trim, Nothing,
                                                         "", Nothing, False, False)
                        End If
                    End If

                End If

                ' bAux is True here only when the series or terminal check and the permission
                ' check have both passed.
                If bAux Then

                    sMsgAux = sMsgAux & "Autorizado" & vbCrLf

                    ' Cancellation proceeds when STS_ORCAMENTO is not "C", or when STS_VENDA is
                    ' "Q". Otherwise FuncoesClass.Mensagem reports the current status.
                    If Trim(CStr(dtRet.Rows(0).Item("STS_ORCAMENTO"))) <> "C" OrElse dtRet.Rows(0).Item("STS_VENDA").ToString.Trim = "Q" Then

                        NroVendaTextBox.Enabled = False
                        ' _sVenda must be "C" before AtualizarVendasClassCancelamento and
                        ' PreencheF3 run, and it is passed to Brinde below.
                        _sVenda = "C"
                        AtualizarVendasClassCancelamento(dtRet.Rows(0))

                        sMsgAux = sMsgAux & "PreencheF3" & vbCrLf

                        ' Because of AndAlso, the confirmation dialog appears only after
                        ' PreencheF3 returns True. The default button is Yes.
                        If PreencheF3(dtRet.Rows(0), False, True) AndAlso
                           MessageBox.Show(Me, "Confirma Cancelamento ?", "Atenção",
                                           MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then

                            sMsgAux = sMsgAux & "Confirmado Cancelamento" & vbCrLf

                            ' sAux is rebuilt from the full sale row. The same value feeds
                            ' StringCancel, @DTAHRAVENDA and, on success, _strVenda.
                            sAux = _oData.DToST(CDate(dtRet.Rows(0).Item("DTA_HRA_VENDA")), False)

                            ' Mileage is only considered when _bMesmoBco is set. A consumer's flag
                            ' takes precedence over a client's; an empty flag defaults to "N", and
                            ' only "S" produces Brinde SQL.
                            If _bMesmoBco Then

                                If Not dtRet.Rows(0).Item("COD_CONSUMIDOR").ToString = String.Empty Then
                                    sMilhagem = dtRet.Rows(0).Item("MILHAGEM_CONSUMIDOR").ToString.ToUpper
                                ElseIf Not dtRet.Rows(0).Item("COD_CLIENTE").ToString = String.Empty Then
                                    sMilhagem = dtRet.Rows(0).Item("MILHAGEM_CLIENTE").ToString.ToUpper
                                End If

                                If sMilhagem = String.Empty Then
                                    sMilhagem = "N"
                                End If

                                If sMilhagem = "S" Then
                                    With dtRet.Rows(0)
                                        ' The Brinde text is appended to the cancel SQL at the
                                        ' next step, so both are executed by the same
                                        ' GenericExecSqlNonQuery call.
                                        sBrinde = ComandoClass.Brinde(.Item("COD_CLIENTE").ToString, .Item("COD_CONSUMIDOR").ToString, CDec(.Item("VLR_VENDA").ToString), .Item("NRO_VENDA").ToString, .Item("DTA_HRA_VENDA").ToString, .Item("COD_LOJA").ToString, _sVenda)
                                    End With

                                End If

                            End If

                            _oComandoLocal.CommandText = StringCancel(sNroVda, sAux) & sBrinde

                            With _oComandoLocal.Parameters
                                ' The parameters are cleared first because _oComandoLocal is
                                ' shared with other form members and may still carry earlier
                                ' parameters.
                                .Clear()
                                .AddWithValue("@CODLOJA", CObj(sCodLoja))
                                .AddWithValue("@NROVENDA", dtRet.Rows(0).Item("NRO_VENDA"))
                                .AddWithValue("@DTAHRAVENDA", sAux)
                                .AddWithValue("@NROORCAMENTO", dtRet.Rows(0).Item("NRO_ORCAMENTO"))
                                .AddWithValue("@DTAORCAMENTO", _oData.DToST(CDate(dtRet.Rows(0).Item("DTA_ORCAMENTO")), False))
                            End With

                            ' An empty command skips every fiscal step, and the error message
                            ' after this block is shown.
                            If _oComandoLocal.CommandText <> String.Empty Then

                                ' The alert stays open during the fiscal and database steps. It is
                                ' closed after them and again in Finally.
                                _oMsg = New Auxiliares.FrmShowAlert
                                _oMsg.lblMSG.Text = "Efetuando Cancelamento"
                                _oMsg.Show(Me)
                                _oMsg.lblMSG.Refresh()
                                _oMsg.Refresh()

                                sMsgAux = sMsgAux & "Efetuando Cancelamento" & vbCrLf

                                ' _bEcf selects the coupon printer path. Otherwise the path is
                                ' chosen by the printer code.
                                If _bEcf Then

                                    sMsgAux = sMsgAux & "Impressora Fiscal" & vbCrLf

                                    'Cancelamento Impressora Fiscal
                                    Fiscal._sbErro.Clear()

                                    ' The error buffer is cleared so that only an error raised by
                                    ' COO is tested below.
                                    Fiscal._sbErro.Clear()
                                    sNroSerieECF = Fiscal.COO(sTpImpFiscal, CStr(_drCaixa.Item("COD_TERMINAL")))

                                    ' Only the printer's latest coupon may be cancelled. Both
                                    ' numbers are padded to six digits, e.g. "123" becomes
                                    ' "000123", before comparing.
                                    If Fiscal._sbErro.ToString <> String.Empty Then
                                        MessageBox.Show(Me, Fiscal._sbErro.ToString, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    ElseIf objSTR.PadL(sNroSerieECF, 6, CChar("0")) <> objSTR.PadL(Trim(dtRet.Rows(0).Item("COO").ToString), 6, CChar("0")) Then
                                        MessageBox.Show(Me, "Venda Informada Não é o Último Cupom Emitido ." & vbCrLf & "Cancelamento Não Permitido !", "Atenção",
                                                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    ElseIf CancelaCupom(sTpImpFiscal, CStr(dtRet.Rows(0).Item("NRO_VENDA")), _oData.DToST(CDate(dtRet.Rows(0).Item("DTA_HRA_VENDA")), False), CDec(dtRet.Rows(0).Item("VLR_VENDA"))) Then

                                        ' The database batch runs only after the printer cancel
                                        ' returned True. A failed PBM cancel only warns and does
                                        ' not undo the recorded cancellation.
                                        If _oAdo.GenericExecSqlNonQuery(_oComandoLocal, False, False, True, True) Then
                                            bCancelado = True
                                            If Not CancelaPBM(Trim(dtRet.Rows(0).Item("COO").ToString)) Then
                                                MessageBox.Show(Me, "Não Foi Possível Cancelar PBM !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                            End If

                                        Else
                                            MessageBox.Show(Me, "Não Foi Possível Gravar Cancelamento !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                        End If

                                    Else
                                        MessageBox.Show(Me, "Não Foi Possível Cancelar Cupom !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    End If

                                Else

                                    Select Case _drCaixa.Item("COD_IMPRESSORA_FISCAL").ToString.ToUpper()

                                        Case "N"

                                            ' GravaNota is called with "C" and the sale's nota
                                            ' key, number, series and model. The SQL runs only if
                                            ' it returns True; its message in sMsg appears in the
                                            ' final error text.
                                            sMsgAux = sMsgAux & "Nota" & vbCrLf

                                            'Cancelamento Nota
                                            If GravaNota(sMsg, _oComandoLocal, String.Empty, "C", Nothing, 0, Trim(dtRet.Rows(0).Item("IDE_NOTA").ToString),
                                                         Trim(dtRet.Rows(0).Item("NRO_NOTA").ToString), Trim(dtRet.Rows(0).Item("NRO_SERIE").ToString),
                                                         Trim(dtRet.Rows(0).Item("NRO_MODELO").ToString), Nothing) Then

                                                If _oAdo.GenericExecSqlNonQuery(_oComandoLocal, False, False, True, True) Then
                                                    bCancelado = True

                                                Else
                                                    MessageBox.Show(Me, "Não Foi Possível Gravar Cancelamento !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                                                End If
                                            Else
                                                MessageBox.Show(Me, "Não Foi Possível Gravar Nota !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                                            End If

                                        ' _strVenda is rebuilt here. FLG_TIPO_TERMINAL "S" then
                                        ' takes the SAT route, and any other value takes the NFCe
                                        ' route.
                                        Case "0"
                                            'Sat

                                            _strVenda = New TB_VENDAS

                                            With dtRet.Rows(0)

                                                _strVenda.sDTA_HRA_VENDA = _oData.DToST(CDate(.Item("DTA_HRA_VENDA").ToString.Trim), False)
                                                _strVenda.sNRO_VENDA = .Item("NRO_VENDA").ToString.Trim

                                                ' The value comes from oVendas totals only when both
                                                ' objects exist. Otherwise dVLR_VENDA keeps the
                                                ' default of the new TB_VENDAS.
                                                If Not oVendas Is Nothing _
                                                   AndAlso Not oVendas.Totais Is Nothing Then
                                                    _strVenda.dVLR_VENDA = oVendas.Totais.ValorVendaBruto
                                                End If

                                                If _drCaixa.Item("FLG_TIPO_TERMINAL").ToString.Trim.ToUpper = "S" Then

                                                    sMsgAux = sMsgAux & "Sat" & vbCrLf

                                                    ' The key, CNPJ and control number are placed in
                                                    ' _strCfec before GravaSat. Its sNrNum is later the
                                                    ' reference passed to CancelaPBM.
                                                    _strCfec = New SAT.RetornoSat
                                                    _strCfec.sChAcesso = .Item("KEY_ACESSO").ToString.Trim
                                                    _strCfec.sCdCnpjCpf = .Item("NRO_CNPJ").ToString.Trim
                                                    _strCfec.sNrNum = .Item("NRO_CONTROLE").ToString.Trim

                                                    If GravaSat(sMsg, True, Nothing, "", 0D) Then

                                                        If _oAdo.GenericExecSqlNonQuery(_oComandoLocal, False, False, True, True) Then
                                                            bCancelado = True
                                                            If Not CancelaPBM(_strCfec.sNrNum) Then
                                                                MessageBox.Show(Me, "Não Foi Possível Cancelar PBM !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                                            End If
                                                        Else
                                                            MessageBox.Show(Me, "Não Foi Possível Gravar Cancelamento !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                                        End If

                                                    Else
                                                        MessageBox.Show(Me, "Não Foi Possível Gravar SAT !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                                    End If

                                                Else
                                                    sMsgAux = sMsgAux & "Nfce" & vbCrLf

                                                    ' _strNfce is filled with key, number, protocol,
                                                    ' model and series from the sale row before
                                                    ' GravaNfce runs.
                                                    _strNfce = New DadosNfcE

                                                    'Cancelamento Nfce
                                                    _strNfce.sChaveAcesso = .Item("KEY_ACESSO").ToString.Trim
                                                    _strNfce.sNumNfce = .Item("NRO_CONTROLE").ToString.Trim
                                                    _strNfce.sProtocolo = .Item("NRO_PROTOCOLO").ToString.Trim
                                                    _strNfce.sNumModelo = .Item("NRO_MODELO").ToString.Trim
                                                    _strNfce.sNumSerie = .Item("NRO_SERIE").ToString.Trim

                                                    If GravaNfce(sMsg, True, Nothing, False) Then

                                                        ' This execution passes False, False for the last
                                                        ' two flags, while the other paths pass True, True.
                                                        If _oAdo.GenericExecSqlNonQuery(_oComandoLocal, False, False, False, False) Then
                                                            bCancelado = True
                                                            If Not CancelaPBM(_strNfce.sNumNfce) Then
                                                                MessageBox.Show(Me, "Não Foi Possível Cancelar PBM !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                                            End If
                                                        Else
                                                            MessageBox.Show(Me, "Não Foi Possível Gravar Cancelamento !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                                        End If

                                                    Else
                                                        MessageBox.Show(Me, "Não foi Possível Gravar NFCe !" & vbCrLf & sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                                    End If

                                                    ' Only the NFCe path shows a success message here.
                                                    ' Printing is offered only when not forced and an
                                                    ' access key exists. Print errors are swallowed, so
                                                    ' a completed cancel never turns into an exception.
                                                    If bCancelado AndAlso bForca = False Then
                                                        If _strNfce.sChaveAcesso <> String.Empty Then
                                                            If MessageBox.Show(Me, "Venda Cancelada com Sucesso !" & vbCrLf & "Imprimir Cupom de Cancelamento ?",
                                                                               "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                                                                               MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                                                                Try
                                                                    CupomGerencialNfce("C", 0D, "", 0)
                                                                Catch ex As Exception

                                                                End Try

                                                            End If
                                                        Else
                                                            MessageBox.Show(Me, "Venda Cancelada com Sucesso !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                        End If
                                                    ElseIf bCancelado Then
                                                        MessageBox.Show(Me, "Venda Cancelada com Sucesso !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                    End If

                                                End If

                                            End With


                                        ' The homologation code skips any fiscal document and only
                                        ' executes the SQL batch.
                                        Case "M" 'Homologação

                                            sMsgAux = sMsgAux & "Homol" & vbCrLf

                                            bCancelado = _oAdo.GenericExecSqlNonQuery(_oComandoLocal, False, False, True, True)

                                            If Not bCancelado Then
                                                MessageBox.Show(Me, "Não Foi Possível Gravar Cancelamento !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                            End If

                                    End Select

                                End If

                                FechaShow(_oMsg)

                            End If


                            ' This covers both an empty command and any failed path. sMsg adds
                            ' whatever the Grava* call reported.
                            If _oComandoLocal.CommandText = String.Empty OrElse Not bCancelado Then
                                MessageBox.Show(Me, "Erro ao Cancelar Venda " & sNroVda & " ." & vbCrLf & sMsg, "Atenção",
                                                MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End If

                        End If

                        ' On failure, the quote status is restored and _sVenda takes that status.
                        ' On success, _strVenda is refilled with the number, date and value, and
                        ' Fidelidade is called with the payment method and "C".
                        If bCancelado = False Then
                            sMsgAux = sMsgAux & "Volta Orcamento" & vbCrLf
                            FuncoesClass.VoltaStsOrcamento(_strOrcamento, True, _sComanda)
                            _sVenda = _strOrcamento.sSTS_ORCAMENTO
                        Else
                            _strVenda = New TB_VENDAS
                            _strVenda.sNRO_VENDA = sNroVda
                            _strVenda.sDTA_HRA_VENDA = sAux
                            _strVenda.dVLR_VENDA = CDec(dtRet.Rows(0).Item("VLR_VENDA"))

                            Fidelidade(dtRet.Rows(0).Item("COD_MEIO_PAGAMENTO").ToString, "C")
                        End If

                    Else
                        FuncoesClass.Mensagem(Trim(CStr(dtRet.Rows(0).Item("STS_ORCAMENTO"))), sNroVda, True)
                    End If

                End If

            End If

            ' Return mode starts only for a normal call in which the sale was not found.
            If bForca = False AndAlso bMsgCancelado = False Then

                Me.Text = "Check-Out - DEVOLUÇÃO - " & FuncoesClass._sVersao

                dtRet = New DataTable
                Dim bEnc As Boolean = False

                If _drCaixa.Item("FLG_TIPO_TERMINAL").ToString.Trim.ToUpper = "S" OrElse
                   _drCaixa.Item("FLG_TIPO_TERMINAL").ToString.Trim.ToUpper = "F" Then
                    bEnc = True
                End If

                bAux = True

                If bAux Then

                    ' _sVenda "D" must be set before StatusCamposF6 and AtivaCampos, and it is
                    ' also passed to InsertOrcamento.
                    _sVenda = "D"
                    StatusCamposF6()
                    AtivaCampos(True)

                    ' The printer code goes to InsertOrcamento only when both _bPaf and _bEcf are
                    ' set. Otherwise an empty string is sent.
                    If _bPaf AndAlso _bEcf Then
                        sTpImpressora = _drCaixa.Item("COD_IMPRESSORA_FISCAL").ToString
                    End If

                    ' A new quote is opened with the typed number, the date label and the seller,
                    ' then marked "U". If InsertOrcamento fails, _bFecha is set and Sair closes
                    ' the form.
                    If FuncoesClass.InsertOrcamento(Trim(NroVendaTextBox.Text), _oData.CToST(DataLabel.Text), _drVendedor.Item("COD_USUARIO_SISTEMA").ToString.Trim,
                                       _sVenda, _oComandoLocal, _strOrcamento, sTpImpressora, True) Then
                        FuncoesClass.AlteraStsOrcamento("U", _strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sDTA_ORCAMENTO, False, _sComanda, True, sUser)
                    Else
                        _bFecha = True
                        Sair()
                    End If

                Else
                    bMsgCancelado = True
                End If

            End If

            ' Whenever the sale was found, the quote is finalized and the checkout screen closed,
            ' whatever the cancel outcome.
            If bMsgCancelado Then
                FinalizaOrc(False)
                EncerraTelaCheck(True)
            ElseIf bForca Then

                ' Reached only when bForca is True and the sale was not found. Any rows still in
                ' dtRet supply the sale data; otherwise CancelaCupom gets empty number and date
                ' and zero value.
                If dtRet.Rows.Count > 0 Then
                    CancelaCupom(sTpImpFiscal, CStr(dtRet.Rows(0).Item("NRO_VENDA")), _oData.DToST(CDate(dtRet.Rows(0).Item("DTA_HRA_VENDA")), False),
                                 CDec(dtRet.Rows(0).Item("VLR_VENDA")))
                Else
                    CancelaCupom(_drCaixa.Item("COD_IMPRESSORA_FISCAL").ToString.ToUpper(), String.Empty, String.Empty, CDec(0))
                End If

                FinalizaOrc(False)
                EncerraTelaCheck(True)

            End If

        Catch ex As Exception

            ' The exception is rethrown with the step trail prepended. Only the original message
            ' is kept, not the exception itself.
            If sMsgAux <> String.Empty Then
                Throw New Exception("Erro Cancel_Devolucao" & vbCrLf & sMsgAux & vbCrLf & ex.Message)
            Else
                Throw New Exception("Erro Cancel_Devolucao" & vbCrLf & ex.Message)
            End If


        Finally
            ' Runs on every exit, including the early Exit Sub and exceptions, so the alert is
            ' closed even when the earlier close was never reached.
            FechaShow(_oMsg)
        End Try

    End Sub

End Class
