' Pulls reference data for one store from the online database into the local base: product
' relations, tax reductions, promotions with their product or line details, and prescription
' types, plus a step that hands off to AtuControlado. The routines share the form's
' _oComandoOnline command, replacing its CommandText and Parameters for each query, and read rows
' through _oAdo.GenericReadSql. Each row goes to a matching ClassLocal call, and the first
' rejected row ends that routine with False. Most routines then record a download marker through
' CommandSql.Update_Down with sGetDate; AtuReceituario records none. An empty sDtOnline requests a
' full load instead of changes since that date. Progress and errors accumulate in the ByRef sLinha
' log.
Imports System.Data.SqlClient
Imports Conexao.ADOSeven.SQL
Imports Auxiliares
Imports ClassIntegracao
Imports Almevik

Partial Public Class FormSol001
    Inherits System.Windows.Forms.Form

#Region "Funções Atualiza Dados Online"

    ''' <summary>
    ''' Copies product relation rows (product, detail code, flag, quantity) into the local base.
    ''' Returns True when the server answered and no row was rejected, even if no rows came back.
    ''' Returns False when VerOn reports offline or ClassLocal.VerificaPrdRelaciona refuses a row.
    ''' </summary>
    Private Function AtuPrdRel(ByRef sLinha As String, sGetDate As String, sDtOnline As String) As Boolean

        Dim oDtbRet As New DataTable

        Dim strProduto As ClassEstrutura.TB_PRODUTO_RELACIONA
        strProduto = New ClassEstrutura.TB_PRODUTO_RELACIONA

        Try

            AtuPrdRel = False

            Mensagem("Produto Relaciona", False, False)

            ' A fresh Server object supplies the sBD and sIP values written to the log below.
            _strGeral = New Conexao.Util.Server

            sLinha += "Verificando Banco AtuPrdRel." & vbCrLf


            ' VerOn receives the shared _oComandoOnline, which every later statement in this
            ' method reuses.
            _bOnline = VerOn(_oComandoOnline, False)

            sLinha += "Conectado Banco AtuPrdRel = " & _bOnline & vbCrLf

            If _bOnline Then

                sLinha += "Banco = " & _strGeral.sBD & " IP = " & _strGeral.sIP & "." & vbCrLf

                _oComandoOnline.CommandText = CommandSql.AtuaPrdRel

                ' An incremental run binds the last-change date. A full run cuts the query at its
                ' first WHERE, ignoring case, so the date filter is dropped; e.g. "SELECT * FROM T
                ' WHERE DTA > @D" becomes "SELECT * FROM T ".
                If sDtOnline <> String.Empty Then
                    With _oComandoOnline.Parameters
                        .Clear()
                        .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                    End With
                ElseIf _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE") >= 0 Then
                    _oComandoOnline.CommandText = _oComandoOnline.CommandText.Substring(0, _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE"))
                End If

                ' If GenericReadSql returns False, the rows and the marker are skipped, but the
                ' method still returns True.
                If _oAdo.GenericReadSql(oDtbRet, _oComandoOnline, "TB_PRODUTO_RELACIONA", Nothing, True) Then

                    If oDtbRet.Rows.Count > 0 Then

                        sLinha += "Dado(s) Encontrado(s) " & oDtbRet.Rows.Count & "." & vbCrLf

                        For iFor As Integer = 0 To oDtbRet.Rows.Count - 1 Step 1

                            Mensagem("Produto Relaciona " & iFor + 1 & " De " & oDtbRet.Rows.Count, False, False)

                            ' On every tenth row (0, 10, 20, ...), waits 10 ms and pumps Windows
                            ' messages so the form can repaint the progress text during a long
                            ' load.
                            If iFor Mod 10 = 0 Then
                                Threading.Thread.Sleep(10)
                                Application.DoEvents()
                            End If

                            Dim oDtr As DataRow = oDtbRet.Rows(iFor)

                            strProduto = New ClassEstrutura.TB_PRODUTO_RELACIONA

                            ' Rows with a NULL COD_PRODUTO are skipped without a log line; text
                            ' columns go through ToString so a DBNull becomes an empty string.
                            If oDtr("COD_PRODUTO") IsNot DBNull.Value Then

                                strProduto.sCOD_PRODUTO = oDtr("COD_PRODUTO")
                                strProduto.sCOD_DETALHE = oDtr("COD_DETALHE").ToString
                                strProduto.sFLAG_DETALHE = oDtr("FLAG_DETALHE").ToString
                                strProduto.dQTA_DETALHE = oDtr("QTA_DETALHE")

                                ' Exit Try jumps past AtuPrdRel = True and the marker, so one
                                ' rejected row makes the whole call return False.
                                If Not ClassLocal.VerificaPrdRelaciona(strProduto) Then
                                    sLinha += "Verifica TB_PRODUTO_RELACIONA ERRO  => COD_PRODUTO:" & strProduto.sCOD_PRODUTO & vbCrLf
                                    Exit Try
                                End If

                            End If

                            oDtr = Nothing
                        Next

                        ' The PRDREL marker is written only after every row passed; when the read
                        ' returns zero rows, no marker is written.
                        _oComandoOnline.CommandText = CommandSql.Update_Down(ProPublicas.sCodLoja, "PRDREL", sGetDate, _sVersao)
                        _oAdo.GenericExecSqlNonQuery(_oComandoOnline, False, False, True, True)

                    End If

                End If

                AtuPrdRel = True

            End If

        Catch ex As System.Threading.ThreadAbortException

        Catch ex As Exception

            ' A ThreadAbortException is caught above without logging. Any other error is logged
            ' here and rethrown as a new Exception holding the method name and the original
            ' message.
            sLinha += "ERRO AtuPrdRel: " & vbCrLf & ex.Message & vbCrLf

            Throw New Exception("Erro AtuPrdRel" & vbCrLf & ex.Message)


        End Try

    End Function

    ''' <summary>
    ''' Runs the controlled-product update through AtuControlado and, when online, records the
    ''' PRDPSI marker. Unlike AtuPrdRel, it returns True whenever it ends without an exception,
    ''' including when VerOn reports offline.
    ''' </summary>
    Private Function AtuPrdPsi(ByRef sLinha As String, sGetDate As String, sDtOnline As String) As Boolean

        Dim bAtu As Boolean = False

        Try

            bAtu = False

            Mensagem("AtuPrdPsi", False, False)

            _strGeral = New Conexao.Util.Server

            _bOnline = VerOn(_oComandoOnline, False)

            If _bOnline Then

                sLinha += "Controlado" & vbCrLf

                ' The return value of AtuControlado is not checked, so the marker below is written
                ' unless that call throws.
                AtuControlado(sLinha, sDtOnline)

                sLinha += "Final do AtuPrdPsi " & sGetDate & vbCrLf

                _oComandoOnline.CommandText = CommandSql.Update_Down(ProPublicas.sCodLoja, "PRDPSI", sGetDate, _sVersao)
                _oAdo.GenericExecSqlNonQuery(_oComandoOnline, False, False, True, True)

            End If

            bAtu = True

        Catch ex As System.Threading.ThreadAbortException

        Catch ex As Exception

            sLinha += _bOnline & " Erro AtuPrdPsi: " & vbCrLf & ex.Message & vbCrLf

            Throw New Exception("Erro AtuPrdPsi" & vbCrLf & ex.Message)

        End Try

        Return bAtu

    End Function

    ''' <summary>
    ''' Copies this store's tax-reduction rows (product, store, situation, tax code, tax and
    ''' reduction percentages, UF) into the local base. It follows the same result and marker rules
    ''' as AtuPrdRel, with the REDUCAO tag.
    ''' </summary>
    Private Function AtuReducao(ByRef sLinha As String, sGetDate As String, sDtOnline As String) As Boolean

        Dim oDtbRet As New DataTable

        Dim strProduto As ClassEstrutura.TB_REDUCAO
        strProduto = New ClassEstrutura.TB_REDUCAO

        Try

            AtuReducao = False

            Mensagem("Reducao", False, False)

            _strGeral = New Conexao.Util.Server

            sLinha += "Verificando Banco AtuReducao." & vbCrLf

            _bOnline = VerOn(_oComandoOnline, False)

            sLinha += "Conectado Banco AtuReducao = " & _bOnline & vbCrLf

            If _bOnline Then

                sLinha += "Banco = " & _strGeral.sBD & " IP = " & _strGeral.sIP & "." & vbCrLf

                ' The store code and date go into CommandSql.Reducao, which builds the text. No
                ' parameters are bound and no WHERE is stripped, so the handling of an empty
                ' sDtOnline rests with that builder.
                _oComandoOnline.CommandText = CommandSql.Reducao(ProPublicas.sCodLoja, sDtOnline)

                If _oAdo.GenericReadSql(oDtbRet, _oComandoOnline, "TB_REDUCAO", Nothing, True) Then

                    If oDtbRet.Rows.Count > 0 Then

                        sLinha += "Dado(s) Encontrado(s) " & oDtbRet.Rows.Count & "." & vbCrLf

                        For iFor As Integer = 0 To oDtbRet.Rows.Count - 1 Step 1

                            Mensagem("Reducao" & iFor + 1 & " De " & oDtbRet.Rows.Count, False, False)

                            Dim oDtr As DataRow = oDtbRet.Rows(iFor)

                            strProduto = New ClassEstrutura.TB_REDUCAO

                            ' Both key columns must be non-NULL; a row missing either one is
                            ' skipped without a log line.
                            If oDtr("COD_PRODUTO") IsNot DBNull.Value AndAlso oDtr("COD_LOJA") IsNot DBNull.Value Then

                                strProduto.sCOD_PRODUTO = oDtr("COD_PRODUTO")

                                strProduto.sCOD_LOJA = oDtr("COD_LOJA")
                                strProduto.sCOD_SITUACAO = oDtr("COD_SITUACAO").ToString
                                strProduto.sSTS_REDUCAO = oDtr("STS_REDUCAO").ToString
                                strProduto.sCOD_TRIBUTACAO = oDtr("COD_TRIBUTACAO").ToString
                                strProduto.dPER_TRIBUTACAO = oDtr("PER_TRIBUTACAO")
                                strProduto.dPER_REDUCAO = oDtr("PER_REDUCAO")
                                strProduto.sUF = oDtr("UF")

                                ' The first rejected row ends the call with False and no REDUCAO
                                ' marker.
                                If Not ClassLocal.VerificaReducao(strProduto) Then
                                    sLinha += "Verifica TB_REDUCAO ERRO  => COD_PRODUTO:" & strProduto.sCOD_PRODUTO & vbCrLf
                                    Exit Try
                                End If

                            End If

                            oDtr = Nothing

                        Next

                        ' This marker is written only when at least one row was read and all of
                        ' them passed.
                        _oComandoOnline.CommandText = CommandSql.Update_Down(ProPublicas.sCodLoja, "REDUCAO", sGetDate, _sVersao)
                        _oAdo.GenericExecSqlNonQuery(_oComandoOnline, False, False, True, True)

                    End If

                End If

                AtuReducao = True

            End If

        Catch ex As System.Threading.ThreadAbortException

        Catch ex As Exception

            sLinha += "Erro AtuReducao:" & vbCrLf & ex.Message & vbCrLf

            Throw New Exception("Erro AtuReducao" & vbCrLf & ex.Message)

        End Try

    End Function

    ''' <summary>
    ''' First applies server-side deletions of promotions and promotion products. Then it loads this
    ''' store's promotions, each with its product or line details. Returns True only when the
    ''' promotion query gave at least one row and every promotion and detail row was accepted; only
    ''' then does Finally write the PROMOCAO marker.
    ''' </summary>
    Private Function AtuPromocao(ByRef sLinha As String, sGetDate As String, sDtOnline As String) As Boolean

        Dim oDtbRet As New DataTable
        Dim oDtbRetLinha As New DataTable
        Dim oDtbRetProduto As New DataTable

        Dim strProduto As ClassEstrutura.TB_PROMOCAO
        strProduto = New ClassEstrutura.TB_PROMOCAO

        Dim strProdutoLinha As ClassEstrutura.TB_PROMO_PRODUTO
        strProdutoLinha = New ClassEstrutura.TB_PROMO_PRODUTO

        ' Collects one Update_Deletado statement for each deletion that was applied locally; all
        ' of them run as a single batch after both deletion passes.
        Dim strWhere As String = String.Empty.ToCharArray

        AtuPromocao = False

        Try

            Mensagem("Promoção", False, False)

            sLinha += "Verificando Banco AtuPromocao." & vbCrLf

            _strGeral = New Conexao.Util.Server

            _bOnline = VerOn(_oComandoOnline, False)

            sLinha += "Conectado Banco AtuPromocao = " & _bOnline & vbCrLf

            If _bOnline Then


                ' Pass 1 handles deleted promotions. Each one is removed locally by COD_DELETADO
                ' and COD_LOJA with the flag False. Its acknowledgement is queued only when
                ' DeletaPromocao returns True.
                _oComandoOnline.CommandText = CommandSql.DadosDeletado(CommandSql.TipoDeletado.PROMOCAO, False)
                oDtbRetProduto = New DataTable

                If _oAdo.GenericReadSql(oDtbRetProduto, _oComandoOnline, "PROMOCAO", Nothing, True) Then
                    If oDtbRetProduto.Rows.Count > 0 Then
                        For iFor As Integer = 0 To oDtbRetProduto.Rows.Count - 1

                            Dim iCodAlternativo As Integer = 0
                            Dim iCodAuxLoja As Integer = 0

                            If ClassLocal.DeletaPromocao(oDtbRetProduto.Rows(iFor)("COD_DELETADO"), oDtbRetProduto.Rows(iFor)("COD_LOJA"), False, iCodAlternativo, iCodAuxLoja) Then
                                strWhere += CommandSql.Update_Deletado(ProPublicas.sCodLoja, _oData.DToS(oDtbRetProduto.Rows(iFor)("DTA_DELETADO")), oDtbRetProduto.Rows(iFor)("FLG_DELETADO"), oDtbRetProduto.Rows(iFor)("COD_DELETADO"), "")
                            End If

                        Next
                    End If
                End If

                ' Pass 2 handles deleted promotion products. They are keyed by COD_DELETADO and
                ' COD_AUXILIAR with the flag True, and COD_AUXILIAR is included in the
                ' acknowledgement.
                _oComandoOnline.CommandText = CommandSql.DadosDeletado(CommandSql.TipoDeletado.PRODUTO_PROMOCAO, False)
                oDtbRetProduto = New DataTable

                If _oAdo.GenericReadSql(oDtbRetProduto, _oComandoOnline, "PROMOCAO", Nothing, True) Then
                    If oDtbRetProduto.Rows.Count > 0 Then
                        For iFor As Integer = 0 To oDtbRetProduto.Rows.Count - 1

                            Dim iCodAlternativo As Integer = 0
                            Dim iCodAuxLoja As Integer = 0

                            ' COD_AUXILIAR_1 is parsed only when it holds a ';' after its first
                            ' character; otherwise both extra codes stay 0. The values from
                            ' RetString positions 1 and 2 are converted to Integer on assignment.
                            If oDtbRetProduto.Rows(iFor)("COD_AUXILIAR_1").ToString <> String.Empty AndAlso
                                oDtbRetProduto.Rows(iFor)("COD_AUXILIAR_1").ToString.IndexOf(";") > 0 Then
                                iCodAlternativo = Auxiliares.Publicas.objSTR.RetString(oDtbRetProduto.Rows(iFor)("COD_AUXILIAR_1").ToString, ";", 1)
                                iCodAuxLoja = Auxiliares.Publicas.objSTR.RetString(oDtbRetProduto.Rows(iFor)("COD_AUXILIAR_1").ToString, ";", 2)
                            End If

                            If ClassLocal.DeletaPromocao(oDtbRetProduto.Rows(iFor)("COD_DELETADO"), oDtbRetProduto.Rows(iFor)("COD_AUXILIAR"), True, iCodAlternativo, iCodAuxLoja) Then
                                strWhere += CommandSql.Update_Deletado(ProPublicas.sCodLoja, _oData.DToS(oDtbRetProduto.Rows(iFor)("DTA_DELETADO")), oDtbRetProduto.Rows(iFor)("FLG_DELETADO"), oDtbRetProduto.Rows(iFor)("COD_DELETADO"), oDtbRetProduto.Rows(iFor)("COD_AUXILIAR"))
                            End If

                        Next
                    End If
                End If

                ' Runs the whole acknowledgement batch in one call and logs the executed text only
                ' when GenericExecSqlNonQuery reports success.
                If strWhere <> String.Empty Then
                    _oComandoOnline.CommandText = strWhere
                    If _oAdo.GenericExecSqlNonQuery(_oComandoOnline, True, False, True, True) Then
                        sLinha += "Atualiza Deleta Dado(s) Promocao: " & vbNewLine & _oComandoOnline.CommandText
                    End If
                End If

                ' On a full run, DeletaPromocao is called with an empty code for this store before
                ' the promotions are read again.
                If sDtOnline = String.Empty Then
                    ClassLocal.DeletaPromocao(String.Empty, ProPublicas.sCodLoja, False, 0, 0)
                End If

                ' The Boolean tells CommandSql.Promocao whether this is an incremental query.
                ' @DTAULTALTERACAO is bound only in that case.
                _oComandoOnline.CommandText = CommandSql.Promocao(sDtOnline <> String.Empty)
                With _oComandoOnline.Parameters
                    .Clear()
                    .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                    If sDtOnline <> String.Empty Then
                        .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                    End If
                End With

                ' A failed read or zero promotion rows sets False, so no PROMOCAO marker is
                ' written even though deletions above may already be acknowledged.
                If _oAdo.GenericReadSql(oDtbRet, _oComandoOnline, "PROMOCAO", Nothing, True) AndAlso oDtbRet.Rows.Count > 0 Then

                    sLinha += "Banco = " & _strGeral.sBD & " IP = " & _strGeral.sIP & " Promocao." & vbCrLf

                    sLinha += "Dado(s) Encontrado(s) " & oDtbRet.Rows.Count & " Promocao." & vbCrLf

                    For iFor As Integer = 0 To oDtbRet.Rows.Count - 1 Step 1

                        Mensagem("Promoção " & iFor + 1 & " De " & oDtbRet.Rows.Count, False, False)

                        Dim oDtr As DataRow = oDtbRet.Rows(iFor)

                        strProduto = New ClassEstrutura.TB_PROMOCAO

                        ' A NULL COD_PROMOCAO skips the row and its details. Validity dates are
                        ' formatted with _oData.DToST only when present.
                        If oDtr("COD_PROMOCAO") IsNot DBNull.Value Then
                            strProduto.sCOD_PROMOCAO = oDtr("COD_PROMOCAO")
                            strProduto.sDSC_PROMOCAO = oDtr("DSC_PROMOCAO").ToString

                            If oDtr("DTA_FIMVAL") IsNot DBNull.Value Then strProduto.sDTA_FIMVAL = _oData.DToST(oDtr("DTA_FIMVAL"), False)
                            If oDtr("DTA_INIVAL") IsNot DBNull.Value Then strProduto.sDTA_INIVAL = _oData.DToST(oDtr("DTA_INIVAL"), False)

                            strProduto.sFLAG_CLI = oDtr("FLAG_CLI").ToString
                            strProduto.sFLAG_CRM = oDtr("FLAG_CRM").ToString
                            strProduto.sFLAG_IDENTIFICA = oDtr("FLAG_IDENTIFICA").ToString

                            strProduto.sSTATUS_PROMOCAO = oDtr("STATUS_PROMOCAO").ToString
                            strProduto.sFLAG_TABELA = oDtr("FLAG_TABELA").ToString
                            strProduto.sFLAG_PROMOCAO = oDtr("FLAG_PROMOCAO").ToString
                            strProduto.sFLAG_SHARE = oDtr("FLAG_SHARE").ToString

                            strProduto.dPER_INDICE = oDtr("PER_INDICE")

                            strProduto.sFLAG_ECOMMERCE = oDtr("FLAG_ECOMMERCE")

                            ' bShare is True only for an exact "S". The FLAG_TABELA test below
                            ' upper-cases its value first.
                            Dim bShare As Boolean = oDtr("FLAG_SHARE").ToString = "S"

                            If Not ClassLocal.VerificaPromocao(strProduto, bShare) Then
                                sLinha += "Verifica TB_PROMOCAO ERRO  => COD_PROMOCAO:" & strProduto.sCOD_PROMOCAO & vbCrLf
                                Exit Try
                            End If

                            ' FLAG_TABELA "L" (any case) selects line details through
                            ' Promocao_Linha for this promotion. Any other value uses
                            ' Promocao_Produto, built with the store code. Both queries get
                            ' @CODPROMOCAO.
                            Dim bLinha As Boolean = strProduto.sFLAG_TABELA.ToString.ToUpper = "L"

                            If bLinha Then
                                _oComandoOnline.CommandText = CommandSql.Promocao_Linha(strProduto.sCOD_PROMOCAO, sDtOnline <> String.Empty)
                            Else
                                _oComandoOnline.CommandText = CommandSql.Promocao_Produto(ProPublicas.sCodLoja, sDtOnline <> String.Empty)
                            End If

                            oDtbRetLinha = New DataTable

                            With _oComandoOnline.Parameters
                                .Clear()
                                .AddWithValue("@CODPROMOCAO", strProduto.sCOD_PROMOCAO)
                                If sDtOnline <> String.Empty Then
                                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                                End If
                            End With

                            If _oAdo.GenericReadSql(oDtbRetLinha, _oComandoOnline, "TB_PROMO_PRODUTO", Nothing, True) Then

                                If oDtbRetLinha.Rows.Count > 0 Then

                                    sLinha += "Dado(s) Encontrado(s) " & oDtbRetLinha.Rows.Count & " Promoção Produto" & vbCrLf

                                    ' This detail loop waits 5 ms on every tenth row but does not
                                    ' pump messages.
                                    For iFor1 As Integer = 0 To oDtbRetLinha.Rows.Count - 1 Step 1
                                        If iFor1 Mod 10 = 0 Then
                                            Threading.Thread.Sleep(5)
                                        End If
                                        Dim oDtr1 As DataRow = oDtbRetLinha.Rows(iFor1)

                                        strProdutoLinha = New ClassEstrutura.TB_PROMO_PRODUTO

                                        If oDtr1("COD_PRODUTO") IsNot DBNull.Value AndAlso oDtr1("COD_PROMOCAO") IsNot DBNull.Value Then

                                            strProdutoLinha.sCOD_PROMOCAO = oDtr1("COD_PROMOCAO")
                                            strProdutoLinha.sCOD_PRODUTO = oDtr1("COD_PRODUTO")
                                            strProdutoLinha.sSTATUS_PRODUTO = oDtr1("STATUS_PRODUTO").ToString
                                            strProdutoLinha.dNRO_DESCONTO = oDtr1("NRO_DESCONTO")
                                            strProdutoLinha.dVLR_FINAL = oDtr1("VLR_FINAL")

                                            ' Line promotions carry no buy or pay quantities, so
                                            ' both are set to 0. Product promotions read QTD_PAGUE
                                            ' and QTD_COMPRE from the row.
                                            If bLinha Then
                                                strProdutoLinha.dQTD_PAGUE = 0
                                                strProdutoLinha.dQTD_COMPRE = 0
                                            Else
                                                strProdutoLinha.dQTD_PAGUE = oDtr1("QTD_PAGUE")
                                                strProdutoLinha.dQTD_COMPRE = oDtr1("QTD_COMPRE")
                                            End If
                                            ' The logged True/False comes from its own call, so
                                            ' VerificaPromoPrd runs twice for each detail row, and
                                            ' the test on the next line uses the second result.
                                            sLinha += "Verifica TB_PROMO_PRODUTO " & ClassLocal.VerificaPromoPrd(strProdutoLinha, bLinha) & vbCrLf
                                            If Not ClassLocal.VerificaPromoPrd(strProdutoLinha, bLinha) Then
                                                sLinha += "Verifica TB_PROMO_PRODUTO ERRO  => COD_PROMOCAO:" & strProdutoLinha.sCOD_PROMOCAO & " => COD_PRODUTO:" & strProdutoLinha.sCOD_PRODUTO & vbCrLf
                                                Exit Try
                                            End If

                                        End If

                                        oDtr1 = Nothing

                                    Next

                                End If

                            End If
                        End If

                        oDtr = Nothing
                    Next

                    ' Reached only after every promotion was processed; any Exit Try above leaves
                    ' the result False.
                    AtuPromocao = True

                Else

                    AtuPromocao = False

                End If

            End If

        Catch ex As System.Threading.ThreadAbortException

        Catch ex As Exception

            sLinha += "Promoção Erro: " & vbCrLf & ex.Message

            Throw New Exception("Erro AtuPromocao" & vbCrLf & ex.Message)

        Finally

            ' Finally runs on success, on Exit Try and on rethrow. The marker is written only when
            ' AtuPromocao is True, which means full success.
            If AtuPromocao Then

                _oComandoOnline.CommandText = CommandSql.Update_Down(ProPublicas.sCodLoja, "PROMOCAO", sGetDate, _sVersao)
                _oAdo.GenericExecSqlNonQuery(_oComandoOnline, False, False, True, True)

            End If

        End Try

    End Function

    ''' <summary>
    ''' Copies prescription-type rows (code, description, store, system user) into the local base.
    ''' It sends the query even when VerOn reports offline. Returns True unless a row is rejected or
    ''' an exception occurs, and writes no download marker.
    ''' </summary>
    Private Function AtuReceituario(ByRef sLinha As String, sDtOnline As String) As Boolean

        Dim oDtbRet As New DataTable

        Dim stcTipoReceituario As ClassEstrutura.TB_RECEITUARIO

        stcTipoReceituario = New ClassEstrutura.TB_RECEITUARIO

        Try

            AtuReceituario = False

            Mensagem("Tipo Receituario", False, False)

            _bOnline = VerOn(_oComandoOnline, False)
            _oComandoOnline.CommandText = CommandSql.TipoReceituario

            ' Uses the same date binding, or WHERE stripping on a full run, as AtuPrdRel.
            If sDtOnline <> String.Empty Then
                With _oComandoOnline.Parameters
                    .Clear()
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                End With
            ElseIf _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE") >= 0 Then
                _oComandoOnline.CommandText = _oComandoOnline.CommandText.Substring(0, _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE"))
            End If

            If _oAdo.GenericReadSql(oDtbRet, _oComandoOnline, "TB_RECEITUARIO", Nothing, True) Then

                If oDtbRet.Rows.Count > 0 Then

                    sLinha += "Dado(s) Encontrado(s) " & oDtbRet.Rows.Count & "." & vbCrLf

                    For iFor As Integer = 0 To oDtbRet.Rows.Count - 1 Step 1

                        Mensagem("Tipo Receituario " & iFor + 1 & " De " & oDtbRet.Rows.Count, False, False)

                        Dim oDtr As DataRow = oDtbRet.Rows(iFor)

                        stcTipoReceituario = New ClassEstrutura.TB_RECEITUARIO

                        ' Only COD_RECEITUARIO is tested for NULL. DSC_RECEITUARIO is assigned
                        ' without ToString, while COD_LOJA and COD_USUARIO_SISTEMA go through it.
                        If oDtr("COD_RECEITUARIO") IsNot DBNull.Value Then

                            stcTipoReceituario.sCOD_RECEITUARIO = oDtr("COD_RECEITUARIO")
                            stcTipoReceituario.sDSC_RECEITUARIO = oDtr("DSC_RECEITUARIO")
                            stcTipoReceituario.sCOD_LOJA = oDtr("COD_LOJA").ToString
                            stcTipoReceituario.sCOD_USUARIO_SISTEMA = oDtr("COD_USUARIO_SISTEMA").ToString

                            ' A rejected row exits before AtuReceituario = True, so the call
                            ' returns False.
                            If Not ClassLocal.VerificaReceituario(stcTipoReceituario) Then
                                sLinha += "Verifica TB_RECEITUARIO ERRO  => COD_RECEITUARIO:" & stcTipoReceituario.sCOD_RECEITUARIO & vbCrLf
                                Exit Try
                            End If

                        End If

                        oDtr = Nothing

                    Next

                End If

            End If

            AtuReceituario = True

        Catch ex As System.Threading.ThreadAbortException

        Catch ex As Exception
            sLinha += "Erro AtuReceituario:" & vbCrLf & ex.Message & vbCrLf
            Throw New Exception("Erro AtuReceituario" & vbCrLf & ex.Message)

        End Try

    End Function

#End Region

End Class
