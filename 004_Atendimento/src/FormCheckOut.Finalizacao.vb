' Holds the closing steps of a checkout sale on this form: checking a product against the card's
' allowed quantities, sending loyalty data, running the final payment confirmation, printing TEF
' receipts and closing the budget. Finaliza is the entry point. It guards against re-entry, sets
' _bCpvVinculado to True and then calls ConfirmaPagamento. FinalizarTEF later narrows that same
' flag before printing the TEF text. Fidelidade either writes a quoted CSV line to _sPathFidel or
' calls the Integracao.ClassFranchisingBrasil service, and when that call fails it saves the card
' reply to a file in the same folder. FinalizaOrc clears _strOrcamento, _strItensOrc and
' _strPbmAut only when the status update succeeds.
Imports System.IO
Imports ImpressoraFiscal
Imports ImpressoraFiscal.Fiscal

Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

#Region "Declaração"



    'TEF
    'TEF

#End Region

    ''' <summary>
    ''' Returns True only when the quantity being entered, plus what the grid already holds for this
    ''' product, stays within the sum of QTD_PEDIDO over every _dtICartao row with the same code.
    ''' Example: card rows of 2 and 3 give 5; with 2 already in the grid, entering 3 gives 5 and
    ''' passes, while entering 4 gives 6 and fails. An empty or missing card table, or no matching
    ''' row, leaves the result False.
    ''' </summary>
    Private Function ExisteProdCartao(sCodProd As String, dQtdEnt As Decimal) As Boolean
        Dim drProdCart As DataRow()
        Dim dQtdPed As Decimal
        Dim dTotQtdCart As Decimal

        Try
            ExisteProdCartao = False
            If _dtICartao IsNot Nothing AndAlso _dtICartao.Rows.Count > 0 Then

                ' Every returned row has the same COD_PRODUTO, so row 0 can stand for the code in
                ' the grid loop below.
                drProdCart = _dtICartao.Select("COD_PRODUTO = '" & sCodProd & "'")

                If ProdutoDataGridView.RowCount > 0 AndAlso drProdCart.Count > 0 Then
                    dQtdPed = 0
                    If drProdCart.Count > 0 Then
                        ' Sums QTD_PEDIDO over each grid line with this code, so several lines of
                        ' the same product count together.
                        For ii As Integer = 0 To ProdutoDataGridView.RowCount - 1
                            With ProdutoDataGridView.Rows(ii)
                                If .Cells("COD_PRODUTO").Value = drProdCart(0).Item("COD_PRODUTO").ToString Then
                                    dQtdPed += .Cells("QTD_PEDIDO").Value
                                End If
                            End With
                        Next

                        For i As Integer = 0 To drProdCart.Count - 1
                            dTotQtdCart += drProdCart(i)("QTD_PEDIDO")
                        Next

                        If (dQtdPed + dQtdEnt) <= dTotQtdCart Then
                            Return True
                        Else
                            Return False
                        End If

                    End If
                Else
                    ' Reached when the grid is empty or nothing matched. dQtdPed is still 0 here,
                    ' so only the entered quantity is checked against the card total. With no
                    ' matching rows the function falls through and returns False.
                    If drProdCart.Count > 0 Then
                        For i As Integer = 0 To drProdCart.Count - 1
                            dTotQtdCart += drProdCart(i)("QTD_PEDIDO")
                        Next
                        If (dQtdPed + dQtdEnt) <= dTotQtdCart Then
                            Return True
                        Else
                            Return False
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ' Any failure is rethrown with a label and a line break in front of the original
            ' message.
            Throw New Exception("VerificaProdCartao" & vbNewLine & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Sends loyalty data for the current sale or return, and _sFidel chooses the channel: 2 writes
    ''' a file and 3 calls the franchising service, while any other value does nothing and returns
    ''' False. For channel 3, sTipo empty or "Q" means a sale and anything else means a return. The
    ''' result is True only when the file was written or the service call reported success.
    ''' </summary>
    Private Function Fidelidade(sPagamento As String, sTipo As String) As Boolean

        Dim stwCSV As StreamWriter = Nothing
        Dim sbDados As New System.Text.StringBuilder                                                                        'Dados de saída
        Dim sbRetCartao As New Text.StringBuilder
        Dim sbRetFidel As New Text.StringBuilder
        Dim sCaminho As String = New String("")                                                                             'Caminho
        Dim sDtNasc As String = New String("")
        Dim sMsgEmail As String = New String("")
        Dim sAux As String = New String("")
        Dim oCmd As New Conexao.GenericCommand
        Dim dt As New DataTable

        Dim strVenda As New Integracao.ClassFranchisingBrasil.DadosVenda
        Dim strDevolucao As New Integracao.ClassFranchisingBrasil.DadosDevolucao
        Dim strProduto As New Integracao.ClassFranchisingBrasil.Produto
        Dim strComunicacao As New Integracao.ClassFranchisingBrasil.Comunicacao

        Try
            Fidelidade = False

            'Email Cliente
            If TorneRia.Publica.oCliDataRow IsNot Nothing Then
                ' The contact lookup runs on the local connection and keeps NOME_CONTATO from the
                ' first row, which later fills the email field on both channels. No client row, no
                ' rows or a blank name all leave it empty.
                oCmd.Connection = _oComandoLocal.Connection
                oCmd.CommandText = Almevik.StringConexao.Contato(TorneRia.Publica.oCliDataRow("COD_CLIENTE").ToString)

                If _oAdo.GenericReadSql(dt, oCmd, "Email") AndAlso dt.Rows.Count > 0 Then
                    If dt.Rows(0).Item("NOME_CONTATO").ToString.Trim <> String.Empty Then
                        sMsgEmail = dt.Rows(0).Item("NOME_CONTATO").ToString.Trim
                    End If
                Else
                    sMsgEmail = ""
                End If
            End If
            'Email Cliente

            Select Case _sFidel
                Case 2
                    'NFCE
                    With _strVenda
                        ' The file name is V plus the sale number with a .BRP extension. The line
                        ' is written only if a dependent or client row exists, and the dependent
                        ' row wins when both are set.
                        sCaminho = "V" & .sNRO_VENDA & ".BRP"

                        If TorneRia.Publica.oDepDataRow IsNot Nothing Then

                            If TorneRia.Publica.oDepDataRow("DTA_GENERICA").ToString <> String.Empty Then
                                sDtNasc = _oData.DToC(TorneRia.Publica.oDepDataRow("DTA_GENERICA"))
                            End If
                            If TorneRia.Publica.oDepDataRow("OBSERVACAO").ToString <> String.Empty Then
                                sAux = TorneRia.Publica.oDepDataRow("OBSERVACAO").ToString
                                ' OBSERVACAO is cut to its first 15 characters, so a 20-character
                                ' note keeps only characters 1 to 15.
                                If sAux.Length > 15 Then sAux = Mid(sAux, 1, 15)
                            End If

                            ' Fifteen comma-separated fields, each wrapped in double quotes. The
                            ' time field takes 8 characters starting at index 9 of sDTA_HRA_VENDA,
                            ' so that string must be at least 17 characters long or Substring
                            ' throws into the Catch below. The value swaps a comma for a dot, so
                            ' 12,50 becomes 12.50.
                            sbDados.AppendLine("""" & .sNRO_VENDA & """,""" & TorneRia.Publica.oDepDataRow("COD_DEPENDENTE").ToString &
                                               """,""" & _sCodFidel & """,""" & TorneRia.Publica.oDepDataRow("CPF").ToString &
                                               """,""" & sAux & """,""" & TorneRia.Publica.oDepDataRow("NOME_CONSUMIDOR").ToString &
                                               """,""" & TorneRia.Publica.oDepDataRow("NRO_CELULAR").ToString & """,""" & sMsgEmail &
                                               """,""" & sDtNasc & """,""" & TorneRia.Publica.oDepDataRow("FLAG_SEXO").ToString &
                                               """,""" & .sCOO.ToString & """,""" & _oData.SToC(.sDTA_HRA_VENDA) &
                                               """,""" & .sDTA_HRA_VENDA.Substring(9, 8) & """,""" & .dVLR_VENDA.ToString.Replace(",", ".") &
                                               """,""" & sPagamento & """")
                        ElseIf TorneRia.Publica.oCliDataRow IsNot Nothing Then

                            If TorneRia.Publica.oCliDataRow("DTA_NASCIMENTO").ToString <> String.Empty Then
                                sDtNasc = _oData.DToC(TorneRia.Publica.oCliDataRow("DTA_NASCIMENTO"))
                            End If
                            If TorneRia.Publica.oCliDataRow("COD_EXTERNO").ToString <> String.Empty Then
                                ' For a client, the external code takes the place of the
                                ' dependent's note and is cut to 15 characters the same way.
                                sAux = TorneRia.Publica.oCliDataRow("COD_EXTERNO")
                                If sAux.Length > 15 Then sAux = Mid(sAux, 1, 15)
                            End If

                            sbDados.AppendLine("""" & .sNRO_VENDA & """,""" & TorneRia.Publica.oCliDataRow("COD_CLIENTE").ToString &
                                               """,""" & _sCodFidel & """,""" & TorneRia.Publica.oCliDataRow("CNPJ_CPF").ToString &
                                               """,""" & sAux & """,""" & TorneRia.Publica.oCliDataRow("NOME_FANTASIA").ToString &
                                               """,""" & TorneRia.Publica.oCliDataRow("NRO_CELULAR").ToString & """,""" & sMsgEmail &
                                               """,""" & sDtNasc & """,""" & TorneRia.Publica.oCliDataRow("FLAG_SEXO").ToString &
                                               """,""" & .sCOO.ToString & """,""" & _oData.SToC(.sDTA_HRA_VENDA) &
                                               """,""" & .sDTA_HRA_VENDA.Substring(9, 8) & """,""" & .dVLR_VENDA.ToString.Replace(",", ".") &
                                               """,""" & sPagamento & """")
                        End If

                        If sbDados.ToString <> String.Empty Then
                            If Not Directory.Exists(_sPathFidel) Then
                                Directory.CreateDirectory(_sPathFidel)
                            End If
                            ' FileMode.Create replaces any earlier file for the same sale number.
                            stwCSV = New StreamWriter(New FileStream(_sPathFidel & sCaminho, FileMode.Create))
                            stwCSV.WriteLine(sbDados.ToString)
                            stwCSV.Close()
                            Fidelidade = True
                        End If
                    End With
                Case 3
                    'BRF
                    Call Auxiliares.Auxiliar.FechaShow(_oMsg)
                    ' The alert stays on screen during the service call, and the Refresh calls
                    ' repaint its label before the call below blocks.
                    _oMsg = New Auxiliares.FrmShowAlert
                    _oMsg.lblMSG.Text = "Enviando Dados Fidelidade!"
                    _oMsg.Show(Me)
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()

                    ' When the payment text holds a semicolon after its first character, RetString
                    ' with index 1 picks one field of it. A text that starts with a semicolon has
                    ' IndexOf 0 and is kept whole.
                    If sPagamento.IndexOf(";") > 0 Then
                        sPagamento = Auxiliares.Publicas.objSTR.RetString(sPagamento, ";", 1)
                    End If

                    If sTipo = String.Empty OrElse sTipo = "Q" Then

                        With strVenda
                            ' The sale sent to the service is keyed by the budget number, while
                            ' the return branch below uses the sale number.
                            .sNroVenda = _strVenda.sNRO_ORCAMENTO
                            .sDtaVenda = _strVenda.sDTA_HRA_VENDA
                            .sTipoPagto = sPagamento
                            .dValor = _strVenda.dVLR_VENDA
                            .sCupom = _strFidel.sCupom


                            .strComunicacao.sApi = _strFidel.sUrl
                            .strComunicacao.sBandeira = _strFidel.sBandeira

                            ' strComunicacao keeps the endpoint and brand so VerificaPendFidel can
                            ' reuse them after the call.
                            strComunicacao = .strComunicacao

                            With .strVendedor

                                ' A seller row sends COD_USUARIO_SISTEMA as both code and
                                ' description. Without one, the seller box text is sent as the
                                ' code and the description is left blank.
                                If _drVendedor IsNot Nothing Then
                                    .sCodVen = _drVendedor("COD_USUARIO_SISTEMA")
                                    .sDscVen = _drVendedor("COD_USUARIO_SISTEMA")
                                Else
                                    .sCodVen = VendedorTextBox.Text
                                    .sDscVen = ""
                                End If
                            End With

                            If TorneRia.Publica.oCliDataRow IsNot Nothing Then
                                With .strCli
                                    .scpf = TorneRia.Publica.oCliDataRow("CNPJ_CPF").ToString.Replace(".", "")
                                    ' The loyalty flag is 1 when the client has an external code,
                                    ' which is also sent as the card number, and 0 otherwise.
                                    If TorneRia.Publica.oCliDataRow("COD_EXTERNO").ToString <> String.Empty Then
                                        .ifidelidade = 1
                                    Else
                                        .ifidelidade = 0
                                    End If
                                    .scartao = TorneRia.Publica.oCliDataRow("COD_EXTERNO").ToString
                                    .snome = TorneRia.Publica.oCliDataRow("NOME_FANTASIA").ToString

                                    ' The birth date is set only when the field is not null,
                                    ' because DToS receives the raw field value.
                                    If TorneRia.Publica.oCliDataRow("DTA_NASCIMENTO") IsNot DBNull.Value Then
                                        .snascimento = _oData.DToS(TorneRia.Publica.oCliDataRow("DTA_NASCIMENTO"))
                                    End If

                                    .ssex = TorneRia.Publica.oCliDataRow("FLAG_SEXO").ToString
                                    .semail = sMsgEmail
                                    .sendereco = TorneRia.Publica.oCliDataRow("NOME_LOGRADOURO").ToString
                                    .inumero = TorneRia.Publica.oCliDataRow("NRO_IMOVEL").ToString
                                    .sbairro = TorneRia.Publica.oCliDataRow("BAIRRO").ToString
                                    .scep = TorneRia.Publica.oCliDataRow("NRO_CEP").ToString.Replace("-", "")
                                    .scidade = TorneRia.Publica.oCliDataRow("MUNICIPIO").ToString
                                    .sestado = TorneRia.Publica.oCliDataRow("UF").ToString
                                    .sddd = TorneRia.Publica.oCliDataRow("NRO_DDD").ToString
                                    .scelular = TorneRia.Publica.oCliDataRow("NRO_CELULAR").ToString
                                End With

                            End If

                            .lsProd = New List(Of Integracao.ClassFranchisingBrasil.Produto)

                            ' Each grid row whose column 2 is not "C" becomes a product. Column 2
                            ' is also sent as the EAN, and columns 14, 11, 12 and 30 give the
                            ' quantity, cost, base value and final value.
                            For i As Integer = 0 To ProdutoDataGridView.RowCount - 1

                                strProduto = New Integracao.ClassFranchisingBrasil.Produto

                                If ProdutoDataGridView.Rows(i).Cells(2).Value <> "C" Then

                                    With ProdutoDataGridView.Rows(i)

                                        strProduto.sean = .Cells(2).Value
                                        strProduto.sproduto = .Cells(3).Value
                                        strProduto.iquantidade = .Cells(14).Value
                                        strProduto.dvalor_custo = .Cells(11).Value
                                        strProduto.dvalor_base = .Cells(12).Value
                                        strProduto.dvalor_final = .Cells(30).Value
                                        strProduto.sfim_tratamento = "0000-00-00"

                                    End With

                                    .lsProd.Add(strProduto)
                                End If

                            Next

                            ' Venda fills sbRetCartao and sbRetFidel with reply text. The loyalty
                            ' text is printed only on success with coupon flag S, and the card
                            ' text is saved only on failure.
                            Fidelidade = Integracao.ClassFranchisingBrasil.Venda(strVenda, sbRetCartao, sbRetFidel)

                            If Fidelidade AndAlso strVenda.sCupom = "S" AndAlso sbRetFidel.ToString.Trim <> String.Empty Then
                                ' The receipt goes to the ECF when _bEcf is set. Otherwise it
                                ' prints only when the fiscal printer code is "0": to SAT when
                                ' FLG_TIPO_TERMINAL is S, and to NFCe in every other case.
                                If _bEcf Then
                                    Dim strDadosCupom As New ImpressoraFiscal.Fiscal.DadosCupom
                                    CupomGerencialEcf(String.Empty, strDadosCupom, 0, sbRetFidel.ToString, 0)
                                Else
                                    If _drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper = "0" Then
                                        If _drCaixa("FLG_TIPO_TERMINAL").ToString.Trim.ToUpper = "S" Then
                                            CupomGerencialSat(String.Empty, 0, sbRetFidel.ToString, 0)
                                        Else
                                            CupomGerencialNfce(String.Empty, 0, sbRetFidel.ToString, 0)
                                        End If

                                    End If
                                End If
                            ElseIf Not Fidelidade AndAlso sbRetCartao.ToString.Trim <> String.Empty Then
                                If Not Directory.Exists(_sPathFidel) Then
                                    Directory.CreateDirectory(_sPathFidel)
                                End If
                                ' The failure file name is VDA plus the sale number, with ConvData
                                ' of the sale date as the extension, so a later failed send for
                                ' the same sale and date overwrites the earlier file.
                                sCaminho = "VDA" & _strVenda.sNRO_VENDA & "." & _oData.ConvData(_strVenda.sDTA_HRA_VENDA, "T"c)
                                stwCSV = New StreamWriter(New FileStream(_sPathFidel & sCaminho, FileMode.Create))
                                stwCSV.WriteLine(sbRetCartao.ToString)
                                stwCSV.Close()
                            End If
                        End With
                    Else

                        With strDevolucao
                            ' Returns are keyed by sale number, and the whole sale value is sent
                            ' as the returned value.
                            .sNroVenda = _strVenda.sNRO_VENDA
                            .sDtaVenda = _strVenda.sDTA_HRA_VENDA
                            .sTipoPagto = sPagamento
                            .dValor = _strVenda.dVLR_VENDA
                            .dVlrDevol = _strVenda.dVLR_VENDA

                            .strComunicacao.sApi = _strFidel.sUrl
                            .strComunicacao.sBandeira = _strFidel.sBandeira

                            strComunicacao = .strComunicacao

                            .lsProd = New List(Of Integracao.ClassFranchisingBrasil.Produto)

                            For i As Integer = 0 To ProdutoDataGridView.RowCount - 1

                                strProduto = New Integracao.ClassFranchisingBrasil.Produto

                                ' The same "C" skip applies as for sales, but only the EAN and
                                ' quantity are sent.
                                If ProdutoDataGridView.Rows(i).Cells(2).Value <> "C" Then
                                    With ProdutoDataGridView.Rows(i)

                                        strProduto.sean = .Cells(2).Value
                                        strProduto.iquantidade = .Cells(14).Value

                                    End With

                                    .lsProd.Add(strProduto)
                                End If

                            Next

                            ' Devolucao returns no loyalty text, so nothing is printed for a
                            ' return. On failure, any card text is saved under DEV plus the sale
                            ' number.
                            Fidelidade = Integracao.ClassFranchisingBrasil.Devolucao(strDevolucao, sbRetCartao)

                            If Not Fidelidade AndAlso sbRetCartao.ToString.Trim <> String.Empty Then
                                If Not Directory.Exists(_sPathFidel) Then
                                    Directory.CreateDirectory(_sPathFidel)
                                End If
                                sCaminho = "DEV" & _strVenda.sNRO_VENDA & "." & _oData.ConvData(_strVenda.sDTA_HRA_VENDA, "T"c)
                                stwCSV = New StreamWriter(New FileStream(_sPathFidel & sCaminho, FileMode.Create))
                                stwCSV.WriteLine(sbRetCartao.ToString)
                                stwCSV.Close()
                            End If
                        End With

                    End If

                    _oMsg.lblMSG.Text = "Verificando Pendência Fidelidade!"
                    _oMsg.Refresh()
                    _oMsg.lblMSG.Refresh()
                    ' Pending loyalty sends are checked only after a successful call, using the
                    ' endpoint copied into strComunicacao.
                    If Fidelidade Then
                        Call VerificaPendFidel(strComunicacao)
                    End If

                    Call Auxiliares.Auxiliar.FechaShow(_oMsg)
            End Select

        Catch ex As Exception
            ' Errors are shown here and not rethrown. The function returns whatever Fidelidade
            ' held when the fault occurred, so a fault after a successful Venda still returns
            ' True. For channel 3 with card text, the same VDA or DEV file is written as on a
            ' normal failure.
            MessageBox.Show(Me, ex.Message, "Erro Fidelidade", MessageBoxButtons.OK, MessageBoxIcon.Error)
            If _sFidel = 3 AndAlso sbRetCartao.ToString.Trim <> String.Empty Then
                If Not Directory.Exists(_sPathFidel) Then
                    Directory.CreateDirectory(_sPathFidel)
                End If
                If sTipo = String.Empty OrElse sTipo = "Q" Then
                    sCaminho = "VDA" & _strVenda.sNRO_VENDA & "." & _oData.ConvData(_strVenda.sDTA_HRA_VENDA, "T"c)
                Else
                    sCaminho = "DEV" & _strVenda.sNRO_VENDA & "." & _oData.ConvData(_strVenda.sDTA_HRA_VENDA, "T"c)
                End If

                stwCSV = New StreamWriter(New FileStream(_sPathFidel & sCaminho, FileMode.Create))
                stwCSV.WriteLine(sbRetCartao.ToString)
                stwCSV.Close()
            End If
        Finally
            ' Closing the writer here also covers a fault between opening and closing it, and the
            ' alert is closed on every path.
            If stwCSV IsNot Nothing Then
                stwCSV.Close()
            End If
            Call Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try
    End Function
    ''' <summary>
    ''' Runs the closing of the sale for dTotal. bFinaliza guards it, so a second call while one is
    ''' active returns at once, and each later exit path resets the flag.
    ''' </summary>
    Private Sub Finaliza(dTotal As Decimal)
        Dim bCancBobina As Boolean

        Try
            If bFinaliza Then
                Exit Sub
            End If

            bFinaliza = True
            ' _bCpvVinculado starts True for each finish, and FinalizarTEF keeps it True only when
            ' a TEF payment with a description exists.
            _bCpvVinculado = True

            ' When a maximum cashier discount is set and there is no trade-in value, the first
            ' call stops to enable the discount box unless the PBM value covers the whole total.
            ' The next call finds the box enabled and goes on. Example: a total of 50 with a PBM
            ' of 0 or 30 stops, while a PBM of 50 continues.
            If _drCaixa("PER_DESCONTO_MAXIMO") > 0 AndAlso _strOrcamento.dVLR_TROCA = 0 Then
                If Not VlrDescCxTextBox.Enabled Then
                    If _strPbmAut.dVlrPbm = 0 OrElse _strPbmAut.dVlrPbm < dTotal Then
                        VlrDescCxTextBox.Enabled = True
                        VlrDescCxTextBox.Select()
                        VlrDescCxTextBox.SelectAll()
                        bFinaliza = False
                        Exit Sub
                    End If
                End If
            End If

            ' The grid is backed up only once, so a refused payment can restore the lines as they
            ' were before this finish.
            If _dgvBkp.Rows.Count = 0 Then
                Call FuncoesClass.Backup(_dgvBkp, ProdutoDataGridView)
            End If

            ' A zero or negative total is raised to 0.01. For example, a total of -2 is shown as
            ' 0.01 and, on a settlement, also set as the payment value.
            If dTotal <= 0 Then
                dTotal = 0.01D
            End If

            With LiquidoLabel
                .Text = Auxiliares.Publicas.objAUX.FormatDec(dTotal, 2, True)
            End With
            If _sVenda = sQuitacao Then
                TorneRia.Publicas.oTitulo.valorPgt = dTotal
            End If

            ' When the payment is not confirmed, the grid is restored from the backup. A PBM code
            ' "T" without a cancelled roll closes the screen with True; any other case closes it
            ' with False and restarts it.
            If Not ConfirmaPagamento(bCancBobina) Then
                If _dgvBkp.Rows.Count > 0 Then
                    Call FuncoesClass.VoltaInfoProdutos(_dgvBkp, ProdutoDataGridView, True)
                End If

                If _strPbmAut.sCodPbm IsNot Nothing AndAlso _strPbmAut.sCodPbm = "T" AndAlso Not bCancBobina Then
                    EncerraTelaCheck(True)
                Else
                    EncerraTelaCheck(False)
                    IniciaTelaCheck(False, False)
                End If
            End If
            bFinaliza = False
        Catch ex As Exception
            bFinaliza = False
            Throw New Exception("Finaliza - " & vbNewLine & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Ends a TEF sale attempt and shows sMsg as an error when it is not empty. A confirmed TEF
    ''' always gets a message pointing to the administrative function for cancelling it.
    ''' </summary>
    Private Sub Fim_TEF_VDA(sMsg As String, sTitulo As String, bRefazFP As Boolean, bTEFCNF As Boolean)
        If sMsg <> "" Then
            MessageBox.Show(Me, sMsg, sTitulo, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        If bRefazFP AndAlso Not bTEFCNF Then
            ' This check runs only when payments must be redone and TEF was not confirmed. A False
            ' from VerTEFPendente shows the pending alert, and a True clears _lstTEFRET.
            If Not Administracao.FuncaoClass.VerTEFPendente(Me, _drCaixa("COD_TERMINAL"), _drCaixa) Then
                Call Auxiliares.Auxiliar.IniciaShow(_oMsg, "Transação(ões) TEF, Pendente(s). Verifique !", Me, 2000, False)
            Else
                _lstTEFRET = Nothing
            End If
        End If
        If bTEFCNF Then
            MessageBox.Show(Me, "TEF(s) Já Confirmado(s)." & Chr(13) & "Utilize Função Administrativa Para Cancelar a(s) Transação(ões)", sTitulo, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
    ''' <summary>
    ''' Updates the status of the loaded budget with _sVenda and returns the result of that update.
    ''' With no budget number loaded, it returns True at once.
    ''' </summary>
    Private Function FinalizaOrc(Optional bAbandona As Boolean = False) As Boolean

        Try
            FinalizaOrc = False

            If _strOrcamento.sNRO_ORCAMENTO IsNot Nothing Then

                ' On abandon, a company whose FLG_ORCAMENTO is N gets status X instead of the
                ' current sale type.
                If bAbandona Then
                    If Auxiliares.Publicas.drEmpresa("FLG_ORCAMENTO").ToString.ToUpper = "N" Then
                        _sVenda = "X"
                    End If
                End If

                FinalizaOrc = FuncoesClass.AlteraStsOrcamento(_sVenda, _strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sDTA_ORCAMENTO, _bF6, _sComanda, True, Almevik.ProPublicas.sUser)

                ' An abandoned sale with an ECF and an open COO has its coupon cancelled if the
                ' printer reports it as not closed. PBM is checked on every abandon, whether or
                ' not the status update succeeded.
                If bAbandona AndAlso _bEcf AndAlso _strEstFiscal.sCoo IsNot Nothing AndAlso _strEstFiscal.sCoo <> String.Empty Then
                    If Not CupomFechado(_drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper) Then
                        Call CancelaCupom(_drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper, _strVenda.sNRO_VENDA, _strVenda.sDTA_HRA_VENDA, Convert.ToDecimal(_strVenda.dVLR_VENDA))
                    End If
                End If

                If bAbandona Then
                    VerificaPbm(True)
                End If

                ' The budget, its items and the PBM authorization are cleared only after a
                ' successful update, so a failed update leaves them loaded.
                If FinalizaOrc Then
                    _strItensOrc = Nothing
                    _strOrcamento = Nothing
                    _strPbmAut = Nothing
                End If
            Else
                FinalizaOrc = True
            End If
        Catch ex As Exception
            Throw New Exception("Erro FinalizaOrcamento" & vbNewLine & ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Prints the TEF receipt texts held in _lstTEFRET, returns the printing result and copies it
    ''' to bTEFOK. With no TEF returns it returns True but leaves bTEFOK False.
    ''' </summary>
    Private Function FinalizarTEF(lstFPECF As List(Of ImpressoraFiscal.Fiscal.Pagamento), strPgt As clsFormasPagamentoCFCFe, ByRef bTEFOK As Boolean) As Boolean
        Dim stDadosCupom As New ImpressoraFiscal.Fiscal.DadosCupom
        Dim sCOOTef As String
        Dim sDescrFCTef As String
        Dim dVlrFpTEF As Decimal

        FinalizarTEF = True
        bTEFOK = False

        Try

            If _lstTEFRET Is Nothing Then Exit Function

            ' The linked-voucher flag set by Finaliza stays True only if the payment has a TEF
            ' total above zero and a TEF description. Once it is False, it stays False.
            If _bCpvVinculado Then
                _bCpvVinculado = (strPgt IsNot Nothing AndAlso strPgt.dTotalTEF > 0 AndAlso Not String.IsNullOrEmpty(strPgt.sDescricaoTEF))
            End If

            ' A linked voucher passes the current fiscal COO, the TEF total and the TEF
            ' description; otherwise blanks and zero are passed.
            If _bCpvVinculado Then
                sDescrFCTef = strPgt.sDescricaoTEF
                dVlrFpTEF = strPgt.dTotalTEF
                sCOOTef = _strEstFiscal.sCoo
            Else
                sCOOTef = ""
                dVlrFpTEF = 0
                sDescrFCTef = ""
            End If

            Auxiliares.Publicas.objLogERR.LogSimples(">> ImprimirTextoLst")
            FinalizarTEF = Administracao.FuncaoClass.ImprimirTextoLst(Me, _drCaixa, _oTEF, _lstTEFRET, _bCpvVinculado, sCOOTef, dVlrFpTEF, sDescrFCTef, stDadosCupom)
            Auxiliares.Publicas.objLogERR.LogSimples("<< ImprimirTextoLst")

            ' Under PAF, a returned COO is recorded as a CC TEF coupon with its counters, and CInt
            ' requires each of those counters to be numeric.
            If Almevik.ProPublicas._bPaf Then
                If stDadosCupom.sCOO IsNot Nothing AndAlso stDadosCupom.sCOO <> String.Empty Then
                    Call FuncoesClass.GravaCupom(Almevik.ProPublicas.sCodLoja, _drCaixa("COD_TERMINAL").ToString, _strVenda.sDTA_HRA_VENDA, "CC", "TEF", _strVenda.sNRO_VENDA, _strVenda.sDTA_HRA_VENDA,
                                    CInt(stDadosCupom.sCOO), CInt(stDadosCupom.sCCF), CInt(stDadosCupom.sCDC), CInt(stDadosCupom.sGRG), CInt(stDadosCupom.sGNF), "N", 0, dVlrFpTEF)
                End If
            End If

            bTEFOK = FinalizarTEF

        Catch ex As Exception
            ' Errors return False with bTEFOK still False, and the message is shown instead of
            ' being rethrown.
            FinalizarTEF = False
            MessageBox.Show(Me, ex.Message, "Erro-FinalizarTEF", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

End Class
