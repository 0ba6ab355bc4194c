' Downloads reference tables (blocked product lines, product lines, lots, mileage prizes, MVA, NFe
' status and NFe registry) from the database reached through _oComandoOnline and passes each row
' to the matching ClassLocal.Verifica method. Every Atu method follows the same path: VerOn
' refreshes _bOnline, a CommandSql builder fills the shared command, _oAdo.GenericReadSql loads a
' DataTable, and each row is copied into a ClassEstrutura record. The first record rejected by
' Verifica ends the method with False. sLinha is passed ByRef and collects a running text log
' across calls. An empty sDtOnline means a full read with no date filter, while a date limits the
' read to rows changed since then.
Imports Conexao
Imports Auxiliares
Imports Almevik
Imports Conexao.ADOSeven
Imports Conexao.Util

Partial Public Class FormSol001
    Inherits System.Windows.Forms.Form

#Region " ATUALIZA TABLES"

#Region " ATUALI TABELAS DOWNLOAD "
    ''' <summary>
    ''' Copies the store's blocked product lines into the local check. It returns False when offline
    ''' or when a row is rejected. It returns True once the read ends, even if the read failed or
    ''' found no rows. sGetDate is used only to stamp the download mark.
    ''' </summary>
    Private Function AtuLinhaBloq(ByRef sLinha As String, ByVal sGetDate As String, ByVal sDtOnline As String) As Boolean

        Dim dt As New DataTable
        Dim oLinhaBloq As New ClassEstrutura.TB_LINHA_BLOQUEADA

        AtuLinhaBloq = False

        Try

            Mensagem("LinhaBloqueada", , )

            ' Cleared before the connection check. The database and IP written to the log are read
            ' from it only after VerOn reports the connection online.
            _strGeral = Nothing
            _bOnline = VerOn(_oComandoOnline)
            sLinha = sLinha & "Conectado Banco AtuLinhaBloq = " & _bOnline & vbNewLine

            ' When offline nothing is read and the function keeps its initial False. The only
            ' trace is the "Conectado" log line above.
            If _bOnline = True Then

                sLinha = sLinha & "Banco = " & _strGeral.sBD & " IP = " & _strGeral.sIP & "." & vbNewLine
                ' The flag tells the builder whether to include the date filter. @DTAULTALTERACAO
                ' is added below under the same test, so the query text and the parameter list
                ' stay in step. @CODLOJA is always sent.
                _oComandoOnline.CommandText = CommandSql.LinhaBloqueada(sDtOnline <> String.Empty)

                With _oComandoOnline.Parameters
                    .Clear()
                    .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                    If sDtOnline <> String.Empty Then
                        .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                    End If
                End With

                ' A failed read skips the loop and the download mark, but still falls through to
                ' the True result below.
                If _oAdo.GenericReadSql(dt, _oComandoOnline, "BLOQUEADA") Then
                    If dt.Rows.Count() > 0 Then

                        sLinha = sLinha & "Dado(s) Encontrado(s) " & dt.Rows.Count() & "." & vbNewLine

                        For i As Integer = 0 To dt.Rows.Count() - 1

                            Mensagem("LinhaBloqueada " & i + 1 & " De " & dt.Rows.Count(), , )

                            ' Runs on rows 0, 10, 20 and so on: a 10 ms pause plus DoEvents lets
                            ' the form repaint and show the progress message during long loops.
                            If i Mod 10 = 0 Then
                                System.Threading.Thread.Sleep(10)
                                System.Windows.Forms.Application.DoEvents()
                            End If

                            With dt.Rows(i)

                                ' Assigning Nothing resets the record to its defaults. Fields left
                                ' unset for this row therefore cannot keep values from the
                                ' previous one.
                                oLinhaBloq = Nothing
                                ' Rows missing any of the three key columns are skipped silently.
                                ' Status and user are assigned as read, with no null test.
                                If .Item("COD_CLIENTE") IsNot DBNull.Value AndAlso
                                        .Item("COD_LINHA_PRODUTO") IsNot DBNull.Value AndAlso
                                        .Item("COD_LOJA") IsNot DBNull.Value Then

                                    oLinhaBloq.sCOD_CLIENTE = .Item("COD_CLIENTE")
                                    oLinhaBloq.sCOD_LINHA_PRODUTO = .Item("COD_LINHA_PRODUTO")
                                    oLinhaBloq.sCOD_LOJA = .Item("COD_LOJA")
                                    oLinhaBloq.sSTS_LINHA_BLOQUEADA = .Item("STS_LINHA_BLOQUEADA")
                                    oLinhaBloq.sCOD_USUARIO_SISTEMA = .Item("COD_USUARIO_SISTEMA")

                                    ' The first rejected row logs its line and client codes and
                                    ' returns False. Rows after it are not processed, and the
                                    ' table is not marked as downloaded.
                                    If ClassLocal.VerificaLinhaBloq(oLinhaBloq) = False Then
                                        sLinha = sLinha & "Verifica TB_LINHA_BLOQUEADA ERRO  => COD_LINHA_PRODUTO:" & oLinhaBloq.sCOD_LINHA_PRODUTO & " => COD_CLIENTE:" & oLinhaBloq.sCOD_CLIENTE & vbNewLine
                                        Exit Function
                                    End If

                                End If

                            End With

                        Next

                        '--Marca as tabelas como baixada|
                        _oComandoOnline.CommandText = CommandSql.Update_Down(ProPublicas.sCodLoja, "DBCLILH", sGetDate, _sVersao)
                        ' Reached only when at least one row came back and every row passed
                        ' verification. The mark records the store, table tag "DBCLILH", sGetDate
                        ' and _sVersao. Its result is not checked.
                        _oAdo.GenericExecSqlNonQuery(_oComandoOnline)

                    End If

                End If

                ' True means the read finished while online. Zero rows also gives True.
                AtuLinhaBloq = True

            End If

        Catch tae As System.Threading.ThreadAbortException
        Catch e As Exception

            ' The message goes into the log first, then a new exception carrying only the message
            ' text is raised for the caller. The abort exception above is kept out of this
            ' handler, so it is neither logged nor wrapped.
            sLinha = sLinha & "ERRO AtuLinhaBloq: " & vbNewLine & e.Message & vbNewLine
            Throw New Exception("Erro AtuLinhaBloq" & vbNewLine & e.Message)

        End Try

    End Function
    ''' <summary>
    ''' Copies product lines, which have no store filter. Unlike the blocked-line method, it writes
    ''' no download mark.
    ''' </summary>
    Private Function AtuLinhaPrd(ByRef sLinha As String, ByVal sDtOnline As String) As Boolean

        Dim dt As New DataTable
        Dim oLinhaPrd As New ClassEstrutura.TB_LINHA_PRODUTO

        AtuLinhaPrd = False

        Try

            Mensagem("Linha Produto", , )

            ' _strGeral is read before VerOn here, so the logged database and IP are whatever the
            ' previous call left in it.
            sLinha = sLinha & "Banco = " & _strGeral.sBD & " IP = " & _strGeral.sIP & "." & vbNewLine

            ' _bOnline is refreshed, but this method goes on to the read whatever its value.
            _bOnline = VerOn(_oComandoOnline)
            _oComandoOnline.CommandText = CommandSql.Linha_Produto()

            ' A date adds the parameter. With no date, everything from the first "WHERE" onward
            ' (found case-insensitively) is cut off. For example, "SELECT ... FROM T WHERE
            ' DTA_ULT_ALTERACAO >= @DTAULTALTERACAO" becomes "SELECT ... FROM T ", which reads
            ' every row. Any clause after WHERE is dropped as well.
            If sDtOnline <> String.Empty Then
                With _oComandoOnline.Parameters
                    .Clear()
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                End With
            Else

                If _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE") >= 0 Then
                    _oComandoOnline.CommandText = _oComandoOnline.CommandText.Substring(0, _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE"))
                End If

            End If

            If _oAdo.GenericReadSql(dt, _oComandoOnline, "TB_LINHA_PRODUTO") Then

                If dt.Rows.Count() > 0 Then

                    sLinha = sLinha & "Dado(s) Encontrado(s) " & dt.Rows.Count() & "." & vbNewLine

                    For i As Integer = 0 To dt.Rows.Count() - 1

                        Mensagem("Linha " & i + 1 & " De " & dt.Rows.Count(), , )

                        If i Mod 10 = 0 Then
                            System.Threading.Thread.Sleep(10)
                            System.Windows.Forms.Application.DoEvents()
                        End If

                        With dt.Rows(i)


                            oLinhaPrd = Nothing
                            ' Only code and description are required. The discount percentage is
                            ' assigned as read.
                            If .Item("COD_LINHA_PRODUTO") IsNot DBNull.Value AndAlso
                                        .Item("DSC_LINHA_PRODUTO") IsNot DBNull.Value Then

                                oLinhaPrd.sCOD_LINHA_PRODUTO = .Item("COD_LINHA_PRODUTO")
                                oLinhaPrd.sDSC_LINHA_PRODUTO = .Item("DSC_LINHA_PRODUTO")
                                ' ToString turns a null discount flag into an empty string instead
                                ' of failing the assignment.
                                oLinhaPrd.sFLAG_DESCONTO = .Item("FLAG_DESCONTO").ToString
                                oLinhaPrd.dPER_DESCONTO = .Item("PER_DESCONTO")

                                If ClassLocal.VerificaLinhaPrd(oLinhaPrd) = False Then
                                    sLinha = sLinha & "Verifica TB_LINHA_PRODUTO ERRO  => COD_LINHA_PRODUTO:" & oLinhaPrd.sCOD_LINHA_PRODUTO & vbNewLine
                                    Exit Function
                                End If

                            End If

                        End With

                    Next

                End If

            End If

            ' Reached after a read with no rejected row, including a failed read or an empty
            ' result.
            AtuLinhaPrd = True

        Catch tae As System.Threading.ThreadAbortException
        Catch e As Exception

            sLinha = sLinha & "Erro AtuLinhaPrd:" & vbNewLine & e.Message & vbNewLine
            Throw New Exception("Erro AtuLinhaPrd" & vbNewLine & e.Message)

        End Try

    End Function
    ''' <summary>
    ''' Copies the store's lots. A full read (no sDtOnline) is recorded as an occurrence. bStLote is
    ''' then passed as True on the first verified row only. A complete pass marks "PRDVENC" as
    ''' downloaded.
    ''' </summary>
    Private Function AtuLote(ByRef sLinha As String, ByVal sGetDate As String, ByVal sDtOnline As String) As Boolean

        Dim dt As New DataTable
        Dim oLote As New ClassEstrutura.TB_LOTE
        ' Starts False. It becomes True only on a full read and goes back to False after the first
        ' row that passes verification.
        Dim bStLote As Boolean = False '--Informa que não tem lote 

        AtuLote = False

        Try

            Mensagem("Lote", , )

            _strGeral = Nothing

            sLinha = sLinha & "Verificando Banco AtuLote." & vbNewLine
            _bOnline = VerOn(_oComandoOnline)
            sLinha = sLinha & "Conectado Banco AtuLote = " & _bOnline & vbNewLine

            If _bOnline = True Then

                sLinha = sLinha & "Banco = " & _strGeral.sBD & " IP = " & _strGeral.sIP & "." & vbNewLine

                _bOnline = VerOn(_oComandoOnline)
                ' As with blocked lines, the flag and the optional @DTAULTALTERACAO parameter are
                ' chosen by the same test.
                _oComandoOnline.CommandText = CommandSql.AtuaLote(sDtOnline <> String.Empty)

                With _oComandoOnline.Parameters
                    .Clear()
                    .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                    If sDtOnline <> String.Empty Then
                        .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                    Else
                        ' On a full read, the occurrence is logged with sGetDate and the store and
                        ' user codes. bStLote then flags the first row sent to VerificaPrdLote.
                        bStLote = True  '--Informa que não tem lote 
                        Util.Registra_Ocor("TB_LOTE SEM DATA PARA BAIXAR", sGetDate, ProPublicas.sCodLoja, "S", ProPublicas.sCodLoja, ProPublicas.sUser, Nothing)
                    End If
                End With

                If _oAdo.GenericReadSql(dt, _oComandoOnline, "TB_LOTE") Then
                    If dt.Rows.Count() > 0 Then

                        sLinha = sLinha & "Dado(s) Encontrado(s) " & dt.Rows.Count() & "." & vbNewLine

                        For i As Integer = 0 To dt.Rows.Count() - 1

                            Mensagem("Lote " & i + 1 & " De " & dt.Rows.Count(), , )

                            If i Mod 10 = 0 Then
                                System.Threading.Thread.Sleep(10)
                                System.Windows.Forms.Application.DoEvents()
                            End If

                            With dt.Rows(i)

                                oLote = Nothing
                                ' Six columns must be non-null for a row to be used. The two
                                ' quantities are not checked and are assigned as read.
                                If .Item("NRO_LOTE") IsNot DBNull.Value AndAlso
                                        .Item("COD_PRODUTO") IsNot DBNull.Value AndAlso
                                        .Item("COD_LOJA") IsNot DBNull.Value AndAlso
                                        .Item("NRO_MOVIMENTACAO") IsNot DBNull.Value AndAlso
                                        .Item("DTA_MOVIMENTACAO") IsNot DBNull.Value AndAlso
                                        .Item("STATUS_LOTE") IsNot DBNull.Value Then

                                    oLote.sNRO_LOTE = .Item("NRO_LOTE")
                                    oLote.sCOD_PRODUTO = .Item("COD_PRODUTO")
                                    oLote.sCOD_LOJA = .Item("COD_LOJA")
                                    oLote.sNRO_MOVIMENTACAO = .Item("NRO_MOVIMENTACAO")
                                    oLote.sSTATUS_LOTE = .Item("STATUS_LOTE")
                                    ' Dates are converted with CDate and then formatted to text by
                                    ' _oData.DToST. The record holds strings, not dates.
                                    oLote.sDTA_MOVIMENTACAO = _oData.DToST(CDate(.Item("DTA_MOVIMENTACAO")), False)
                                    oLote.dQTA_LOTE = .Item("QTA_LOTE")
                                    oLote.dQTA_ENTRADA = .Item("QTA_ENTRADA")
                                    ' Expiry and manufacture dates are optional. When null they
                                    ' keep the default from the reset above.
                                    If .Item("DTA_VENCIMENTO") IsNot DBNull.Value Then
                                        oLote.sDTA_VENCIMENTO = _oData.DToST(CDate(.Item("DTA_VENCIMENTO")), False)
                                    End If
                                    If .Item("DTA_FABRICACAO") IsNot DBNull.Value Then
                                        oLote.sDTA_FABRICACAO = _oData.DToST(CDate(.Item("DTA_FABRICACAO")), False)
                                    End If

                                    ' A rejection logs the lot key, shows a message naming the lot
                                    ' and product, and returns False without the download mark.
                                    If ClassLocal.VerificaPrdLote(oLote, bStLote) = False Then
                                        sLinha = sLinha & "Verifica TB_LOTE ERRO  => NRO_LOTE:" & oLote.sNRO_LOTE & " => COD_PRODUTO:" & oLote.sCOD_PRODUTO & " => NRO_MOVIMENTACAO:" & oLote.sNRO_MOVIMENTACAO & " => DTA_MOVIMENTACAO:" & oLote.sDTA_MOVIMENTACAO & vbNewLine
                                        Mensagem("Não Foi Possível Gravar Lote " & oLote.sNRO_LOTE & " do Produto " & oLote.sCOD_PRODUTO & ".", True, )
                                        Exit Function
                                    End If

                                    ' Clears the flag after the first accepted row, so on a full
                                    ' read only one VerificaPrdLote call receives True.
                                    If bStLote = True Then
                                        bStLote = False
                                    End If

                                End If

                            End With

                        Next

                        '--Marca as tabelas como baixada|
                        _oComandoOnline.CommandText = CommandSql.Update_Down(ProPublicas.sCodLoja, "PRDVENC", sGetDate, _sVersao)
                        ' The download mark for lots. Like the blocked-line mark, it runs only
                        ' when rows came back and all were accepted.
                        _oAdo.GenericExecSqlNonQuery(_oComandoOnline)

                    End If

                End If

                AtuLote = True

            End If

        Catch tae As System.Threading.ThreadAbortException
        Catch e As Exception

            sLinha = sLinha & "ERRO AtuLote: " & vbNewLine & e.Message & vbNewLine
            Throw New Exception("Erro AtuLote" & vbNewLine & e.Message)

        End Try

    End Function
    ''' <summary>
    ''' Copies mileage prizes. The WHERE handling is the same as for product lines. There is no
    ''' pause or DoEvents in the loop, no row-count log and no download mark.
    ''' </summary>
    Private Function AtuMilhagemPremio(ByRef sLinha As String, ByVal sDtOnline As String) As Boolean

        Dim dt As New DataTable
        Dim oMILPREMIO As New ClassEstrutura.TB_MILHAGEM_PREMIO

        AtuMilhagemPremio = False

        Try

            Mensagem("Milhagem Premio", , )

            _bOnline = VerOn(_oComandoOnline)
            _oComandoOnline.CommandText = CommandSql.Milhagem_Premio()

            If sDtOnline <> String.Empty Then
                With _oComandoOnline.Parameters
                    .Clear()
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                End With
            Else

                ' With no date, the date filter is removed by cutting the text at the first
                ' "WHERE", as in AtuLinhaPrd.
                If _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE") >= 0 Then
                    _oComandoOnline.CommandText = _oComandoOnline.CommandText.Substring(0, _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE"))
                End If

            End If

            If _oAdo.GenericReadSql(dt, _oComandoOnline, "TB_MILHAGEM_PREMIO") Then

                If dt.Rows.Count() > 0 Then

                    For i As Integer = 0 To dt.Rows.Count() - 1

                        Mensagem("Milhagem Prêmio " & i + 1 & " De " & dt.Rows.Count(), , )

                        With dt.Rows(i)


                            oMILPREMIO = Nothing
                            ' Only the prize code is required. The description becomes an empty
                            ' string when null, and the quantity is assigned as read.
                            If .Item("COD_MILHAGEM_PREMIO") IsNot DBNull.Value Then

                                oMILPREMIO.sCOD_MILHAGEM_PREMIO = .Item("COD_MILHAGEM_PREMIO")
                                oMILPREMIO.sDSC_MILHAGEM_PREMIO = .Item("DSC_MILHAGEM_PREMIO").ToString()
                                oMILPREMIO.dQTD_MILHAGEM_PREMIO = .Item("QTD_MILHAGEM_PREMIO")

                                If ClassLocal.VerificaMilhaPremio(oMILPREMIO) = False Then
                                    sLinha = sLinha & "Verifica TB_MILHAGEM_PREMIO ERRO  => COD_ENDERECO_PRODUTO:" & oMILPREMIO.sCOD_MILHAGEM_PREMIO & vbNewLine
                                    Exit Function
                                End If

                            End If

                        End With

                    Next

                End If

            End If

            AtuMilhagemPremio = True

        Catch tae As System.Threading.ThreadAbortException
        Catch e As Exception

            sLinha = sLinha & "Erro AtuMilhagemPremio:" & vbNewLine & e.Message & vbNewLine
            Throw New Exception("Erro AtuMilhagemPremio" & vbNewLine & e.Message)

        End Try

    End Function
    ''' <summary>
    ''' Copies MVA percentages per store. The builder receives the date text itself, rather than a
    ''' flag, to decide whether to filter.
    ''' </summary>
    Private Function AtuMVA(ByRef sLinha As String, ByVal sDtOnline As String) As Boolean

        Dim dt As New DataTable
        Dim oMva As New ClassEstrutura.TB_MVA

        AtuMVA = False

        Try

            Mensagem("MVA", , )

            _bOnline = VerOn(_oComandoOnline)
            _oComandoOnline.CommandText = CommandSql.Mva_Produto(sDtOnline)

            ' Parameters are always cleared here, so a full read never carries a date left over
            ' from an earlier command.
            With _oComandoOnline.Parameters
                .Clear()
                If sDtOnline <> String.Empty Then
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                End If
            End With

            If _oAdo.GenericReadSql(dt, _oComandoOnline, "TB_MVA") Then

                If dt.Rows.Count() > 0 Then

                    sLinha = sLinha & "Dado(s) Encontrado(s) " & dt.Rows.Count() & "." & vbNewLine

                    For i As Integer = 0 To dt.Rows.Count() - 1

                        Mensagem("MVA " & i + 1 & " De " & dt.Rows.Count(), , )

                        If i Mod 10 = 0 Then
                            System.Threading.Thread.Sleep(10)
                            System.Windows.Forms.Application.DoEvents()
                        End If

                        With dt.Rows(i)


                            oMva = Nothing
                            ' Store and MVA code are required. The description defaults to an
                            ' empty string, and both percentages are assigned as read.
                            If .Item("COD_MVA") IsNot DBNull.Value AndAlso
                                        .Item("COD_LOJA") IsNot DBNull.Value Then

                                oMva.sCOD_LOJA = .Item("COD_LOJA")
                                oMva.sCOD_MVA = .Item("COD_MVA")
                                oMva.sDSC_MVA = .Item("DSC_MVA").ToString()
                                oMva.dPER_ESTADUAL = .Item("PER_ESTADUAL")
                                oMva.dPER_INTER_ESTADUAL = .Item("PER_INTER_ESTADUAL")

                                If ClassLocal.VerificaMVA(oMva) = False Then
                                    sLinha = sLinha & "Verifica TB_MVA ERRO  => COD_MVA:" & oMva.sCOD_MVA & vbNewLine
                                    Exit Function
                                End If

                            End If

                        End With

                    Next

                End If

            End If

            AtuMVA = True

        Catch tae As System.Threading.ThreadAbortException
        Catch e As Exception

            sLinha = sLinha & "Erro AtuMVA:" & vbNewLine & e.Message & vbNewLine
            Throw New Exception("Erro AtuMVA" & vbNewLine & e.Message)

        End Try

    End Function
#End Region

#Region " NFE VENDA "

    ''' <summary>
    ''' Copies the store's NFe status rows with no date filter. After a complete pass, the rows are
    ''' updated on the server with "N". The result starts as the Boolean default False, and no
    ''' Mensagem header is shown.
    ''' </summary>
    Private Function AtuNfe(ByRef sLinha As String) As Boolean
        Dim dt As New DataTable
        Dim oNFe As New ClassEstrutura.TB_NFE


        Try

            _bOnline = VerOn(_oComandoOnline)
            _oComandoOnline.CommandText = CommandSql.NFE()

            With _oComandoOnline.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
            End With

            If _oAdo.GenericReadSql(dt, _oComandoOnline, "TB_NFE") Then
                If dt.Rows.Count() > 0 Then

                    sLinha = sLinha & "Dado(s) Encontrado(s) " & dt.Rows.Count() & "." & vbNewLine

                    For i As Integer = 0 To dt.Rows.Count() - 1

                        Mensagem("NFE " & i + 1 & " De " & dt.Rows.Count(), , )

                        If i Mod 10 = 0 Then
                            System.Threading.Thread.Sleep(10)
                            System.Windows.Forms.Application.DoEvents()
                        End If

                        With dt.Rows(i)


                            ' No column is null-tested here. ToString turns a null into an empty
                            ' string before Trim, so every row goes to VerificaNfe.
                            oNFe = Nothing

                            oNFe.sCOD_LOJA = .Item("COD_LOJA").ToString().Trim()
                            oNFe.sCOD_USUARIO_SISTEMA = .Item("COD_USUARIO_SISTEMA").ToString().Trim()
                            oNFe.sNRO_MODELO = .Item("NRO_MODELO").ToString().Trim()
                            oNFe.sNRO_NFE = .Item("NRO_NFE").ToString().Trim()
                            oNFe.sNRO_SERIE = .Item("NRO_SERIE").ToString().Trim()
                            oNFe.sSTS_NFE = .Item("STS_NFE").ToString().Trim()

                        End With

                        ' Verification runs after the With block, once all six fields are filled.
                        ' A rejection returns False before the server update.
                        If ClassLocal.VerificaNfe(oNFe) = False Then
                            sLinha = sLinha & "Verifica TB_NFE ERRO  => NRO_NFE:" & oNFe.sNRO_NFE & vbNewLine
                            Exit Function
                        End If

                    Next

                    ' The @CODLOJA parameter added earlier is still attached to the command. If
                    ' this update fails, only a message is shown, and the method still returns
                    ' True.
                    _oComandoOnline.CommandText = CommandSql.UpdateNfe("N", ProPublicas.sCodLoja)
                    If _oAdo.GenericExecSqlNonQuery(_oComandoOnline, True) = False Then
                        Mensagem("Não Foi Possível Atualizar Data NFE !", True, )
                    End If

                End If
            End If

            AtuNfe = True

        Catch tae As System.Threading.ThreadAbortException
        Catch e As Exception

            sLinha = sLinha & "Erro AtuNFE:" & vbNewLine & e.Message & vbNewLine
            Throw New Exception("AtuNfe" & vbNewLine & e.Message)

        End Try


    End Function

#End Region
    ''' <summary>
    ''' Copies the NFe registry rows. Each record is stamped with the current store code instead of
    ''' a code read from the row.
    ''' </summary>
    Private Function AtuNFE_CAD(ByRef sLinha As String, ByVal sDtOnline As String) As Boolean

        Dim dt As New DataTable
        Dim oNFE As New ClassEstrutura.TB_NFE_CAD

        AtuNFE_CAD = False

        Try

            Mensagem("NFE_CAD", , )

            sLinha = sLinha & "Banco = " & _strGeral.sBD & " IP = " & _strGeral.sIP & "." & vbNewLine
            _bOnline = VerOn(_oComandoOnline)
            _oComandoOnline.CommandText = CommandSql.GerenciadorNFe()


            With _oComandoOnline.Parameters
                .Clear()
                If sDtOnline <> String.Empty Then
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                Else
                    ' This removes the filter only when the command text contains this exact,
                    ' case-sensitive string. Any other wording leaves the filter in the query with
                    ' no parameter supplied.
                    _oComandoOnline.CommandText = _oComandoOnline.CommandText.Replace("WHERE DTA_ULT_ALTERACAO >= @DTAULTALTERACAO", "")
                End If
            End With

            If _oAdo.GenericReadSql(dt, _oComandoOnline, "TB_NFE_CAD") Then

                If dt.Rows.Count() > 0 Then

                    sLinha = sLinha & "Dado(s) Encontrado(s) " & dt.Rows.Count() & "." & vbNewLine

                    For i As Integer = 0 To dt.Rows.Count() - 1

                        Mensagem("Gerenciador NFe " & i + 1 & " De " & dt.Rows.Count(), , )

                        With dt.Rows(i)


                            oNFE = Nothing
                            ' Only COD_NFE is required. The three text columns become empty
                            ' strings when null.
                            If .Item("COD_NFE") IsNot DBNull.Value Then

                                oNFE.sCOD_NFE = .Item("COD_NFE")
                                oNFE.sDSC_NFE = .Item("DSC_NFE").ToString()
                                oNFE.sSTATUS_NFE = .Item("STATUS_NFE").ToString()
                                oNFE.sDSC_DESCRICAO = .Item("DSC_DESCRICAO").ToString()
                                oNFE.sCOD_LOJA = ProPublicas.sCodLoja

                                If Not ClassLocal.VerificaNFE_CAD(oNFE) Then
                                    sLinha = sLinha & "Verifica TB_NFE_CAD ERRO  => COD_NFE:" & oNFE.sCOD_NFE & vbNewLine
                                    Exit Function
                                End If

                            End If

                        End With

                    Next

                End If

            End If

            ' As in the other methods, True covers a failed read and an empty result.
            AtuNFE_CAD = True

        Catch tae As System.Threading.ThreadAbortException
        Catch e As Exception

            sLinha = sLinha & "Erro AtuNFE_CAD:" & vbNewLine & e.Message & vbNewLine
            Throw New Exception("Erro AtuNFE_CAD" & vbNewLine & e.Message)

        End Try

    End Function

#End Region

End Class
