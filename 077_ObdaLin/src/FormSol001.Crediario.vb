' Pulls store-specific reference data from the online database into local storage: installment
' plans, ABC curve rows, bank account records and e-commerce settings. Each function follows the
' same steps. It checks the connection with VerOn, builds a CommandSql query filtered by the store
' code and optionally by a last-change date, and reads the result into a DataTable through _oAdo.
' It then passes each usable row to a ClassLocal method whose False result stops the run. All
' functions share the form's _oComandoOnline command, _oAdo, _strGeral and _bOnline, and append
' progress text to the caller's sLinha. Failures are logged to sLinha and rethrown as a plain
' Exception naming the step.
Imports Conexao
Imports Conexao.Util
Imports Conexao.ADOSeven
Partial Public Class FormSol001
    Inherits System.Windows.Forms.Form

#Region "UpDown"
    ''' <summary>
    ''' Returns False when offline or when a row is rejected locally, and True once the read step
    ''' has been passed. After the rows are stored, it also applies deletion records for installment
    ''' plans.
    ''' </summary>
    Private Function AtuCrediario(ByRef sLinha As String, sGetDate As String, sDtOnline As String) As Boolean
        Dim dt As New DataTable
        Dim oCrediario As New ClassEstrutura.TB_CREDIARIO
        Try
            ' Starts as False so that the offline path and every Exit Function report failure to
            ' the caller.
            AtuCrediario = False

            Call Mensagem("Crediario", False, False)

            ' A new Server supplies the database name and IP written to the log below.
            _strGeral = New Server

            sLinha &= "Verificando Banco AtuCrediario." & vbCrLf

            ' The connection result is kept in the shared _bOnline; when it is False nothing else
            ' runs and the function returns False.
            _bOnline = VerOn(_oComandoOnline, False)

            sLinha &= "Conectado Banco AtuCrediario = " & _bOnline & vbCrLf

            If _bOnline Then
                sLinha &= "Banco = " & _strGeral.sBD & " IP = " & _strGeral.sIP & "." & vbCrLf

                _oComandoOnline.CommandText = CommandSql.Crediario()
                With _oComandoOnline.Parameters
                    ' The command object is shared by every Atu function, so parameters left from
                    ' an earlier query must be removed before binding new ones.
                    .Clear()

                    .AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja)

                    ' An empty sDtOnline means a full download: the date clause is cut from the
                    ' SQL text so @DTAULTALTERACAO is never needed. The Replace only matches when
                    ' the query contains exactly this text.
                    If sDtOnline <> String.Empty Then
                        .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                    Else
                        _oComandoOnline.CommandText = _oComandoOnline.CommandText.Replace("AND DTA_ULT_ALTERACAO >= @DTAULTALTERACAO", "")
                    End If
                End With

                ' If the read returns False, both the row loop and Update_Down are skipped, but
                ' execution still reaches the line that sets the result to True.
                If _oAdo.GenericReadSql(dt, _oComandoOnline, "TB_CREDIARIO", Nothing, True) Then
                    If dt.Rows.Count > 0 Then
                        sLinha &= "Dado(s) Encontrado(s) " & dt.Rows.Count & "." & vbCrLf

                        For i = 0 To dt.Rows.Count - 1
                            ' The counter is 1-based for display; with 3 rows the messages run
                            ' "Crediario1 De 3" to "Crediario3 De 3", with no space before the
                            ' number.
                            Call Mensagem("Crediario" & i + 1 & " De " & dt.Rows.Count, False, False)

                            With dt.Rows(i)
                                oCrediario = New ClassEstrutura.TB_CREDIARIO
                                ' A row with a null plan code or store code is skipped silently
                                ' and does not stop the loop.
                                If .Item("COD_CREDIARIO") IsNot DBNull.Value AndAlso
                                    .Item("COD_LOJA") IsNot DBNull.Value Then

                                    oCrediario.sCOD_CREDIARIO = .Item("COD_CREDIARIO")
                                    oCrediario.sCOD_LOJA = .Item("COD_LOJA")
                                    oCrediario.iQTD_PARCELAS = .Item("QTD_PARCELAS")
                                    oCrediario.iQTD_PERIODO = .Item("QTD_PERIODO")
                                    oCrediario.iNRO_INICIAL = .Item("NRO_INICIAL")
                                    oCrediario.dPER_JUROS = .Item("PER_JUROS")
                                    oCrediario.dVLR_MINIMO = .Item("VLR_MINIMO")
                                    ' ToString turns a DBNull user code into an empty string
                                    ' instead of raising an error.
                                    oCrediario.sCOD_USUARIO = .Item("COD_USUARIO").ToString

                                    ' A single rejected row ends the whole function with False, so
                                    ' the Update_Down marker is not written and the deletion pass
                                    ' does not run.
                                    If Not ClassLocal.VerificaCrediario(oCrediario) Then
                                        sLinha &= "Verifica TB_CREDIARIO ERRO => COD_CREDIARIO:" & oCrediario.sCOD_CREDIARIO & vbCrLf
                                        Exit Function
                                    End If
                                End If
                            End With
                        Next

                        ' The download marker for "TABPARC" is recorded with sGetDate and _sVersao
                        ' only after every row was accepted, and only when rows were found.
                        _oComandoOnline.CommandText = CommandSql.Update_Down(Almevik.ProPublicas.sCodLoja, "TABPARC", sGetDate, _sVersao)
                        _oAdo.GenericExecSqlNonQuery(_oComandoOnline, False, False, True, True)

                    End If
                End If

                ' Set before the deletion pass, so an empty or failed deletion read still leaves
                ' the result True; an exception there is rethrown instead.
                AtuCrediario = True

                ' The same shared command now reads the deletion records for installment plans. A
                ' fresh DataTable keeps these rows apart from the rows read before.
                _oComandoOnline.CommandText = CommandSql.DadosDeletado(CommandSql.TipoDeletado.CREDIARIO, False)

                dt = New DataTable

                If _oAdo.GenericReadSql(dt, _oComandoOnline, "TB_CREDIARIO", Nothing, True) Then
                    If dt.Rows.Count > 0 Then
                        ' The command text is cleared so it can be rebuilt as a batch, with one
                        ' Update_Deletado statement added per row.
                        _oComandoOnline.CommandText = String.Empty

                        sLinha &= "Dado(s) Encontrado(s) Deleta - Crediário " & dt.Rows.Count & vbCrLf

                        For i = 0 To dt.Rows.Count - 1
                            With dt.Rows(i)
                                ' A statement is added only when the local delete of that code
                                ' succeeds; rows that fail get no statement.
                                If ClassLocal.DeletaCrediario(.Item("COD_DELETADO")) Then
                                    _oComandoOnline.CommandText &= CommandSql.Update_Deletado(Almevik.ProPublicas.sCodLoja,
                                                                                          _oData.DToS(.Item("DTA_DELETADO")),
                                                                                          .Item("FLG_DELETADO"),
                                                                                          .Item("COD_DELETADO"),
                                                                                          String.Empty)
                                End If
                            End With
                        Next

                        ' The whole batch is sent in one call after the loop.
                        _oAdo.GenericExecSqlNonQuery(_oComandoOnline, False, False, True, True)
                    End If
                End If
            End If
        Catch ex As Threading.ThreadAbortException

        Catch ex As Exception
            ' The error is written to the log before being rethrown, so the caller's sLinha keeps
            ' the message even though only the message text travels in the new Exception.
            sLinha &= "Erro AtuCrediario:" & vbCrLf & ex.Message & vbCrLf
            Throw New Exception("Erro AtuCrediario" & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Follows the AtuCrediario pattern for ABC curve rows, without a deletion pass; its download
    ''' marker is "TABABC".
    ''' </summary>
    Private Function AtuCurvas(ByRef sLinha As String, sGetDate As String, sDtOnline As String) As Boolean
        Dim dt As New DataTable
        Dim oCurvas As New ClassEstrutura.TB_CURVAS
        Try
            AtuCurvas = False

            Call Mensagem("Curvas", False, False)

            _strGeral = New Server

            sLinha &= "Verificando Banco AtuCurvas." & vbCrLf

            _bOnline = VerOn(_oComandoOnline, False)

            sLinha &= "Conectado Banco AtuCurvas = " & _bOnline & vbCrLf

            If _bOnline Then
                sLinha &= "Banco = " & _strGeral.sBD & " IP = " & _strGeral.sIP & "." & vbCrLf

                _oComandoOnline.CommandText = CommandSql.Curvas()
                With _oComandoOnline.Parameters
                    .Clear()

                    .AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja)

                    ' As in AtuCrediario, an empty date drops the filter clause by exact text
                    ' match and downloads every curve row of the store.
                    If sDtOnline <> String.Empty Then
                        .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                    Else
                        _oComandoOnline.CommandText = _oComandoOnline.CommandText.Replace("AND DTA_ULT_ALTERACAO >= @DTAULTALTERACAO", "")
                    End If
                End With

                If _oAdo.GenericReadSql(dt, _oComandoOnline, "TB_CURVAS", Nothing, True) Then
                    If dt.Rows.Count > 0 Then
                        sLinha &= "Dado(s) Encontrado(s) " & dt.Rows.Count & "." & vbCrLf

                        For i = 0 To dt.Rows.Count - 1
                            Call Mensagem("Curvas" & i + 1 & " De " & dt.Rows.Count, False, False)

                            With dt.Rows(i)
                                oCurvas = New ClassEstrutura.TB_CURVAS
                                ' A curve row is usable only when its identifier, its ABC flag and
                                ' its store code are all present; otherwise it is skipped.
                                If .Item("IDE_ABC") IsNot DBNull.Value AndAlso
                                    .Item("FLG_ABC") IsNot DBNull.Value AndAlso
                                    .Item("COD_LOJA") IsNot DBNull.Value Then

                                    oCurvas.sIDE_ABC = .Item("IDE_ABC")
                                    oCurvas.sFLG_ABC = .Item("FLG_ABC")

                                    oCurvas.sCOD_LOJA = .Item("COD_LOJA")
                                    oCurvas.dPER_ABC = .Item("PER_ABC")

                                    ' A rejected curve ends the function with False before the
                                    ' marker is written; the log names both key parts of the row.
                                    If Not ClassLocal.VerificaCurvas(oCurvas) Then
                                        sLinha &= "Verifica TB_CURVAS ERRO  => IDE_ABC:" & oCurvas.sIDE_ABC & " => FLG_ABC:" &
                                            oCurvas.sFLG_ABC & vbCrLf

                                        Exit Function
                                    End If
                                End If
                            End With
                        Next

                        ' Reached only when rows were found and all of them were accepted.
                        _oComandoOnline.CommandText = CommandSql.Update_Down(Almevik.ProPublicas.sCodLoja, "TABABC", sGetDate, _sVersao)
                        _oAdo.GenericExecSqlNonQuery(_oComandoOnline, False, False, True, True)

                    End If
                End If

                ' True also when the query returned no rows or the read returned False.
                AtuCurvas = True

            End If
        Catch ex As Threading.ThreadAbortException

        Catch ex As Exception
            sLinha &= "ERRO AtuCurvas: " & vbCrLf & ex.Message & vbCrLf
            Throw New Exception("Erro AtuCurvas" & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Follows the same pattern for bank account records, keyed by bank code, record identifier and
    ''' store code; its download marker is "TABCTBCO".
    ''' </summary>
    Private Function AtuDadosBanco(ByRef sLinha As String, sGetDate As String, sDtOnline As String) As Boolean
        Dim dt As New DataTable
        Dim oDadosBanco As New ClassEstrutura.TB_DADOS_BANCO
        Try
            AtuDadosBanco = False

            Call Mensagem("DadosBanco", False, False)

            _strGeral = New Server

            _bOnline = VerOn(_oComandoOnline, False)

            sLinha &= "Conexão Banco AtuDadosBanco=" & _bOnline & vbCrLf

            If _bOnline Then
                sLinha &= "Banco = " & _strGeral.sBD & "IP= " & _strGeral.sIP & vbCrLf

                _oComandoOnline.CommandText = CommandSql.ContaBanco()
                With _oComandoOnline.Parameters
                    .Clear()

                    .AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja)

                    If sDtOnline <> String.Empty Then
                        .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                    Else
                        ' With no date, the filter clause is removed and the full bank data of the
                        ' store is downloaded.
                        _oComandoOnline.CommandText = _oComandoOnline.CommandText.Replace("AND DTA_ULT_ALTERACAO >= @DTAULTALTERACAO", "")
                    End If
                End With

                If _oAdo.GenericReadSql(dt, _oComandoOnline, "TB_DADOS_BANCO", Nothing, True) Then
                    If dt.Rows.Count > 0 Then
                        sLinha &= "Dado(s) Encontrado(s) " & dt.Rows.Count & "." & vbCrLf

                        For i = 0 To dt.Rows.Count - 1
                            Call Mensagem("DadosBanco " & i + 1 & " De " & dt.Rows.Count, False, False)

                            With dt.Rows(i)
                                oDadosBanco = New ClassEstrutura.TB_DADOS_BANCO
                                If .Item("COD_BANCO") IsNot DBNull.Value AndAlso
                                    .Item("IDE_DADOS_BANCO") IsNot DBNull.Value AndAlso
                                    .Item("COD_LOJA") IsNot DBNull.Value Then

                                    oDadosBanco.sCOD_BANCO = .Item("COD_BANCO")
                                    oDadosBanco.sCOD_LOJA = .Item("COD_LOJA")
                                    oDadosBanco.sIDE_DADOS_BANCO = .Item("IDE_DADOS_BANCO")

                                    ' Optional text columns go through ToString, so a null becomes
                                    ' an empty string instead of an error.
                                    oDadosBanco.sNRO_AGENCIA = .Item("NRO_AGENCIA").ToString
                                    oDadosBanco.sDIG_AGENCIA = .Item("DIG_AGENCIA").ToString
                                    oDadosBanco.sNRO_MODALIDADE = .Item("NRO_MODALIDADE").ToString

                                    oDadosBanco.sNRO_CONTA = .Item("NRO_CONTA").ToString
                                    oDadosBanco.sDIG_CONTA = .Item("DIG_CONTA").ToString

                                    oDadosBanco.sNRO_CARTEIRA = .Item("NRO_CARTEIRA").ToString

                                    oDadosBanco.sDSC_BAIRRO = .Item("DSC_BAIRRO").ToString
                                    oDadosBanco.sDSC_COMPLEMENTO = .Item("DSC_COMPLEMENTO").ToString
                                    oDadosBanco.sDSC_ENDERECO = .Item("DSC_ENDERECO").ToString
                                    oDadosBanco.sDSC_MUNICIPIO = .Item("DSC_MUNICIPIO").ToString
                                    oDadosBanco.sNRO_CEP = .Item("NRO_CEP").ToString
                                    oDadosBanco.sNRO_TELEFONE = .Item("NRO_TELEFONE").ToString
                                    oDadosBanco.sNRO_DDD = .Item("NRO_DDD").ToString
                                    oDadosBanco.sNRO_FAX = .Item("NRO_FAX").ToString
                                    oDadosBanco.sNRO_DDD_FAX = .Item("NRO_DDD_FAX").ToString
                                    oDadosBanco.sSTS_DADOS = .Item("STS_DADOS").ToString
                                    oDadosBanco.sDSC_EMAIL = .Item("DSC_EMAIL").ToString
                                    oDadosBanco.sDSC_CONTATO = .Item("DSC_CONTATO").ToString
                                    oDadosBanco.sUF = .Item("UF").ToString

                                    oDadosBanco.sFLG_TIPO = .Item("FLG_TIPO").ToString

                                    oDadosBanco.dVLR_SALDO = .Item("VLR_SALDO")
                                    oDadosBanco.iNRO_DIAS = .Item("NRO_DIAS")
                                    oDadosBanco.dVLR_INICIAL = .Item("VLR_INICIAL")
                                    ' The start date is formatted through _oData.DToS only when
                                    ' present; otherwise sDTA_INICIAL keeps whatever the new
                                    ' TB_DADOS_BANCO object holds.
                                    If .Item("DTA_INICIAL") IsNot DBNull.Value Then oDadosBanco.sDTA_INICIAL = _oData.DToS(.Item("DTA_INICIAL"))

                                    ' A rejected bank record ends the function with False and
                                    ' skips the "TABCTBCO" marker.
                                    If Not ClassLocal.VerificaDadosBco(oDadosBanco) Then
                                        sLinha &= "Verifica TB_DADOS_BANCO ERRO  => COD_BANCO:" & oDadosBanco.sCOD_BANCO &
                                            " => IDE_DADOS_BANCO: " & oDadosBanco.sIDE_DADOS_BANCO & vbCrLf

                                        Exit Function
                                    End If
                                End If
                            End With
                        Next

                        _oComandoOnline.CommandText = CommandSql.Update_Down(Almevik.ProPublicas.sCodLoja, "TABCTBCO", sGetDate, _sVersao)
                        _oAdo.GenericExecSqlNonQuery(_oComandoOnline, False, False, True, True)

                    End If
                End If

                ' True when connected and no row was rejected, including when nothing was found.
                AtuDadosBanco = True
            End If
        Catch ex As Threading.ThreadAbortException

        Catch ex As Exception
            sLinha &= "Erro AtuDadosBanco:" & vbCrLf & ex.Message & vbCrLf
            Throw New Exception("Erro AtuDadosBanco" & vbCrLf & ex.Message)
        End Try
    End Function
#End Region


    ''' <summary>
    ''' Unlike the other functions, this one takes no sGetDate, writes no download marker and does
    ''' not refresh _strGeral.
    ''' </summary>
    Private Function AtueCommerceConfiguracao(ByRef sLinha As String, ByVal sDtOnline As String) As Boolean
        Dim dt As New DataTable
        Dim OecommerceConfig As New ClassEstrutura.TB_ECOMMERCE_CONFIG

        ' Set before the Try, so an Exit Function from the loop returns False.
        AtueCommerceConfiguracao = False
        Try
            Call Mensagem("eCommerce Configuracao", False, False)

            ' The VerOn result is stored but not tested; the read below is attempted either way.
            _bOnline = VerOn(_oComandoOnline, False)

            ' The date filter and store code go into the SQL through CommandSql.eCommerceConfig
            ' itself, so no parameters are bound here.
            _oComandoOnline.CommandText = CommandSql.eCommerceConfig(sDtOnline, Almevik.ProPublicas.sCodLoja)

            If _oAdo.GenericReadSql(dt, _oComandoOnline, "TB_ECOMMERCE_CONFIG", Nothing, True) Then
                If dt.Rows.Count > 0 Then
                    sLinha &= "Dado(s) Encontrado(s) " & dt.Rows.Count & "." & vbCrLf
                    For i = 0 To dt.Rows.Count - 1
                        Call Mensagem("eCommerce (Config) " & i + 1 & " De " & dt.Rows.Count, False, False)

                        With dt.Rows(i)
                            OecommerceConfig = New ClassEstrutura.TB_ECOMMERCE_CONFIG

                            ' Only the e-commerce code is required; the other columns, store code
                            ' included, fall back to empty strings through ToString.
                            If .Item("COD_ECOMMERCE") IsNot DBNull.Value Then

                                OecommerceConfig.sCOD_ECOMMERCE = .Item("COD_ECOMMERCE")
                                OecommerceConfig.sDSC_ECOMMERCE = .Item("DSC_ECOMMERCE").ToString
                                OecommerceConfig.sSTATUS_ECOMMERCE = .Item("STATUS_ECOMMERCE").ToString
                                OecommerceConfig.sCOD_LOJA = .Item("COD_LOJA").ToString

                                ' A rejected configuration row ends the function with False and
                                ' stops the remaining rows.
                                If Not ClassLocal.VerificaeCommerceConfig(OecommerceConfig) Then
                                    sLinha &= "Verifica TB_ECOMMERCE_CONFIG ERRO  => COD_ECOMMERCE:" & OecommerceConfig.sCOD_ECOMMERCE & vbCrLf
                                    Exit Function
                                End If
                            End If
                        End With
                    Next
                End If
            End If

            ' True when every row was accepted, when none were found, or when the read returned
            ' False.
            AtueCommerceConfiguracao = True
        Catch ex As Threading.ThreadAbortException

        Catch ex As Exception
            ' Logged and rethrown the same way as in the other functions, so callers see "Erro
            ' AtueCommerceConfiguracao" followed by the message.
            sLinha &= "Erro AtueCommerceConfiguracao:" & vbCrLf & ex.Message & vbCrLf
            Throw New Exception("Erro AtueCommerceConfiguracao" & vbCrLf & ex.Message)

        End Try
    End Function

End Class
