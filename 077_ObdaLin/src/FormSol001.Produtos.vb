' Downloads product data from the online database into the local store in three steps: basic
' products, product details and per-store stock. Each step checks the connection with VerOn and
' reads rows into a DataTable through _oAdo.GenericReadSql. It maps each row onto a TB_ record,
' hands the record to a ClassLocal Verifica* method, and records the download with
' CommandSql.Update_Down under a tag (PRDBAS, PRDDET, PRDEST) and sGetDate. All steps reuse the
' one _oComandoOnline, whose text and parameters each step overwrites, and they share _strGeral,
' _bOnline and _sDtPrdest, which AtuPrdbas sets and AtuPrdEst reads. An empty sDtOnline gives an
' unfiltered read; otherwise @DTAULTALTERACAO filters it. Log text builds up in the ByRef sLinha,
' and failures are rethrown wrapped with the method name and, where known, the product code.
Imports System.Threading
Imports System.ServiceModel
Imports System.Text

Imports Auxiliares.Global_Historico
Imports Auxiliares.Global_Parametros
Imports Conexao
Imports Conexao.Util
Imports Almevik
Imports ObdaLin.ClassEstrutura
Imports Auxiliares

Partial Public Class FormSol001
    Inherits Form

    ''' <summary>
    ''' Runs three phases against the online database in a fixed order: applies code changes through
    ''' ClassLocal.AlteraCodigo, downloads basic product rows, then removes products the server
    ''' lists as deleted. When VerOn reports offline, nothing runs and the result is False. Once
    ''' online, the result is set True after the product loop, so an empty result or a failed PRDBAS
    ''' date update still returns True. Exceptions are logged to sLinha and rethrown wrapped.
    ''' </summary>
    Private Function AtuPrdbas(ByRef sLinha As String, ByVal sGetDate As String, ByVal sDtOnline As String) As Boolean
        Dim drArray As DataTable = New DataTable()
        Dim regProdutoBasico As TB_PRODUTO_BASICO = New TB_PRODUTO_BASICO()

        ' Holds the code being processed so the outer handler can name it. During the deletion
        ' phase it holds "DELETA <code>", and it is reset to empty after each loop so errors
        ' outside the loops carry no code.
        Dim sCodProd As String = New String(CType(String.Empty, Char()))
        Dim sMsgException As String = New String(CType(String.Empty, Char()))
        Dim i As Integer = 0

        Try
            AtuPrdbas = False

            Mensagem("Produto ", False, False)
            ' _strGeral is cleared before VerOn runs; the log line below reads its sBD and sIP
            ' only on the branch where VerOn returned True.
            _strGeral = Nothing
            sLinha &= "Verificando Banco AtuProduto." & vbCrLf
            _bOnline = VerOn(_oComandoOnline, False)
            sLinha &= "Conexao AtuPrdBas =" & CStr(_bOnline) & vbCrLf
            If _bOnline Then

                sLinha &= "Banco = " & _strGeral.sBD & " IP = " & _strGeral.sIP & "." & vbCrLf

                Try
                    ' ?????????????????????????? TRATAR DELECAO ??????????????????

                    _oComandoOnline.CommandText = CommandSql.DadosDeletado(CommandSql.TipoDeletado.PRODUTO, True)
                    drArray = New DataTable()

                    ' Each row of the deleted-items query built above (flag True) carries
                    ' DTA_DELETADO, FLG_DELETADO and COD_DELETADO. These values are sent back
                    ' through Update_Deletado only when AlteraCodigo succeeds for the whole table.
                    If _oAdo.GenericReadSql(drArray, _oComandoOnline, "Produto", Nothing, True) AndAlso drArray.Rows.Count > 0 Then
                        Mensagem("Verificando Troca de Codigo !", False, False)
                        If Not ClassLocal.AlteraCodigo(drArray) Then
                            Mensagem("Não Foi Possível Alterar Codigo dos Produtos !", True, False)
                        Else
                            ' The text is reset, then one Update_Deletado statement is appended
                            ' per row, so every acknowledgement goes to the server in a single
                            ' execution; when AlteraCodigo fails, none is sent.
                            _oComandoOnline.CommandText = String.Empty
                            For i = 0 To drArray.Rows.Count - 1
                                With drArray.Rows(i)
                                    _oComandoOnline.CommandText &= CommandSql.Update_Deletado(ProPublicas.sCodLoja, _oData.DToS(CDate(.Item("DTA_DELETADO"))), .Item("FLG_DELETADO"), .Item("COD_DELETADO"), String.Empty)
                                End With

                            Next

                            If _oComandoOnline.CommandText <> String.Empty Then
                                _oAdo.GenericExecSqlNonQuery(_oComandoOnline, True, False, True, True)
                            End If
                        End If
                    End If

                Catch ex As Exception
                    ' This exception is caught again by the outer handler, which wraps it once
                    ' more. The final message reads "Erro AtuPrdbas", then "Erro AtuPrdbas (Troca
                    ' Codigo)", then the original text, and sLinha gets both log entries; sCodProd
                    ' is still empty here.
                    sLinha &= "Erro AtuPrdbas (Troca Codigo): " & vbCrLf & ex.Message

                    sMsgException = "Erro AtuPrdbas (Troca Codigo)"

                    Mensagem(ex.Message, True, False)
                    Throw New Exception(sMsgException & vbCrLf & ex.Message)
                End Try

                ' The query variant depends on whether a date exists. The parameters are cleared
                ' because the shared command still holds the previous step's ones, and
                ' @DTAULTALTERACAO is added only for the dated variant.
                _oComandoOnline.CommandText = CommandSql.AtuPrdBas(sDtOnline <> String.Empty)

                With _oComandoOnline.Parameters
                    .Clear()
                    .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                    If sDtOnline <> String.Empty Then
                        .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                    End If
                End With

                drArray = New DataTable()

                ' This timestamp is captured before the read. AtuPrdEst passes _sDtPrdest into
                ' CommandSql.AtuaPrdEs, so that call sees this run's value only if AtuPrdbas ran
                ' first.
                _sDtPrdest = _oData.DToST(PegaData(), False)

                If _oAdo.GenericReadSql(drArray, _oComandoOnline, "TB_PRODUTO_BASICO", Nothing, True) AndAlso drArray.Rows.Count > 0 Then
                    sLinha = sLinha & "Dado(s) Encontrado(s) " & CStr(drArray.Rows.Count) & vbCrLf

                    For i = 0 To drArray.Rows.Count - 1

                        Mensagem("Produto Basico " & CStr(i + 1) & " De " & CStr(drArray.Rows.Count), False, False)

                        regProdutoBasico = New TB_PRODUTO_BASICO()

                        With drArray.Rows(i)
                            ' Rows with a null COD_PRODUTO skip the mapping. Text columns use
                            ' ToString, so nulls become "", but QTA_INFO goes through CDec, which
                            ' throws on DBNull and sends the error to the outer handler with
                            ' sCodProd as the product.
                            If .Item("COD_PRODUTO") IsNot DBNull.Value Then
                                sCodProd = .Item("COD_PRODUTO")

                                regProdutoBasico.sCOD_PRODUTO = .Item("COD_PRODUTO")
                                regProdutoBasico.sDSC_PRODUTO = .Item("DSC_PRODUTO").ToString
                                regProdutoBasico.sCOD_ATRIBUTO_1 = .Item("COD_ATRIBUTO_1").ToString
                                regProdutoBasico.sCOD_ATRIBUTO_2 = .Item("COD_ATRIBUTO_2").ToString
                                regProdutoBasico.sCOD_CLASSIFICACAO = .Item("COD_CLASSIFICACAO").ToString
                                regProdutoBasico.sCOD_FABRICANTE = .Item("COD_FABRICANTE").ToString
                                regProdutoBasico.sCOD_GRUPO_PRODUTO = .Item("COD_GRUPO_PRODUTO").ToString
                                regProdutoBasico.sCOD_LINHA_PRODUTO = .Item("COD_LINHA_PRODUTO").ToString
                                regProdutoBasico.sDSC_TECNICO = .Item("DSC_TECNICO").ToString
                                regProdutoBasico.sCOD_TIPO_PRODUTO = .Item("COD_TIPO_PRODUTO").ToString
                                regProdutoBasico.sCOD_UNIDADE = .Item("COD_UNIDADE").ToString
                                regProdutoBasico.sFLAG_ARREDONDAMENTO = .Item("FLAG_ARREDONDAMENTO").ToString
                                regProdutoBasico.sFLAG_PROPRIO = .Item("FLAG_PROPRIO").ToString
                                regProdutoBasico.sFLG_REDUCAO = .Item("FLG_REDUCAO").ToString
                                regProdutoBasico.dQTA_INFO = CDec(.Item("QTA_INFO"))

                                ' DTA_INCLUSAO is formatted with DToST only when present; a null
                                ' date is stored explicitly as an empty string.
                                If .Item("DTA_INCLUSAO") IsNot DBNull.Value Then
                                    regProdutoBasico.sDTA_INCLUSAO = _oData.DToST(CDate(.Item("DTA_INCLUSAO")), False)
                                Else
                                    regProdutoBasico.sDTA_INCLUSAO = String.Empty
                                End If

                                regProdutoBasico.sDSC_OBSERVACAO = .Item("DSC_OBSERVACAO").ToString
                                regProdutoBasico.sDSC_CEST = .Item("DSC_CEST").ToString
                                regProdutoBasico.sCOD_LOJA_REMOTA = .Item("COD_LOJA_REMOTA").ToString
                            End If
                        End With

                        ' VB's string = treats Nothing as "", so a record whose code was never
                        ' filled is logged here instead of reaching VerificaPrdBasico. A
                        ' verification failure is only logged, and the loop goes on to the next
                        ' row.
                        If regProdutoBasico.sCOD_PRODUTO = String.Empty Then
                            sLinha = sLinha & "TB_PRODUTO_BASICO => Codigo Branco" & regProdutoBasico.sCOD_PRODUTO
                            Mensagem("Produto " & regProdutoBasico.sDSC_PRODUTO & " com Codigo Branco", True, False)
                        ElseIf Not ClassLocal.VerificaPrdBasico(regProdutoBasico) Then
                            sLinha = sLinha & "Verifica TB_PRODUTO_BASICO ERRO " & regProdutoBasico.sCOD_PRODUTO & vbCrLf
                        End If

                    Next

                    sCodProd = String.Empty
                End If

                ' Set before the date bookkeeping and the deletion phase, so only an exception in
                ' those parts keeps the caller from seeing True.
                AtuPrdbas = True

                _oComandoOnline.CommandText = CommandSql.Update_Down(ProPublicas.sCodLoja, "PRDBAS", sGetDate, _sVersao)

                ' Up to three attempts. i is left at the index of the successful try, or at 3
                ' after three failures. For example, if tries 0 and 1 fail and try 2 succeeds,
                ' Exit For leaves i = 2 and no message is shown.
                For i = 0 To 2
                    If _oAdo.GenericExecSqlNonQuery(_oComandoOnline, False, False, True, True) Then
                        Exit For
                    End If
                Next

                If i = 3 Then
                    Mensagem("Não Foi Possível Atualizar Data do Prdbas", True, False)
                End If

                ' Same deleted-items query with its flag False. Each listed code is removed
                ' locally through DeletaProduto, and only codes whose removal succeeded are
                ' acknowledged back to the server.
                _oComandoOnline.CommandText = CommandSql.DadosDeletado(CommandSql.TipoDeletado.PRODUTO, False)

                drArray = New DataTable()

                Mensagem("Verificando Produtos Deletado", False, False)

                If _oAdo.GenericReadSql(drArray, _oComandoOnline, "TB_PRODUTO_BASICO", Nothing, True) AndAlso drArray.Rows.Count > 0 Then

                    _oComandoOnline.CommandText = String.Empty

                    sLinha = sLinha & "Dado(s) Encontrado(s) Deleta AtuPrdBas " & CStr(drArray.Rows.Count) & vbCrLf

                    For i = 0 To drArray.Rows.Count - 1

                        With drArray.Rows(i)
                            ' The "DELETA " prefix makes an error in this loop read "Erro
                            ' AtuPrdbas (DELETA <code>)".
                            sCodProd = "DELETA " & drArray.Rows(i).Item("COD_DELETADO")

                            If ClassLocal.DeletaProduto(drArray.Rows(i).Item("COD_DELETADO")) Then
                                _oComandoOnline.CommandText &= ObdaLin.CommandSql.Update_Deletado(ProPublicas.sCodLoja, _oData.DToS(CDate(.Item("DTA_DELETADO"))), .Item("FLG_DELETADO"), .Item("COD_DELETADO"), String.Empty)
                            End If

                        End With

                    Next

                    sCodProd = String.Empty

                    ' The acknowledgements for all rows are sent in one batch, and only if at
                    ' least one deletion succeeded.
                    If _oComandoOnline.CommandText <> String.Empty Then
                        _oAdo.GenericExecSqlNonQuery(_oComandoOnline, False, False, True, True)
                    End If
                End If

            End If

        Catch ex As ThreadAbortException

        Catch ex As Exception
            ' sCodProd is non-empty only while a loop is running, so the wrapped message names the
            ' product or deletion that failed.
            sLinha = sLinha & "Erro AtuPrdbas: " & vbCrLf & ex.Message

            If sCodProd <> String.Empty Then
                sMsgException = "Erro AtuPrdbas (" & sCodProd & ")"
            Else
                sMsgException = "Erro AtuPrdbas"
            End If

            Throw New Exception(sMsgException & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Downloads product detail rows, verifies each with ClassLocal.VerificaPrdDetalhe and records
    ''' the PRDDET date. Returns False when offline or at the first failed verification. When online
    ''' with no rows it returns True without recording a date.
    ''' </summary>
    Private Function AtuPrdDet(ByRef sLinha As String, ByVal sGetDate As String, ByVal sDtOnline As String) As Boolean
        Dim drArray As DataTable = New DataTable()
        Dim RegPrdDet As TB_PRODUTO_DETALHE = New TB_PRODUTO_DETALHE()

        Try
            AtuPrdDet = False

            Mensagem("Produto Detalhe", False, False)
            _strGeral = Nothing
            _bOnline = VerOn(_oComandoOnline, False)
            sLinha &= "Conectado Banco AtuPrdDet = " & CStr(_bOnline) & vbCrLf
            If _bOnline Then

                sLinha &= "Banco = " & _strGeral.sBD & " IP = " & _strGeral.sIP & "." & vbCrLf

                ' The detail query takes no store parameter; only the optional date filter is
                ' bound below.
                _oComandoOnline.CommandText = CommandSql.AtuaPrdDet()

                If sDtOnline <> String.Empty Then

                    With _oComandoOnline.Parameters
                        .Clear()
                        .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                    End With

                ElseIf _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE") >= 0 Then
                    ' With no date, the query is cut at its first WHERE, found case-insensitively.
                    ' For example, "SELECT * FROM T WHERE D > @DTAULTALTERACAO" becomes "SELECT *
                    ' FROM T ", which reads every row.
                    _oComandoOnline.CommandText = _oComandoOnline.CommandText.Substring(0, _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE"))

                End If

                If _oAdo.GenericReadSql(drArray, _oComandoOnline, "TB_PRODUTO_DETALHE", Nothing, True) AndAlso drArray.Rows.Count > 0 Then
                    sLinha = sLinha & "Dado(s) Encontrado(s) " & CStr(drArray.Rows.Count) & "." & vbCrLf
                    For i As Integer = 0 To drArray.Rows.Count - 1
                        Mensagem("Produto Detalhe " & CStr(i + 1) & " De " & CStr(drArray.Rows.Count), False, False)

                        With drArray.Rows(i)

                            RegPrdDet = New TB_PRODUTO_DETALHE()

                            ' Rows with a null COD_DETALHE are skipped silently. DSC_DETALHE goes
                            ' through CStr, which throws on DBNull, while the other two columns
                            ' use ToString.
                            If .Item("COD_DETALHE") IsNot DBNull.Value Then
                                RegPrdDet.sCOD_DETALHE = CStr(.Item("COD_DETALHE"))
                                RegPrdDet.sDSC_DETALHE = CStr(.Item("DSC_DETALHE"))

                                RegPrdDet.sSTATUS_DETALHE = .Item("STATUS_DETALHE").ToString
                                RegPrdDet.sDSC_OBS1 = .Item("DSC_OBS1").ToString

                                ' Exit Function returns the False set at entry, leaving the
                                ' remaining rows unprocessed and the PRDDET date unrecorded.
                                If Not ClassLocal.VerificaPrdDetalhe(RegPrdDet) Then
                                    sLinha = sLinha & "Verifica TB_PRODUTO_DETALHE ERRO  => COD_DETALHE:" & RegPrdDet.sCOD_DETALHE & vbCrLf
                                    Exit Function
                                End If
                            End If
                        End With
                    Next

                    ' Runs only when rows were found and all passed verification. Its result is
                    ' not checked, so a failed date update still ends with True.
                    _oComandoOnline.CommandText = CommandSql.Update_Down(ProPublicas.sCodLoja, "PRDDET", sGetDate, _sVersao)
                    _oAdo.GenericExecSqlNonQuery(_oComandoOnline, False, False, True, True)

                End If

                AtuPrdDet = True

            End If

        Catch ex As ThreadAbortException
        Catch ex As Exception
            ' The wrapped message carries no product code, unlike the other two steps.
            sLinha = sLinha & "ERRO AtuPrdDet: " & vbCrLf & ex.Message & vbCrLf
            Throw New Exception("Erro AtuPrdDet" & vbCrLf & ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' Downloads this store's stock rows, queues reconciliation SQL for flagged rows, flushes it in
    ''' batches and records sGetDate as the PRDEST date. Returns False when not connected or when
    ''' the final reconciliation flush fails; other failures are rethrown.
    ''' </summary>
    Private Function AtuPrdEst(ByRef sLinha As String, ByVal sGetDate As String, ByVal sDtOnline As String, Optional ByVal sCodProd As String = "") As Boolean

        Dim drArray As DataTable = New DataTable()
        Dim dtArray As DataTable = New DataTable()
        Dim drQuery As DataTable = New DataTable()
        Dim regPrdEs As TB_PRODUTO_ESTOQUE = New TB_PRODUTO_ESTOQUE()

        Dim bAtuRapida As Boolean
        ' Collects a Conciliacao statement for each row whose central quantity is taken. It is
        ' flushed at 500-row marks and once after the loop, and cleared only after a successful
        ' execution, so a failed batch is carried into the next flush.
        Dim oComando As System.Text.StringBuilder = New System.Text.StringBuilder

        Dim sMsgException As String = New String(CType(String.Empty, Char()))
        ' Set per row before mapping, so the outer handler can name the product whose row failed.
        Dim sCodProduto As String = New String(CType(String.Empty, Char()))
        Dim nRegistro As Integer
        Dim bContinua As Boolean

        Try

            AtuPrdEst = False

            bAtuRapida = False

            Mensagem("Produto Estoque", False, False)
            _strGeral = Nothing

            sLinha &= "Verifica Conexao AtuPrdEst " & vbCrLf
            _bOnline = VerOn(_oComandoOnline, False)
            sLinha &= "Conectado Banco AtuPrdEst = " & CStr(_bOnline) & vbCrLf
            If _bOnline Then

                sLinha &= "Banco = " & _strGeral.sBD & " IP = " & _strGeral.sIP & "." & vbCrLf

                ' A missing date is recorded as an occurrence through Registra_Ocor, but the
                ' download still goes ahead without a date filter.
                If sDtOnline = String.Empty Then
                    Registra_Ocor("PRDEST SEM DATA PARA BAIXAR.", sGetDate, ProPublicas.sCodLoja, "S", ProPublicas.sCodLoja, ProPublicas.sUser, Nothing)
                End If

                _bOnline = VerOn(_oComandoOnline, False)

                ' Receives the store code, the date filter and the _sDtPrdest timestamp that
                ' AtuPrdbas captures.
                _oComandoOnline.CommandText = CommandSql.AtuaPrdEs(String.Empty, ProPublicas.sCodLoja, sDtOnline, _sDtPrdest)

                If sDtOnline <> String.Empty Then
                    With _oComandoOnline.Parameters
                        .Clear()
                        .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                    End With
                End If

                If _oAdo.GenericReadSql(drArray, _oComandoOnline, "TB_PRODUTO_ESTOQUE", Nothing, True) AndAlso drArray.Rows.Count > 0 Then
                    sLinha = sLinha & "Dado(s) Encontrado(s) " & CStr(drArray.Rows.Count) & vbCrLf

                    For nRegistro = 0 To drArray.Rows.Count - 1
                        Mensagem("Produto Estoque " & CStr(nRegistro + 1) & " De " & CStr(drArray.Rows.Count), False, False)

                        With drArray.Rows(nRegistro)
                            regPrdEs = New TB_PRODUTO_ESTOQUE()

                            ' Rows need both COD_PRODUTO and COD_LOJA. The mapping sits outside
                            ' the inner Try, so any conversion error here goes to the outer
                            ' handler and stops the whole method instead of skipping the row.
                            If .Item("COD_PRODUTO") IsNot DBNull.Value AndAlso .Item("COD_LOJA") IsNot DBNull.Value Then
                                sCodProduto = CStr(.Item("COD_PRODUTO"))

                                regPrdEs.sCOD_PRODUTO = CStr(.Item("COD_PRODUTO"))
                                regPrdEs.sCOD_LOJA = CStr(.Item("COD_LOJA"))
                                regPrdEs.sCOD_LOTE = .Item("COD_LOTE").ToString
                                regPrdEs.sCOD_ENDERECO_PRODUTO = .Item("COD_ENDERECO_PRODUTO").ToString
                                regPrdEs.sCURVA_ABCQ = .Item("CURVA_ABCQ").ToString
                                regPrdEs.sCURVA_ABCV = .Item("CURVA_ABCV").ToString
                                regPrdEs.sCURVA_RANKQ = .Item("CURVA_RANKQ").ToString
                                regPrdEs.sCURVA_RANKV = .Item("CURVA_RANKV").ToString
                                regPrdEs.sFLAG_KIT = .Item("FLAG_KIT").ToString

                                ' Each date is formatted only when non-null; otherwise the field
                                ' keeps whatever the new TB_PRODUTO_ESTOQUE holds.
                                If .Item("DTA_ATUAL") IsNot DBNull.Value Then
                                    regPrdEs.sDTA_ATUAL = _oData.DToST(CDate(.Item("DTA_ATUAL")), False)
                                End If

                                If .Item("DTA_COMPRA") IsNot DBNull.Value Then
                                    regPrdEs.sDTA_COMPRA = _oData.DToST(CDate(.Item("DTA_COMPRA")), False)
                                End If

                                If .Item("DTA_ALTERACAO_VALOR") IsNot DBNull.Value Then
                                    regPrdEs.sDTA_ALTERACAO_VALOR = _oData.DToST(CDate(.Item("DTA_ALTERACAO_VALOR")), False)
                                End If

                                If .Item("DTA_VALIDADE") IsNot DBNull.Value Then
                                    regPrdEs.sDTA_VALIDADE = _oData.DToST(CDate(.Item("DTA_VALIDADE")), False)
                                End If

                                If .Item("DTA_ESTOQUE_ZERADO") IsNot DBNull.Value Then
                                    regPrdEs.sDTA_ESTOQUE_ZERADO = _oData.DToST(CDate(.Item("DTA_ESTOQUE_ZERADO")), False)
                                End If

                                If .Item("DTA_ULTIMA_COMPRA") IsNot DBNull.Value Then
                                    regPrdEs.sDTA_ULTIMA_COMPRA = _oData.DToST(CDate(.Item("DTA_ULTIMA_COMPRA")), False)
                                End If

                                If .Item("DTA_ULTIMA_ENTRADA") IsNot DBNull.Value Then
                                    regPrdEs.sDTA_ULTIMA_ENTRADA = _oData.DToST(CDate(.Item("DTA_ULTIMA_ENTRADA")), False)
                                End If

                                If .Item("DTA_ULTIMA_VENDA") IsNot DBNull.Value Then
                                    regPrdEs.sDTA_ULTIMA_VENDA = _oData.DToST(CDate(.Item("DTA_ULTIMA_VENDA")), False)
                                End If

                                regPrdEs.sFLAG_CONTROLE = .Item("FLAG_CONTROLE").ToString
                                regPrdEs.sFLAG_ENDERECO = .Item("FLAG_ENDERECO").ToString
                                regPrdEs.sFLAG_ETIQUETA = .Item("FLAG_ETIQUETA").ToString
                                regPrdEs.sFLAG_MAXIMO = .Item("FLAG_MAXIMO").ToString
                                regPrdEs.sFLG_CONCILIACAO = .Item("FLG_CONCILIACAO").ToString
                                regPrdEs.sFLG_MARGEM = .Item("FLG_MARGEM").ToString
                                regPrdEs.sSTATUS_PRODUTO = .Item("STATUS_PRODUTO").ToString

                                ' The numeric columns are converted with CStr, which throws on
                                ' DBNull, so these columns must be non-null for the row to map.
                                regPrdEs.dPER_CONVERSOR = CStr(.Item("PER_CONVERSOR"))
                                regPrdEs.dQTA_EMBALAGEM = CStr(.Item("QTA_EMBALAGEM"))
                                regPrdEs.dDESCONTO_MAXIMO = CStr(.Item("DESCONTO_MAXIMO"))
                                regPrdEs.dPORCENTO_DESCONTO = CStr(.Item("PORCENTO_DESCONTO"))
                                regPrdEs.dQTA_DEMANDA_INFORMADA = CStr(.Item("QTA_DEMANDA_INFORMADA"))
                                regPrdEs.dQTA_EMPE = CStr(.Item("QTA_EMPE"))
                                ' The quantity starts at 0 and is replaced with the central
                                ' QTA_ESTOQUE only in the bContinua block below.
                                regPrdEs.dQTA_ESTOQUE = CStr(0)
                                regPrdEs.dQTA_ESTOQUE_MINIMO = CStr(.Item("QTA_ESTOQUE_MINIMO"))
                                regPrdEs.dQTA_FALTA = CStr(.Item("QTA_FALTA"))
                                regPrdEs.dQTA_PENDENTE = CStr(.Item("QTA_PENDENTE"))
                                regPrdEs.dVALOR_COMPRA = CStr(.Item("VALOR_COMPRA"))
                                regPrdEs.dVALOR_PMU = CStr(.Item("VALOR_PMU"))
                                regPrdEs.dVALOR_PRECO_ANTERIOR = CStr(.Item("VALOR_PRECO_ANTERIOR"))
                                regPrdEs.dVALOR_VENDA = CStr(.Item("VALOR_VENDA"))

                                regPrdEs.dVALOR_DESCONTO_1 = CStr(.Item("VALOR_DESCONTO_1"))
                                regPrdEs.dPER_MARGEM = CStr(.Item("PER_MARGEM"))
                                regPrdEs.dQTA_DEMANDA_CALCULADA = CStr(.Item("QTA_DEMANDA_CALCULADA"))
                                regPrdEs.dQTA_EMPE = CStr(.Item("QTA_EMPE"))

                                regPrdEs.dQTD_CONCILIACAO = CStr(.Item("QTD_CONCILIACAO"))

                                regPrdEs.sFLAG_FIDELIDADE = .Item("FLAG_FIDELIDADE").ToString
                                regPrdEs.dVALOR_SUBSTITUICAO_RETIDA = CStr(.Item("VALOR_SUBSTITUICAO_RETIDA"))
                                regPrdEs.dVALOR_ICMS_RETIDA = CStr(.Item("VALOR_ICMS_RETIDA"))
                                regPrdEs.dVALOR_ICMS_SUBSTITUTO = CStr(.Item("VALOR_ICMS_SUBSTITUTO"))

                                ' bContinua is set for each row. With no date it is always
                                ' True; otherwise only rows flagged "S" take their central
                                ' QTA_ESTOQUE and queue a Conciliacao statement, while unflagged
                                ' rows keep quantity 0.
                                bContinua = (sDtOnline = String.Empty) OrElse .Item("FLG_CONCILIACAO").ToString.ToUpper = "S"
                                If bContinua Then
                                    regPrdEs.dQTA_ESTOQUE = CStr(.Item("QTA_ESTOQUE"))
                                    ' The reconciliation statement uses the company's trimmed
                                    ' COD_LOJA from drEmpresa, not the COD_LOJA read from the row.
                                    oComando.AppendLine(CommandSql.Conciliacao(.Item("COD_PRODUTO").ToString, Trim(CStr(Auxiliares.Publicas.drEmpresa("COD_LOJA")))))
                                End If

                            End If
                        End With

                        ' Errors from verification or a batch flush are logged to sLinha and
                        ' shown, and the loop moves on to the next row.
                        Try

                            If regPrdEs.sCOD_PRODUTO = String.Empty Then
                                sLinha = sLinha & "TB_PRODUTO_ESTOQUE => Codigo Branco" & regPrdEs.sCOD_PRODUTO & vbCrLf
                            Else

                                ' VerificaPrdEstoque receives bContinua alongside the record. A
                                ' failed verification is only logged, and it also skips this row's
                                ' flush check.
                                If Not ClassLocal.VerificaPrdEstoque(regPrdEs, bContinua) Then
                                    sLinha = sLinha & "Verifica TB_PRODUTO_ESTOQUE ERRO  => COD_PRODUTO:" & regPrdEs.sCOD_PRODUTO & " => COD_LOJA:" & regPrdEs.sCOD_LOJA & vbCrLf
                                ElseIf nRegistro Mod 500 = 0 AndAlso oComando.ToString <> String.Empty Then

                                    ' A flush is tried only when the index is a multiple of 500
                                    ' and that row passed verification. With 1,200 rows, flushes
                                    ' are tried at indexes 0, 500 and 1000, and the rest goes in
                                    ' the final flush below. The flush at index 0 carries at most
                                    ' one statement.
                                    _oComandoOnline.CommandText = oComando.ToString
                                    If _oAdo.GenericExecSqlNonQuery(_oComandoOnline, True, False, False, True) Then
                                        oComando.Clear()
                                    End If

                                End If

                            End If

                        Catch ex As ThreadAbortException
                        Catch ex As Exception
                            sLinha = sLinha & "AtuPrdEst Erro Executando : " & vbCrLf & ex.Message & vbCrLf
                            Mensagem("ProdutoEstoque Executando  (" & sCodProduto & ") " & vbCrLf & ex.Message, True, False)
                        End Try


                    Next

                    ' Cleared so that an error after the loop is reported without a product code.
                    sCodProduto = String.Empty

                    ' This last flush sends everything not yet executed. If it fails, Update_Down
                    ' below is skipped and no PRDEST date is recorded.
                    If oComando.ToString <> String.Empty Then
                        _oComandoOnline.CommandText = oComando.ToString
                        If Not _oAdo.GenericExecSqlNonQuery(_oComandoOnline, True, False, False, True) Then Exit Function
                    End If

                    If Not bAtuRapida Then
                        ' Records sGetDate under PRDEST. A failure here only shows a message, and
                        ' the method still returns True.
                        _oComandoOnline.CommandText = CommandSql.Update_Down(ProPublicas.sCodLoja, "PRDEST", sGetDate, _sVersao)

                        If Not _oAdo.GenericExecSqlNonQuery(_oComandoOnline, False, False, True, True) Then
                            Mensagem("Não Foi Possível Atualizar Dara Prdest !", True, False)
                        End If
                    End If

                End If

                ' Also reached when the query returned no rows, in which case nothing was
                ' reconciled and no PRDEST date was recorded.
                AtuPrdEst = True
            End If

        Catch ex As ThreadAbortException
        Catch ex As Exception
            ' sMsgException is empty at entry, so the &= below behaves as a plain assignment.
            sLinha = sLinha & "ERRO AtuPrdEst: " & vbCrLf & ex.Message & vbCrLf
            If sCodProduto <> String.Empty Then
                sMsgException &= "Erro AtuPrdEst (" & sCodProduto & ")"
            Else
                sMsgException &= "Erro AtuPrdEst"
            End If

            Throw New Exception(sMsgException & vbCrLf & ex.Message)

        End Try

    End Function

End Class
