' Copies rows of TB_OCORRENCIA_ESTOQUE, TB_OPERACAO_FISCAL with TB_DADOS_OPERACAO,
' TB_ORIGEM_DOCUMENTO, TB_PBM, TB_PIS and TB_PLANO_CONTAS into local storage through ClassLocal.
' Each Atu method follows the same path. It shows progress through Mensagem and sets the shared
' _oComandoOnline text from CommandSql. It reads a DataTable with _oAdo.GenericReadSql, maps each
' row with a usable key, and passes it to a ClassLocal.Verifica routine. A non-empty sDtOnline
' limits the read to changed rows, while an empty one reads everything and in some methods first
' clears local data. The ByRef sLinha accumulates counts and error text across calls, and other
' exceptions are logged there and rethrown wrapped.
Imports System.Drawing.Imaging
Imports System.Data.SqlClient
Imports System.Threading
Partial Public Class FormSol001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one ClassEstrutura.TB_OCORRENCIA_ESTOQUE per row and hands it to
    ''' ClassLocal.VerificaOcorrenciaEst. It returns True when the read finishes, even when it
    ''' yields no rows or GenericReadSql returns False, and returns False as soon as a row is
    ''' rejected.
    ''' </summary>
    Private Function AtuOcorrenciaEstoque(ByRef sLinha As String, ByVal sDtOnline As String) As Boolean

        Dim bOk As Boolean
        Dim info As New DataTable
        Dim oDados As New ClassEstrutura.TB_OCORRENCIA_ESTOQUE

        Try
            bOk = False
            Call Mensagem("Ocorrencia De Estoque", False, False)

            ' VerOn's result is kept in the shared _bOnline field, but this method never checks it
            ' and runs the query either way.
            _bOnline = VerOn(_oComandoOnline, False)
            _oComandoOnline.CommandText = CommandSql.Ocorrencia_Estoque

            ' A non-empty sDtOnline makes this an incremental run. The query keeps its filter, and
            ' the date is bound to @DTAULTALTERACAO after the shared command's earlier parameters
            ' are cleared.
            If sDtOnline <> String.Empty Then
                With _oComandoOnline.Parameters
                    .Clear()
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                End With
            Else
                ' On a full run the text is cut at the first "WHERE", found case-insensitively, so
                ' the whole table comes back; e.g. "SELECT * FROM T WHERE D > @DTAULTALTERACAO"
                ' becomes "SELECT * FROM T ". Everything after that word is dropped too.
                If _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE") >= 0 Then
                    _oComandoOnline.CommandText = _oComandoOnline.CommandText.Substring(0, _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE"))
                End If
            End If

            If _oAdo.GenericReadSql(info, _oComandoOnline, "TABDIV", Nothing, True) Then
                If info.Rows.Count > 0 Then
                    sLinha &= "Dado(s) Encontrado(s) " & info.Rows.Count & "." & vbCrLf
                    For i As Integer = 0 To info.Rows.Count - 1
                        ' The counter is 1-based: index 0 of 25 rows shows "Ocorrencia Estoque 1
                        ' De 25".
                        Call Mensagem("Ocorrencia Estoque " & i + 1 & " De " & info.Rows.Count, False, False)
                        With info.Rows(i)
                            ' A fresh object per row, so no field from the previous row carries
                            ' over.
                            oDados = New ClassEstrutura.TB_OCORRENCIA_ESTOQUE
                            ' Rows missing either key column are skipped silently; they neither
                            ' count as an error nor stop the loop.
                            If Not .Item("COD_OCORRENCIA_ESTOQUE") Is DBNull.Value AndAlso Not .Item("TIP_OCORRENCIA_ESTOQUE") Is DBNull.Value Then
                                oDados.sCOD_OCORRENCIA_ESTOQUE = .Item("COD_OCORRENCIA_ESTOQUE")
                                oDados.sTIP_OCORRENCIA_ESTOQUE = .Item("TIP_OCORRENCIA_ESTOQUE")
                                oDados.sDSC_OCORRENCIA_ESTOQUE = .Item("DSC_OCORRENCIA_ESTOQUE")
                                ' The two flags go through ToString, so a DBNull there becomes an
                                ' empty string.
                                oDados.sFLAG_OPERACAO = .Item("FLAG_OPERACAO").ToString
                                oDados.sFLAG_PSICO = .Item("FLAG_PSICO").ToString

                                If Not ClassLocal.VerificaOcorrenciaEst(oDados) Then
                                    sLinha &= "Verifica TB_OCORRENCIA_ESTOQUE ERRO  => COD_OCORRENCIA_ESTOQUE:" & oDados.sCOD_OCORRENCIA_ESTOQUE & " => TIP_OCORRENCIA_ESTOQUE:" & oDados.sTIP_OCORRENCIA_ESTOQUE & vbCrLf
                                    ' Exit Function skips "bOk = True" and "Return bOk". The
                                    ' function's implicit return value is never assigned, so the
                                    ' caller gets False and the remaining rows are not processed.
                                    Exit Function
                                End If
                            End If
                        End With
                    Next
                End If
            End If
            ' Reached only when every keyed row was accepted or no rows came back.
            bOk = True
        Catch ex As ThreadAbortException
        Catch ex As Exception
            ' The empty ThreadAbortException handler above keeps thread aborts out of this path,
            ' and the runtime re-raises such an abort when that handler ends. Any other exception
            ' is appended to sLinha and rethrown as a new Exception that carries only the message
            ' text.
            sLinha &= "Erro AtuOcorrenciaEstoque:" & vbCrLf & ex.Message & vbCrLf
            Throw New Exception("Erro AtuOcorrenciaEstoque" & vbCrLf & ex.Message)
        End Try

        Return bOk

    End Function

    ''' <summary>
    ''' Loads fiscal operation classifications for the current store, then the operation data for
    ''' each classification.
    ''' </summary>
    Private Function AtuOperacaoFiscal(ByRef sLinha As String, ByVal sDtOnline As String) As Boolean

        Dim bOk As Boolean
        Dim infoOper As New DataTable
        Dim infoClassifica As New DataTable
        Dim infoProduto As New DataTable

        Try
            bOk = False
            Call Mensagem("Operação Fiscal", False, False)

            _bOnline = VerOn(_oComandoOnline, False)
            ' The date goes into the text builder as an argument, so no WHERE trimming happens
            ' here. @CODLOJA limits the rows to Almevik.ProPublicas.sCodLoja.
            _oComandoOnline.CommandText = CommandSql.OperacaoFiscalClassificacao(sDtOnline)

            With _oComandoOnline.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja)
            End With

            If _oAdo.GenericReadSql(infoClassifica, _oComandoOnline, "TB_OPERACAO_FISCAL", Nothing, True) Then
                If infoClassifica.Rows.Count > 0 Then
                    sLinha &= "Dado(s) Encontrado(s) " & infoClassifica.Rows.Count & "." & vbCrLf

                    ' Local fiscal operations for the store are deleted only on a full run and
                    ' only after the read returned at least one row. An empty online result
                    ' therefore leaves local data in place.
                    If sDtOnline = String.Empty Then
                        Call ClassLocal.DeletaOperacaoFiscal(Almevik.ProPublicas.sCodLoja)
                    End If

                    For i As Integer = 0 To infoClassifica.Rows.Count - 1
                        Call Mensagem("Operação Fiscal " & i + 1 & " De " & infoClassifica.Rows.Count, False, False)
                        With infoClassifica.Rows(i)
                            If Not .Item("COD_CLASSIFICACAO") Is DBNull.Value Then
                                ' bOk holds the result of the latest row with a classification
                                ' code, and the loop stops at the first failure. Null-code
                                ' rows do not change it.
                                bOk = ClassLocal.VerificaOperacaoFiscal(infoClassifica.Rows(i))
                                If Not bOk Then Exit For
                            End If
                        End With
                    Next

                    ' The second phase runs only when no row failed. With no rows at
                    ' all, bOk stays False and the method returns False.
                    If bOk Then
                        ' The command is reused with its @CODLOJA parameter still attached; only
                        ' the text changes.
                        _oComandoOnline.CommandText = CommandSql.OperacaoFiscalClasfis(sDtOnline)
                        If _oAdo.GenericReadSql(infoOper, _oComandoOnline, "TB_OPERACAO_FISCAL", Nothing, True) Then
                            If infoOper.Rows.Count > 0 Then
                                For i As Integer = 0 To infoOper.Rows.Count - 1
                                    Call Mensagem("Dados Operação " & i + 1 & " De " & infoOper.Rows.Count, False, False)
                                    ' A new table per classification, so VerificaDadosOperacao
                                    ' never receives the table read for the previous code.
                                    infoProduto = New DataTable
                                    With infoOper.Rows(i)
                                        ' The text is rebuilt for each row from that row's
                                        ' COD_CLASSIFICACAO and the store code.
                                        _oComandoOnline.CommandText = CommandSql.DadosOperacao(.Item("COD_CLASSIFICACAO"), Almevik.ProPublicas.sCodLoja)

                                        If _oAdo.GenericReadSql(infoProduto, _oComandoOnline, "TB_DADOS_OPERACAO", Nothing, True) Then
                                            ' A classification with no data rows is skipped and
                                            ' leaves bOk as it was. If no classification has data,
                                            ' the method returns True from phase one.
                                            If infoProduto.Rows.Count > 0 Then
                                                ' As above, the loop stops at the first
                                                ' classification whose data fails to save.
                                                bOk = ClassLocal.VerificaDadosOperacao(.Item("COD_CLASSIFICACAO"), infoProduto)
                                                If Not bOk Then Exit For
                                            End If
                                        End If
                                    End With
                                Next
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As ThreadAbortException
        Catch ex As Exception
            ' Same handling as in AtuOcorrenciaEstoque: the error goes into sLinha, then the
            ' message is rethrown in a new Exception.
            sLinha &= "Erro AtuOperacaoFiscal:" & vbCrLf & ex.Message & vbCrLf
            Throw New Exception("Erro AtuOperacaoFiscal" & vbCrLf & ex.Message)
        End Try

        ' False when phase one read no rows, its GenericReadSql returned False, or any Verifica
        ' call failed. Otherwise it holds the last value set, so a failed phase-two read still
        ' returns True.
        Return bOk

    End Function

    ''' <summary>
    ''' Same flow as AtuOcorrenciaEstoque for TB_ORIGEM_DOCUMENTO, keyed on COD_ORIGEM_DOCUMENTO
    ''' alone.
    ''' </summary>
    Private Function AtuOrigemDocumento(ByRef sLinha As String, ByVal sDtOnline As String) As Boolean

        Dim bOk As Boolean
        Dim info As New DataTable
        Dim oDados As New ClassEstrutura.TB_ORIGEM_DOCUMENTO

        Try
            bOk = False
            Call Mensagem("Origem Documento", False, False)

            _bOnline = VerOn(_oComandoOnline, False)
            _oComandoOnline.CommandText = CommandSql.Origem_Documento

            If sDtOnline <> String.Empty Then
                With _oComandoOnline.Parameters
                    .Clear()
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                End With
            Else
                ' Same full-run trim as in AtuOcorrenciaEstoque: the filter is cut at the first
                ' WHERE so every row is read.
                If _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE") >= 0 Then
                    _oComandoOnline.CommandText = _oComandoOnline.CommandText.Substring(0, _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE"))
                End If
            End If

            If _oAdo.GenericReadSql(info, _oComandoOnline, "TB_ORIGEM_DOCUMENTO", Nothing, True) Then
                If info.Rows.Count > 0 Then
                    sLinha &= "Dado(s) Encontrado(s) " & info.Rows.Count & "." & vbCrLf
                    For i As Integer = 0 To info.Rows.Count - 1
                        Call Mensagem("Origem Documento " & i + 1 & " De " & info.Rows.Count, False, False)
                        With info.Rows(i)
                            oDados = New ClassEstrutura.TB_ORIGEM_DOCUMENTO
                            If Not .Item("COD_ORIGEM_DOCUMENTO") Is DBNull.Value Then
                                oDados.sCOD_ORIGEM_DOCUMENTO = .Item("COD_ORIGEM_DOCUMENTO")
                                ' ToString turns a DBNull description into an empty string, so
                                ' only a null key skips the row.
                                oDados.sDSC_ORIGEM_DOCUMENTO = .Item("DSC_ORIGEM_DOCUMENTO").ToString

                                If Not ClassLocal.VerificaOrigemDoc(oDados) Then
                                    sLinha &= "Verifica TB_ORIGEM_DOCUMENTO ERRO  => COD_ORIGEM_DOCUMENTO:" & oDados.sCOD_ORIGEM_DOCUMENTO & vbCrLf
                                    ' Returns the implicit False and leaves the remaining rows
                                    ' unprocessed.
                                    Exit Function
                                End If
                            End If
                        End With
                    Next
                End If
            End If
            bOk = True
        Catch ex As ThreadAbortException
        Catch ex As Exception
            sLinha &= "Erro AtuOrigemDocumento:" & vbCrLf & ex.Message & vbCrLf
            Throw New Exception("Erro AtuOrigemDocumento" & vbCrLf & ex.Message)
        End Try

        Return bOk

    End Function

    ''' <summary>
    ''' Same per-row flow for TB_PBM, but the date is passed into CommandSql.PBM. No parameter is
    ''' bound and no WHERE is trimmed here.
    ''' </summary>
    Private Function AtuPBM(ByRef sLinha As String, ByVal sDtOnline As String) As Boolean

        Dim bOk As Boolean
        Dim info As New DataTable
        Dim oDados As New ClassEstrutura.TB_PBM

        Try
            bOk = False
            Call Mensagem("PBM", False, False)

            _bOnline = VerOn(_oComandoOnline, False)
            _oComandoOnline.CommandText = CommandSql.PBM(sDtOnline)

            ' The command's parameters are left as the previous user of _oComandoOnline set them.
            If _oAdo.GenericReadSql(info, _oComandoOnline, "TB_PBM", Nothing, True) Then
                If info.Rows.Count > 0 Then
                    sLinha &= "Dado(s) Encontrado(s) " & info.Rows.Count & "." & vbCrLf
                    For i As Integer = 0 To info.Rows.Count - 1
                        Call Mensagem("PBM " & i + 1 & " De " & info.Rows.Count, False, False)
                        With info.Rows(i)
                            oDados = New ClassEstrutura.TB_PBM
                            ' Rows with a null COD_PBM are skipped without touching bOk.
                            If Not .Item("COD_PBM") Is DBNull.Value Then

                                oDados.sCOD_PBM = .Item("COD_PBM")
                                oDados.sDSC_PBM = .Item("DSC_PBM").ToString
                                oDados.sSTATUS_PBM = .Item("STATUS_PBM").ToString

                                If Not ClassLocal.VerificaPBM(oDados) Then
                                    sLinha &= "Verifica TB_PBM ERRO  => COD_PBM:" & oDados.sCOD_PBM & vbCrLf
                                    ' Returns the implicit False; rows already passed to
                                    ' VerificaPBM stay handled.
                                    Exit Function
                                End If
                            End If
                        End With
                    Next
                End If
            End If
            bOk = True
        Catch ex As ThreadAbortException
        Catch ex As Exception
            sLinha &= "Erro AtuPBM:" & vbCrLf & ex.Message & vbCrLf
            Throw New Exception("Erro AtuPBM" & vbCrLf & ex.Message)
        End Try

        Return bOk

    End Function

    ''' <summary>
    ''' Same flow for TB_PIS. A row needs both COD_PIS and FLAG_PIS to be kept, and PER_PIS fills
    ''' the numeric dPER_PIS.
    ''' </summary>
    Private Function AtuPIS(ByRef sLinha As String, ByVal sDtOnline As String) As Boolean

        Dim bOk As Boolean
        Dim info As New DataTable
        Dim oDados As New ClassEstrutura.TB_PIS

        Try
            bOk = False
            Call Mensagem("PIS", False, False)

            _bOnline = VerOn(_oComandoOnline, False)
            _oComandoOnline.CommandText = CommandSql.PIS

            ' Same two paths as the other methods, only wrapped in the With block. On a full run
            ' the parameters collection is not touched, and the text is trimmed at WHERE.
            With _oComandoOnline.Parameters
                If sDtOnline <> String.Empty Then
                    .Clear()
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                Else
                    If _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE") >= 0 Then
                        _oComandoOnline.CommandText = _oComandoOnline.CommandText.Substring(0, _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE"))
                    End If
                End If
            End With

            If _oAdo.GenericReadSql(info, _oComandoOnline, "TB_PIS", Nothing, True) Then
                If info.Rows.Count > 0 Then
                    sLinha &= "Dado(s) Encontrado(s) " & info.Rows.Count & "." & vbCrLf
                    For i As Integer = 0 To info.Rows.Count - 1
                        Call Mensagem("PIS " & i + 1 & " De " & info.Rows.Count, False, False)
                        With info.Rows(i)
                            oDados = New ClassEstrutura.TB_PIS
                            If Not .Item("COD_PIS") Is DBNull.Value AndAlso Not .Item("FLAG_PIS") Is DBNull.Value Then
                                oDados.sCOD_PIS = .Item("COD_PIS")
                                oDados.sFLAG_PIS = .Item("FLAG_PIS")
                                oDados.dPER_PIS = .Item("PER_PIS")

                                If Not ClassLocal.VerificaPIS(oDados) Then
                                    sLinha &= "Verifica TB_PIS ERRO  => COD_PIS:" & oDados.sCOD_PIS & vbCrLf
                                    ' Returns the implicit False on the first rejected row.
                                    Exit Function
                                End If
                            End If
                        End With
                    Next
                End If
            End If
            bOk = True
        Catch ex As ThreadAbortException
        Catch ex As Exception
            sLinha &= "Erro AtuPIS:" & vbCrLf & ex.Message & vbCrLf
            Throw New Exception("Erro AtuPIS" & vbCrLf & ex.Message)
        End Try

        Return bOk

    End Function

    ''' <summary>
    ''' Order matters. DeletaPlanoContas runs first, a full run then clears local plan and type
    ''' data, and types load through AtuTipoPlanoContas before any TB_PLANO_CONTAS rows are read.
    ''' </summary>
    Private Function AtuPlanoContas(ByRef sLinha As String, ByVal sDtOnline As String) As Boolean

        Dim bOk As Boolean
        Dim info As New DataTable
        Dim oDados As New ClassEstrutura.TB_PLANO_CONTAS

        Try
            bOk = False
            Call Mensagem("PlanoContas", False, False)

            ' Runs on every call, incremental or full, before anything is read.
            Call DeletaPlanoContas(sLinha)
            If sDtOnline = String.Empty Then
                ' Unlike AtuOperacaoFiscal, these local deletes run before any read, so they take
                ' effect even when the later reads fail or return no rows.
                Call ClassLocal.DeletaPlanoDeContas(String.Empty, String.Empty)
                Call ClassLocal.DeletaTipoPlanoDeContas()
            End If

            ' When AtuTipoPlanoContas returns False nothing more is read, bOk stays False and the
            ' method returns False.
            If AtuTipoPlanoContas(sLinha, sDtOnline) Then
                _bOnline = VerOn(_oComandoOnline, False)
                ' The date goes into the text builder as an argument, as in AtuPBM, so no
                ' parameter is bound or WHERE trimmed.
                _oComandoOnline.CommandText = CommandSql.PlanoContas(sDtOnline)

                If _oAdo.GenericReadSql(info, _oComandoOnline, "TB_PLANO_CONTAS", Nothing, True) Then
                    If info.Rows.Count > 0 Then
                        sLinha &= "Dado(s) Encontrado(s) " & info.Rows.Count & "." & vbCrLf
                        For i As Integer = 0 To info.Rows.Count - 1
                            Call Mensagem("PlanoContas " & i + 1 & " De " & info.Rows.Count, False, False)
                            With info.Rows(i)
                                oDados = New ClassEstrutura.TB_PLANO_CONTAS
                                If Not .Item("COD_PLANO_CONTAS") Is DBNull.Value Then

                                    oDados.sCOD_PLANO_CONTAS = .Item("COD_PLANO_CONTAS")
                                    oDados.sDSC_PLANO_CONTAS = .Item("DSC_PLANO_CONTAS").ToString
                                    oDados.sDSC_COMPLEMENTO = .Item("DSC_COMPLEMENTO").ToString
                                    oDados.sDSC_AUXILIAR = .Item("DSC_AUXILIAR").ToString
                                    oDados.sCOD_CENTRO_CUSTO = .Item("COD_CENTRO_CUSTO").ToString
                                    oDados.sFLG_AUTENTICAR = .Item("FLG_AUTENTICAR").ToString
                                    oDados.sFLG_OPERACAO = .Item("FLG_OPERACAO").ToString
                                    oDados.sCOD_BANCO = .Item("COD_BANCO").ToString
                                    oDados.sNRO_AGENCIA = .Item("NRO_AGENCIA").ToString
                                    oDados.sNRO_CONTA = .Item("NRO_CONTA").ToString
                                    ' Every column but the key goes through ToString, so a DBNull
                                    ' becomes an empty string. COD_TIPO_PLANO_CONTAS is copied as
                                    ' text after the types were loaded above.
                                    oDados.sCOD_TIPO_PLANO_CONTAS = .Item("COD_TIPO_PLANO_CONTAS").ToString

                                    If Not ClassLocal.VerificaPlanoContas(oDados) Then
                                        sLinha &= "Verifica TB_PLANO_CONTAS ERRO  => COD_PLANO_CONTAS:" & oDados.sCOD_PLANO_CONTAS & vbCrLf
                                        ' Returns the implicit False, leaving the remaining
                                        ' accounts unread into local storage.
                                        Exit Function
                                    End If
                                End If
                            End With
                        Next
                    End If
                End If
                ' Set inside the AtuTipoPlanoContas branch, so True needs the types step to
                ' succeed as well as every keyed account row.
                bOk = True
            End If
        Catch ex As ThreadAbortException
        Catch ex As Exception
            ' Same logging and wrapped rethrow as the other methods.
            sLinha &= "Erro AtuPlanoContas:" & vbCrLf & ex.Message & vbCrLf
            Throw New Exception("Erro AtuPlanoContas" & vbCrLf & ex.Message)
        End Try

        Return bOk

    End Function

End Class
