' Pulls reference tables from the online database into local storage, one table per method, as
' part of the TABDIV refresh. AtuTabDiv drives the run: when VerOn reports the connection online,
' it clears local data through DeleteTabdiv, calls each Atu* method in a fixed order, and then
' executes the command built by CommandSql.Update_Down. Each Atu* method reuses the shared
' _oComandoOnline command and the _oAdo reader to fill a DataTable. It copies each row into a
' ClassEstrutura record, hands the record to a ClassLocal.Verifica* call, and stops at that
' table's first refusal. The ByRef log string collects progress and errors for the whole run, and
' a non-empty sDtOnline limits reads to rows changed since that date, while an empty one cuts the
' WHERE filter off the query.
Imports Conexao
Imports Conexao.Util
Imports Conexao.ADOSeven
Imports System.Threading
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Integracao
Imports ObdaLin.ClassEstrutura
Imports System.ServiceModel

Partial Public Class FormSol001
    Inherits System.Windows.Forms.Form

#Region "ATUALIZAÇÃO TABDIV"
    ''' <summary>
    ''' Copies sectors from the online database into local storage. Returns True only when at least
    ''' one row was read and every row was accepted by ClassLocal.VerificaSetor; a failed read, an
    ''' empty result or a refused row all leave it False. Messages are appended to slinha, which the
    ''' caller sees because it is passed ByRef.
    ''' </summary>
    Private Function AtuSetor(ByRef slinha As String, sDtOnline As String) As Boolean
        Dim dtDados As New DataTable
        Dim oSetor As ClassEstrutura.TB_SETOR = Nothing
        Try
            Mensagem("Setor", False, False)
            AtuSetor = False
            ' VerOn is run against the shared command before the command is reused; its result is
            ' stored in _bOnline for AtuTabDiv and its error log, and is not tested inside this
            ' method.
            _bOnline = VerOn(_oComandoOnline, False)
            _oComandoOnline.CommandText = CommandSql.Setor_Cliente()
            ' Incremental load: the parameter list of the shared command is cleared first, so
            ' values bound for a previous table's query are not sent with this one.
            If sDtOnline <> String.Empty Then
                With _oComandoOnline.Parameters
                    .Clear()
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                End With
            ElseIf _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE") >= 0 Then
                ' Full load: the query is cut at the first WHERE, found case-insensitively, so the
                ' date filter disappears. For example, "SELECT COD_SETOR, DSC_SETOR FROM T WHERE
                ' DTA >= @DTAULTALTERACAO" becomes "SELECT COD_SETOR, DSC_SETOR FROM T ", and
                ' anything after the WHERE, such as an ORDER BY, is dropped too.
                _oComandoOnline.CommandText = _oComandoOnline.CommandText.Substring(0, _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE"))
            End If
            ' GenericReadSql fills dtDados under the name TB_SETOR; the loop runs only when the
            ' read reports success and returns rows.
            If _oAdo.GenericReadSql(dtDados, _oComandoOnline, "TB_SETOR", Nothing, True) AndAlso dtDados.Rows.Count > 0 Then
                slinha = slinha & "Dado(s) Encontrado(s) " & CStr(dtDados.Rows.Count) & "." & vbNewLine
                For i As Integer = 0 To dtDados.Rows.Count - 1
                    ' Every tenth row (i = 0, 10, 20, ...) the thread pauses 10 ms and pumps the
                    ' message queue so the form stays responsive; 25 rows give three pauses.
                    If i Mod 10 = 0 Then
                        Thread.Sleep(10)
                        Application.DoEvents()
                    End If
                    With dtDados.Rows(i)
                        ' The record is reset for each row, so no value from the previous row
                        ' carries into this one.
                        oSetor = Nothing
                        ' Null codes are not skipped in this table: CStr on DBNull throws, and the
                        ' error lands in the general catch below.
                        oSetor.sCOD_SETOR = CStr(.Item("COD_SETOR"))
                        oSetor.sDSC_SETOR = CStr(.Item("DSC_SETOR"))
                        If Not ClassLocal.VerificaSetor(oSetor) Then
                            slinha = slinha & "Verifica TB_SETOR ERRO  => COD_SETOR:" & oSetor.sCOD_SETOR & vbNewLine
                            ' Exit Try leaves the Try block without reaching the assignment of
                            ' True, so the method returns False and the remaining rows are not
                            ' processed.
                            Exit Try
                        End If
                    End With
                Next
                AtuSetor = True
            End If
        Catch ex As ThreadAbortException
        Catch ex As Exception
            ' A ThreadAbortException is caught above with no log entry, and the runtime raises it
            ' again at the end of that handler. Any other error is logged and then rethrown as a
            ' new Exception that carries only the message text, so AtuTabDiv stops its sequence.
            slinha = slinha & "Erro AtuSetor:" & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("Erro AtuSetor" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Follows the AtuSetor pattern for situations, but returns True whenever no row is refused,
    ''' even if the read fails or finds nothing. Rows with a null COD_SITUACAO are skipped, and a
    ''' null DSC_SITUACAO becomes an empty string through ToString.
    ''' </summary>
    Private Function AtuSituacao(ByRef sLinha As String, sDtOnline As String) As Boolean
        Dim dtDados As New DataTable
        Dim oSituacao As ClassEstrutura.TB_SITUACAO = Nothing
        Try
            AtuSituacao = False
            Mensagem("Situação", False, False)
            _bOnline = VerOn(_oComandoOnline, False)
            _oComandoOnline.CommandText = CommandSql.Situacao_Produto()
            If sDtOnline <> String.Empty Then
                With _oComandoOnline.Parameters
                    .Clear()
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                End With
            ElseIf _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE") >= 0 Then
                _oComandoOnline.CommandText = _oComandoOnline.CommandText.Substring(0, _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE"))
            End If
            If _oAdo.GenericReadSql(dtDados, _oComandoOnline, "TB_SITUACAO", Nothing, True) AndAlso dtDados.Rows.Count > 0 Then
                sLinha = sLinha & "Dado(s) Encontrado(s) " & CStr(dtDados.Rows.Count) & "." & vbNewLine
                For i As Integer = 0 To dtDados.Rows.Count - 1
                    ' The progress text is updated for every row, for example "Situação 3 De 40",
                    ' in addition to the throttling below.
                    Mensagem("Situação " & CStr(i + 1) & " De " & CStr(dtDados.Rows.Count), False, False)
                    If i Mod 10 = 0 Then
                        Thread.Sleep(10)
                        Application.DoEvents()
                    End If
                    With dtDados.Rows(i)
                        oSituacao = Nothing
                        If .Item("COD_SITUACAO") IsNot DBNull.Value Then
                            oSituacao.sCOD_SITUACAO = CStr(.Item("COD_SITUACAO"))
                            oSituacao.sDSC_SITUACAO = .Item("DSC_SITUACAO").ToString
                            ' A refusal ends the method with False through Exit Try and skips the
                            ' True at the end.
                            If Not ClassLocal.VerificaSituacao(oSituacao) Then
                                sLinha = sLinha & "Verifica TB_SITUACAO ERRO  => COD_SITUACAO:" & oSituacao.sCOD_SITUACAO & vbNewLine
                                Exit Try
                            End If
                        End If
                    End With
                Next
            End If
            ' This line is also reached when the read returned no rows.
            AtuSituacao = True
        Catch ex As ThreadAbortException
        Catch ex As Exception
            sLinha = sLinha & "Erro AtuSituacao:" & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("Erro AtuSituacao" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Runs the full refresh of the reference tables. While offline it does nothing and still
    ''' returns True. The Boolean results of the individual Atu* calls are ignored, so a refused row
    ''' in one table does not stop the rest. An exception from any call does stop the run, skipping
    ''' the later tables and the final update command.
    ''' </summary>
    Private Function AtuTabDiv(ByRef sLinha As String, sGetDate As String,
                               sDtOnline As String) As Boolean
        Try
            AtuTabDiv = False
            Mensagem("AtuTabDiv", False, False)
            ' _strGeral is cleared before the sequence starts; AtuTEF and AtuTipoDoc write its sBD
            ' and sIP fields into the log.
            _strGeral = Nothing
            ' This is the only check that gates the sequence; each method called below runs VerOn
            ' again on its own.
            _bOnline = VerOn(_oComandoOnline, False)
            If _bOnline Then
                sLinha += "DeletaTabdiv" & vbNewLine
                ' Local data is deleted before any table is read, for incremental and full loads
                ' alike.
                DeleteTabdiv(sLinha)
                ' Every table below receives the same sDtOnline cutoff and appends to the same
                ' log, in this fixed order.
                sLinha += "GrupoPrd" & vbNewLine
                AtuGrupoPrd(sLinha, sDtOnline)
                sLinha += "Acomp" & vbNewLine
                AtuAcomp(sLinha, sDtOnline)
                sLinha += "Apresentacao" & vbNewLine
                AtuApresentacao(sLinha, sDtOnline)
                sLinha += "ArquivoMagnetico" & vbNewLine
                AtuArquivoMagnetico(sLinha, sDtOnline)
                sLinha += "Atributo1" & vbNewLine
                AtuAtributo1(sLinha, sDtOnline)
                sLinha += "Atributo2" & vbNewLine
                AtuAtributo2(sLinha, sDtOnline)
                sLinha += "CFOP" & vbNewLine
                AtuCfop(sLinha, sDtOnline)
                sLinha += "Classificacao" & vbNewLine
                AtuClassificacao(sLinha, sDtOnline)
                sLinha += "Cofins" & vbNewLine
                AtuCofins(sLinha, sDtOnline)
                sLinha += "ConsultaCheque" & vbNewLine
                AtuConsultaCheque(sLinha, sDtOnline)
                sLinha += "GrupoComissao" & vbNewLine
                AtuGrupoComissao(sLinha, sDtOnline)
                sLinha += "eCommerceConfiguracao" & vbNewLine
                AtueCommerceConfiguracao(sLinha, sDtOnline)
                sLinha += "EnderecoPrd" & vbNewLine
                AtuEnderecoPrd(sLinha, sDtOnline)
                sLinha += "Gavetas" & vbNewLine
                AtuGavetas(sLinha, sDtOnline)
                sLinha += "Balanças" & vbNewLine
                AtuBalancas(sLinha, sDtOnline)
                sLinha += "TEF" & vbNewLine
                AtuTEF(sLinha, sDtOnline)
                sLinha += "GrupoCli" & vbNewLine
                AtuGrupoCli(sLinha, sDtOnline)
                sLinha += "ImpressorasCheque" & vbNewLine
                AtuImpressorasCheque(sLinha, sDtOnline)
                sLinha += "ImpressorasFiscal" & vbNewLine
                AtuImpressorasFiscal(sLinha, sDtOnline)
                sLinha += "InterEstadual" & vbNewLine
                AtuInterEstadual(sLinha, sDtOnline)
                sLinha += "ICMSRelacionado" & vbNewLine
                AtuICMSRelacionado(sLinha, sDtOnline)
                sLinha += "Linha" & vbNewLine
                AtuLinhaPrd(sLinha, sDtOnline)
                sLinha += "MilhagemPremio" & vbNewLine
                AtuMilhagemPremio(sLinha, sDtOnline)
                sLinha += "MVA" & vbNewLine
                AtuMVA(sLinha, sDtOnline)
                sLinha += "NFE_CAD" & vbNewLine
                AtuNFE_CAD(sLinha, sDtOnline)
                sLinha += "OcorrenciaEstoque" & vbNewLine
                AtuOcorrenciaEstoque(sLinha, sDtOnline)
                sLinha += "PBM" & vbNewLine
                AtuPBM(sLinha, sDtOnline)
                sLinha += "PIS" & vbNewLine
                AtuPIS(sLinha, sDtOnline)
                sLinha += "PlanoContas" & vbNewLine
                AtuPlanoContas(sLinha, sDtOnline)
                sLinha += "Setor" & vbNewLine
                AtuSetor(sLinha, sDtOnline)
                sLinha += "Situacao" & vbNewLine
                AtuSituacao(sLinha, sDtOnline)
                sLinha += "TipoCli" & vbNewLine
                AtuTipoCli(sLinha, sDtOnline)
                sLinha += "TipoDoc" & vbNewLine
                AtuTipoDoc(sLinha, sDtOnline)
                sLinha += "TipoFab" & vbNewLine
                AtuTipoFab(sLinha, sDtOnline)
                sLinha += "TipoPrd" & vbNewLine
                AtuTipoPrd(sLinha, sDtOnline)
                sLinha += "TipoLivro" & vbNewLine
                AtuTipoLivro(sLinha, sDtOnline)
                sLinha += "TipoReceituario" & vbNewLine
                AtuReceituario(sLinha, sDtOnline)
                sLinha += "ViaInjetavel" & vbNewLine
                AtuViaInjetavel(sLinha, sDtOnline)
                sLinha += "Origem Documento" & vbNewLine
                AtuOrigemDocumento(sLinha, sDtOnline)
                sLinha += "Operacao Fiscal" & vbNewLine
                AtuOperacaoFiscal(sLinha, sDtOnline)
                sLinha += "Unidade Medida" & vbNewLine
                AtuUnidadeMedida(sLinha, sDtOnline)
                sLinha += "Unidade Produto" & vbNewLine
                AtuUnidadeProduto(sLinha, sDtOnline)
                sLinha += "Final do atuTabdiv " & sGetDate & vbNewLine
                ' After all tables, the command that CommandSql.Update_Down builds from the store
                ' code, the name TABDIV, sGetDate and _sVersao is executed on the shared command;
                ' sGetDate is passed through unchanged.
                _oComandoOnline.CommandText = CommandSql.Update_Down(Almevik.ProPublicas.sCodLoja, "TABDIV", sGetDate, _sVersao)
                ' A failed execution only shows a message, and AtuTabDiv still returns True.
                If _oAdo.GenericExecSqlNonQuery(_oComandoOnline, False, False, True, True) = False Then
                    Mensagem("Não Foi Possível Atualizar Tabdiv", True, False)
                End If
            End If
            AtuTabDiv = True
        Catch ex As ThreadAbortException
        Catch ex As Exception
            ' The log line starts with the online flag, so a failure can be read against the
            ' connection state at that moment.
            sLinha += _bOnline.ToString & " Erro AtuTabDiv: " & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("Erro AtuTabDiv" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Loads the TEF managers for the current store. Unlike the other tables, the cutoff date is
    ''' passed into CommandSql.GerenciadorTEF itself, so no WHERE is cut out here. Returns True
    ''' unless a row is refused or an error occurs.
    ''' </summary>
    Private Function AtuTEF(ByRef sLinha As String, sDtOnline As String) As Boolean
        Dim dtDados As New DataTable
        Dim oTef As ClassEstrutura.TB_TEF = Nothing
        Try
            AtuTEF = False
            Mensagem("Tef", False, False)
            ' The database and IP fields of _strGeral are logged before the read.
            sLinha = sLinha & "Banco = " & _strGeral.sBD & " IP = " & _strGeral.sIP & "." & vbNewLine
            _bOnline = VerOn(_oComandoOnline, False)
            _oComandoOnline.CommandText = CommandSql.GerenciadorTEF(sDtOnline)
            ' Parameters are always cleared, and @CODLOJA is always bound to the store code;
            ' @DTAULTALTERACAO is added only for an incremental load.
            With _oComandoOnline.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja)
                If sDtOnline <> String.Empty Then
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                End If
            End With
            If _oAdo.GenericReadSql(dtDados, _oComandoOnline, "TB_TEF", Nothing, True) AndAlso dtDados.Rows.Count > 0 Then
                sLinha = sLinha & "Dado(s) Encontrado(s) " & CStr(dtDados.Rows.Count) & "." & vbNewLine
                ' This loop has no Sleep or DoEvents pause, only a progress message for each row.
                For i As Integer = 0 To dtDados.Rows.Count - 1
                    Mensagem("Gerenciador TEF " & CStr(i + 1) & " De " & CStr(dtDados.Rows.Count), False, False)
                    With dtDados.Rows(i)
                        oTef = Nothing
                        If .Item("COD_TEF") IsNot DBNull.Value Then
                            oTef.sCOD_TEF = CStr(.Item("COD_TEF"))
                            oTef.sDSC_TEF = .Item("DSC_TEF").ToString
                            oTef.sSTATUS_TEF = .Item("STATUS_TEF").ToString
                            oTef.sDSC_DESCRICAO = .Item("DSC_DESCRICAO").ToString
                            ' The store code comes from Almevik.ProPublicas.sCodLoja rather than
                            ' from the row, so every record saved carries the current store.
                            oTef.sCOD_LOJA = Almevik.ProPublicas.sCodLoja
                            If Not ClassLocal.VerificaTef(oTef) Then
                                sLinha = sLinha & "Verifica TB_TEF ERRO  => COD_TEF:" & oTef.sCOD_TEF & vbNewLine
                                Exit Try
                            End If
                        End If
                    End With
                Next
            End If
            AtuTEF = True
        Catch ex As ThreadAbortException
        Catch ex As Exception
            sLinha = sLinha & "Erro AtuTEF:" & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("Erro AtuTEF" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Loads client types with the same result rule as AtuSetor: True only when rows were read and
    ''' all of them were accepted. It shows no section message before reading, and it skips rows
    ''' whose COD_TIPO_CLIENTE is null.
    ''' </summary>
    Private Function AtuTipoCli(ByRef sLinha As String, sDtOnline As String) As Boolean
        Dim dtDados As New DataTable
        Dim oTipoCli As ClassEstrutura.TB_TIPO_CLIENTE = Nothing
        Try
            AtuTipoCli = False
            _bOnline = VerOn(_oComandoOnline, False)
            _oComandoOnline.CommandText = CommandSql.Tipo_Cliente()
            If sDtOnline <> String.Empty Then
                With _oComandoOnline.Parameters
                    .Clear()
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                End With
            ElseIf _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE") >= 0 Then
                _oComandoOnline.CommandText = _oComandoOnline.CommandText.Substring(0, _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE"))
            End If
            If _oAdo.GenericReadSql(dtDados, _oComandoOnline, "TB_TIPO_CLIENTE", Nothing, True) AndAlso dtDados.Rows.Count > 0 Then
                sLinha = sLinha & "Dado(s) Encontrado(s) " & CStr(dtDados.Rows.Count) & "." & vbNewLine
                For i As Integer = 0 To dtDados.Rows.Count - 1
                    If i Mod 10 = 0 Then
                        Thread.Sleep(10)
                        Application.DoEvents()
                    End If
                    With dtDados.Rows(i)
                        oTipoCli = Nothing
                        If .Item("COD_TIPO_CLIENTE") IsNot DBNull.Value Then
                            oTipoCli.sCOD_TIPO_CLIENTE = CStr(.Item("COD_TIPO_CLIENTE"))
                            oTipoCli.sDSC_TIPO_CLIENTE = .Item("DSC_TIPO_CLIENTE").ToString
                            If Not ClassLocal.VerificaTipoCli(oTipoCli) Then
                                sLinha = sLinha & "Verifica TB_TIPO_CLIENTE ERRO  => COD_TIPO_CLIENTE:" & oTipoCli.sCOD_TIPO_CLIENTE & vbNewLine
                                Exit Try
                            End If
                        End If
                    End With
                Next
                AtuTipoCli = True
            End If
        Catch ex As ThreadAbortException
        Catch ex As Exception
            sLinha = sLinha & "Erro AtuTipoCli:" & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("Erro AtuTipoCli" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Loads document types. On a full load, ClassLocal.DeletaTipoDoc clears the local document
    ''' types first, so the local table is rebuilt from the online rows. If the read then fails or
    ''' returns nothing, the table stays as the delete left it, and the method still returns True.
    ''' </summary>
    Private Function AtuTipoDoc(ByRef sLinha As String, sDtOnline As String) As Boolean
        Dim dtDados As New DataTable
        Dim oTipoDoc As ClassEstrutura.TB_TIPO_DOCUMENTO = Nothing
        Try
            AtuTipoDoc = False
            Mensagem("Tipo Documento", False, False)
            sLinha = sLinha & "Banco = " & _strGeral.sBD & " IP = " & _strGeral.sIP & "." & vbNewLine
            _bOnline = VerOn(_oComandoOnline, False)
            _oComandoOnline.CommandText = CommandSql.Tipo_Documento()
            If sDtOnline <> String.Empty Then
                With _oComandoOnline.Parameters
                    .Clear()
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                End With
            Else
                ' The deletion runs before the query is executed, and only when no cutoff date was
                ' given.
                ClassLocal.DeletaTipoDoc()
                If _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE") >= 0 Then
                    _oComandoOnline.CommandText = _oComandoOnline.CommandText.Substring(0, _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE"))
                End If
            End If
            If _oAdo.GenericReadSql(dtDados, _oComandoOnline, "TB_TIPO_DOCUMENTO", Nothing, True) AndAlso dtDados.Rows.Count > 0 Then
                sLinha = sLinha & "Dado(s) Encontrado(s) " & CStr(dtDados.Rows.Count) & "." & vbNewLine
                For i As Integer = 0 To dtDados.Rows.Count - 1
                    Mensagem("Tipo Documento " & CStr(i + 1) & " De " & CStr(dtDados.Rows.Count), False, False)
                    With dtDados.Rows(i)
                        oTipoDoc = Nothing
                        If .Item("COD_TIPO_DOCUMENTO") IsNot DBNull.Value Then
                            oTipoDoc.sCOD_TIPO_DOCUMENTO = CStr(.Item("COD_TIPO_DOCUMENTO"))
                            oTipoDoc.sDSC_TIPO_DOCUMENTO = .Item("DSC_TIPO_DOCUMENTO").ToString
                            If Not ClassLocal.VerificaTipoDoc(oTipoDoc) Then
                                sLinha = sLinha & "Verifica TB_TIPO_DOCUMENTO ERRO  => COD_TIPO_DOCUMENTO:" & oTipoDoc.sCOD_TIPO_DOCUMENTO & vbNewLine
                                Exit Try
                            End If
                        End If
                    End With
                Next
            End If
            AtuTipoDoc = True
        Catch ex As ThreadAbortException
        Catch ex As Exception
            sLinha = sLinha & "Erro AtuTipoDoc:" & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("Erro AtuTipoDoc" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Loads manufacturer types. A row is saved only when both its code and its description are
    ''' non-null. Returns True unless a row is refused or an error occurs.
    ''' </summary>
    Private Function AtuTipoFab(ByRef sLinha As String, sDtOnline As String) As Boolean
        Dim dtDados As New DataTable
        Dim oTipoFab As ClassEstrutura.TB_TIPO_FABRICANTE = Nothing
        Try
            AtuTipoFab = False
            Mensagem("Tipo Fabricante", False, False)
            _bOnline = VerOn(_oComandoOnline, False)
            _oComandoOnline.CommandText = CommandSql.Tipo_Fabricante()
            If sDtOnline <> String.Empty Then
                With _oComandoOnline.Parameters
                    .Clear()
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                End With
            ElseIf _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE") >= 0 Then
                _oComandoOnline.CommandText = _oComandoOnline.CommandText.Substring(0, _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE"))
            End If
            If _oAdo.GenericReadSql(dtDados, _oComandoOnline, "TB_TIPO_FABRICANTE", Nothing, True) AndAlso dtDados.Rows.Count > 0 Then
                sLinha = sLinha & "Dado(s) Encontrado(s) " & CStr(dtDados.Rows.Count) & "." & vbNewLine
                For i As Integer = 0 To dtDados.Rows.Count - 1
                    Mensagem("Tipo Fabricante " & CStr(i + 1) & " De " & CStr(dtDados.Rows.Count), False, False)
                    With dtDados.Rows(i)
                        oTipoFab = Nothing
                        ' Both columns are checked because both go through CStr, which throws on
                        ' DBNull; a row with either one null is skipped silently.
                        If .Item("COD_TIPO_FABRICANTE") IsNot DBNull.Value AndAlso .Item("DSC_TIPO_FABRICANTE") IsNot DBNull.Value Then
                            oTipoFab.sCOD_TIPO_FABRICANTE = CStr(.Item("COD_TIPO_FABRICANTE"))
                            oTipoFab.sDSC_TIPO_FABRICANTE = CStr(.Item("DSC_TIPO_FABRICANTE"))
                            If Not ClassLocal.VerificaTipoFab(oTipoFab) Then
                                sLinha = sLinha & "Verifica TB_TIPO_FABRICANTE ERRO  => COD_TIPO_FABRICANTE:" & oTipoFab.sCOD_TIPO_FABRICANTE & vbNewLine
                                Exit Try
                            End If
                        End If
                    End With
                Next
            End If
            ' This line is also reached when the read found no rows, unlike AtuSetor and
            ' AtuTipoCli.
            AtuTipoFab = True
        Catch ex As ThreadAbortException
        Catch ex As Exception
            sLinha = sLinha & "Erro AtuTipoFab:" & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("Erro AtuTipoFab" & vbNewLine & ex.Message)
        End Try
    End Function
#End Region

    End Class
