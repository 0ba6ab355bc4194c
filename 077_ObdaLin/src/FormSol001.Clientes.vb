' Copies reference and client tables from the online database into the local store: postal codes,
' CFOP codes, classifications, clients and client notes. Every Atu function takes the same
' sDtOnline switch: an empty value means a full reload that wipes the matching local data first,
' and any other value is bound as @DTAULTALTERACAO to fetch only rows changed since then. Each one
' reuses the shared _oComandoOnline command and _oAdo reader, adds progress to the caller's sLinha
' log and saves rows one by one through ClassLocal. A ClassLocal rejection returns False, an error
' is logged and rethrown wrapped, and a ThreadAbortException is swallowed. AtuCliente calls
' AtuCliObs and three other updaters after its own rows.
Imports System.Threading
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Conexao
Imports Conexao.ADOSeven.GenericSql
Imports Conexao.Util
Imports Integracao
Imports clseCommerce
Imports Almevik
Imports System.Xml.Serialization
Imports System.ServiceModel
Partial Public Class FormSol001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Downloads postal codes. It returns True once the online database is reachable, even when no
    ''' rows come back. It returns False when the database is offline, when a row is rejected, or
    ''' when the thread is aborted.
    ''' </summary>
    Private Function AtuCep(ByRef sLinha As String, ByVal sGetDate As String, ByVal sDtOnline As String) As Boolean
        Dim dt As New DataTable
        Dim oCEP As New ClassEstrutura.TB_CEP
        Try
            ' Starting from False means any early Exit Function or a swallowed thread abort
            ' reports failure to the caller.
            AtuCep = False
            Mensagem("Cep", False, False)
            ' A fresh Server object is created so the log lines below report the current database
            ' name and IP.
            _strGeral = New Conexao.Util.Server
            sLinha &= "Verificando Banco AtuCep." & vbNewLine
            ' The connection state is kept in the shared _bOnline field as well as being used
            ' here; nothing below runs when it is False.
            _bOnline = VerOn(_oComandoOnline, False)
            sLinha &= "Conectado Banco AtuCep = " & _bOnline & vbNewLine

            If _bOnline Then
                sLinha &= "Banco = " & _strGeral.sBD & " IP = " & _strGeral.sIP & "." & vbNewLine
                ' The Boolean tells CommandSql.Cep whether to build the incremental, date-filtered
                ' form of the query.
                _oComandoOnline.CommandText = CommandSql.Cep(sDtOnline <> String.Empty)

                With _oComandoOnline.Parameters
                    ' Parameters are cleared and rebound only for an incremental run, so the date
                    ' parameter matches the filtered query text.
                    If sDtOnline <> String.Empty Then
                        .Clear()
                        .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                    End If
                End With

                ' Sorting by postal code makes the local inserts run in a stable order, and it
                ' makes the progress counter follow that order.
                _oComandoOnline.CommandText &= " ORDER BY NRO_CEP "

                If sDtOnline = String.Empty Then
                    ' On a full load the local postal-code table is emptied before the read, so
                    ' the download fully replaces it. If the read then returns nothing, the table
                    ' stays empty.
                    ClassLocal.DeletaCEP()
                End If

                ' The loop and the download mark run only when the read succeeds and returns at
                ' least one row. An empty result still reaches AtuCep = True.
                If _oAdo.GenericReadSql(dt, _oComandoOnline, "CEP", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                    sLinha &= "Dado(s) Encontrado(s) " & dt.Rows.Count & "." & vbNewLine

                    For p As Integer = 0 To dt.Rows.Count - 1
                        Mensagem("Cep " & p + 1 & " De " & dt.Rows.Count, False, False)
                        ' The code pauses and pumps Windows messages on rows 0, 10, 20 and so on,
                        ' which keeps the form responsive. For 25 rows that gives three pauses,
                        ' while the status shows "Cep 1 De 25" through "Cep 25 De 25".
                        If p Mod 10 = 0 Then
                            Thread.Sleep(10)
                            System.Windows.Forms.Application.DoEvents()
                        End If
                        With dt.Rows(p)
                            oCEP = New ClassEstrutura.TB_CEP
                            ' Rows missing either the postal code or the street description are
                            ' skipped silently, and the loop goes on to the next row.
                            If .Item("NRO_CEP") IsNot DBNull.Value AndAlso .Item("DSC_ENDERECO") IsNot DBNull.Value Then
                                oCEP.sNRO_CEP = .Item("NRO_CEP").ToString
                                oCEP.sCOD_MUNICIPIO = .Item("COD_MUNICIPIO").ToString
                                oCEP.sUF = .Item("UF").ToString
                                oCEP.sDSC_ENDERECO = CStr(.Item("DSC_ENDERECO"))
                                oCEP.sDSC_MUNICIPIO = .Item("DSC_MUNICIPIO").ToString
                                oCEP.sCOD_USUARIO = .Item("COD_USUARIO").ToString

                                ' The first rejected row stops the whole run, leaving AtuCep
                                ' False. Rows saved before it stay saved, and no download mark is
                                ' written.
                                If Not ClassLocal.VerificaCep(oCEP) Then
                                    sLinha &= "Verifica TB_CEP ERRO" & vbNewLine
                                    Exit Function
                                End If
                            End If
                        End With
                    Next

                    ' The download of "CEP" for this store is recorded with the caller's timestamp
                    ' and the program version, but only after every row has been saved.
                    _oComandoOnline.CommandText = CommandSql.Update_Down(ProPublicas.sCodLoja, "CEP", sGetDate, _sVersao)
                    _oAdo.GenericExecSqlNonQuery(_oComandoOnline, False, False, True, True)
                End If
                AtuCep = True
            End If
        Catch ex As ThreadAbortException

        Catch ex As Exception

            ' The message is appended to the caller's log before rethrowing. The new exception
            ' carries only the message text, not the original stack or inner exception.
            sLinha &= "ERRO AtuCep: " & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("Erro AtuCep" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Downloads CFOP codes. The VerOn result is ignored, so this runs whether or not the
    ''' connection check passes. A full load deletes no local rows first; rows are simply passed to
    ''' VerificaCFOP.
    ''' </summary>
    Private Function AtuCfop(ByRef sLinha As String, ByVal sDtOnline As String) As Boolean
        Dim dt As New DataTable
        Dim oCFOP As New ClassEstrutura.TB_CFOP
        Try
            AtuCfop = False
            Mensagem("CFOP", False, False)
            VerOn(_oComandoOnline, False)
            _oComandoOnline.CommandText = CommandSql.Cfop()

            If sDtOnline <> String.Empty Then
                With _oComandoOnline.Parameters
                    .Clear()
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                End With
            Else
                ' For a full load the query is cut at its first "WHERE", found case-insensitively,
                ' which drops the date filter. A text like "SELECT ... FROM T WHERE X >= @D"
                ' becomes "SELECT ... FROM T ", so all rows are read.
                If _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE") >= 0 Then
                    _oComandoOnline.CommandText = _oComandoOnline.CommandText.Substring(0, _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE"))
                End If

            End If

            ' The ORDER BY is appended after any truncation, so it is never cut off along with the
            ' WHERE clause.
            _oComandoOnline.CommandText &= " ORDER BY IDE_CFOP"

            If _oAdo.GenericReadSql(dt, _oComandoOnline, "TB_CFOP", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                sLinha &= "Dado(s) Encontrado(s) " & dt.Rows.Count & "." & vbNewLine

                For p As Integer = 0 To dt.Rows.Count - 1
                    Mensagem("CFOP " & p + 1 & " De " & dt.Rows.Count, False, False)
                    With dt.Rows(p)
                        oCFOP = New ClassEstrutura.TB_CFOP
                        ' Rows without a COD_CFOP are skipped. The other columns go through
                        ' ToString, so DBNull values turn into empty strings.
                        If .Item("COD_CFOP") IsNot DBNull.Value Then


                            oCFOP.sCOD_CFOP = .Item("COD_CFOP").ToString
                            oCFOP.sDSC_CFOP = .Item("DSC_CFOP").ToString
                            oCFOP.sFLAG_CFOP = .Item("FLAG_CFOP").ToString
                            oCFOP.sTIP_CFOP = .Item("TIP_CFOP").ToString


                            ' A rejection logs the offending code and returns False, and the
                            ' remaining rows are not processed.
                            If Not ClassLocal.VerificaCFOP(oCFOP) Then
                                sLinha &= "Verifica TB_CFOP ERRO  => COD_CFOP:" & oCFOP.sCOD_CFOP & vbNewLine
                                Exit Function
                            End If

                        End If
                    End With
                Next

            End If
            ' True is returned whether or not rows were found. Unlike AtuCep and AtuCliente, no
            ' download mark is written here.
            AtuCfop = True
        Catch ex As ThreadAbortException

        Catch ex As Exception

            sLinha &= "Erro Cfop:" & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("Erro Cfop" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Downloads classifications. A full load first clears the local fiscal operations for this
    ''' store and the local NCM data, then runs AtuPrdNcm against the online database, and only then
    ''' reads the classification rows.
    ''' </summary>
    Private Function AtuClassificacao(ByRef sLinha As String, ByVal sDtOnline As String) As Boolean
        Dim dt As New DataTable
        Dim dtComp As New DataTable
        Dim oClassificacao As New ClassEstrutura.TB_CLASSIFICACAO
        Dim cVeri As New SStrings
        Try
            AtuClassificacao = False
            Mensagem("Classificação", False, False)
            VerOn(_oComandoOnline, False)
            ' These deletions and the online statement happen before the read, so a later failure
            ' leaves them already applied.
            If sDtOnline = String.Empty Then
                ClassLocal.DeletaOperacaoFiscal(ProPublicas.sCodLoja)
                ClassLocal.DeletaNCM()
                _oComandoOnline.CommandText = CommandSql.AtuPrdNcm
                _oAdo.GenericExecSqlNonQuery(_oComandoOnline, True, False, True, True)
            End If
            _oComandoOnline.CommandText = CommandSql.Classificacao

            If sDtOnline <> String.Empty Then
                With _oComandoOnline.Parameters
                    .Clear()
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                End With
            Else
                ' This uses the same WHERE truncation as AtuCfop, so a full load reads every
                ' classification. No ORDER BY is added, so the row order is whatever the database
                ' returns.
                If _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE") >= 0 Then
                    _oComandoOnline.CommandText = _oComandoOnline.CommandText.Substring(0, _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE"))
                End If

            End If

            If _oAdo.GenericReadSql(dt, _oComandoOnline, "TB_CLASSIFICACAO", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                sLinha &= "Dado(s) Encontrado(s) " & dt.Rows.Count & "." & vbNewLine

                For p As Integer = 0 To dt.Rows.Count - 1
                    Mensagem("Classificação " & p + 1 & " De " & dt.Rows.Count, False, False)
                    ' Every tenth row, starting at row 0, the code yields briefly and pumps UI
                    ' messages, as AtuCep does.
                    If p Mod 10 = 0 Then
                        Thread.Sleep(10)
                        System.Windows.Forms.Application.DoEvents()
                    End If
                    With dt.Rows(p)
                        oClassificacao = New ClassEstrutura.TB_CLASSIFICACAO
                        If .Item("COD_CLASSIFICACAO") IsNot DBNull.Value Then


                            ' The value is assigned without ToString, unlike the description on
                            ' the next line, so it relies on VB's implicit conversion of the
                            ' column value.
                            oClassificacao.sCOD_CLASSIFICACAO = .Item("COD_CLASSIFICACAO")
                            oClassificacao.sDSC_CLASSIFICACAO = .Item("DSC_CLASSIFICACAO").ToString


                            ' The first rejected classification ends the run with False and logs
                            ' its code.
                            If Not ClassLocal.VerificaClassificacao(oClassificacao) Then
                                sLinha &= "Verifica TB_CLASSIFICACAO ERRO  => COD_CLASSIFICACAO:" & oClassificacao.sCOD_CLASSIFICACAO & vbNewLine
                                Exit Function
                            End If

                        End If
                    End With
                Next
            End If
            AtuClassificacao = True
        Catch ex As ThreadAbortException

        Catch ex As Exception

            sLinha &= "Erro AtuClassificacao:" & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("Erro AtuClassificacao" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Downloads clients and then their dependent data. It follows the same online check,
    ''' full-or-incremental query and per-row save as AtuCep, then chains four more updaters. The
    ''' download mark is written only when all of them succeed.
    ''' </summary>
    Private Function AtuCliente(ByRef sLinha As String, ByVal sGetDate As String, ByVal sDtOnline As String) As Boolean
        Dim dt As New DataTable
        Dim dtAtualiza As New DataSet
        Dim oCliente As New ClassEstrutura.TB_CLIENTE
        Dim sCodigo As String = New String(CStr(String.Empty))
        Dim niveis As String = New String(CStr(String.Empty))
        Try
            AtuCliente = False
            Mensagem("Cliente", False, False)
            _strGeral = New Conexao.Util.Server
            sLinha &= "Verificando Banco AtuCliente." & vbNewLine
            _bOnline = VerOn(_oComandoOnline, False)
            sLinha &= "Conectado Banco AtuCliente = " & _bOnline & vbNewLine

            If _bOnline Then
                sLinha &= "Banco = " & _strGeral.sBD & " IP = " & _strGeral.sIP & "." & vbNewLine

                ' Before wiping the local clients on a full load, the code logs an occurrence that
                ' carries the company's billing date and the store code.
                If sDtOnline = String.Empty Then ' Carga Completa
                    Registra_Ocor("Zerou Cliente Base Local", _oData.DToS(drEmpresa("Dta_Faturamento")), ProPublicas.sCodLoja, "S", ProPublicas.sCodLoja, "OBDALIN", Nothing)
                    ClassLocal.DeletaCliente()
                End If

                _oComandoOnline.CommandText = CommandSql.Cliente
                If sDtOnline <> String.Empty Then
                    With _oComandoOnline.Parameters
                        .Clear()
                        .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                    End With
                Else
                    ' The date filter is dropped for a full load by cutting the query at its first
                    ' WHERE, as in AtuCfop.
                    If _oComandoOnline.CommandText.ToUpper().IndexOf("WHERE") >= 0 Then
                        _oComandoOnline.CommandText = _oComandoOnline.CommandText.Substring(0, _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE"))
                    End If

                End If

                If _oAdo.GenericReadSql(dt, _oComandoOnline, "TB_CLIENTE", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                    sLinha &= "Dado(s) Encontrado(s) " & dt.Rows.Count & "." & vbNewLine

                    For p As Integer = 0 To dt.Rows.Count - 1
                        Mensagem("Cliente " & p + 1 & " De " & dt.Rows.Count, False, False)
                        With dt.Rows(p)
                            oCliente = New ClassEstrutura.TB_CLIENTE
                            ' Rows whose client code is null or blank after trimming are skipped.
                            If .Item("COD_CLIENTE") IsNot DBNull.Value AndAlso .Item("COD_CLIENTE").trim <> String.Empty Then

                                oCliente.sCOD_CLIENTE = .Item("COD_CLIENTE")
                                oCliente.sCNPJ_CPF = .Item("CNPJ_CPF").ToString
                                oCliente.sCOD_EXTERNO = .Item("COD_EXTERNO").ToString
                                oCliente.sCOD_GRUPO = .Item("COD_GRUPO").ToString
                                oCliente.sCOD_LOJA = .Item("COD_LOJA").ToString
                                oCliente.sCOD_LIMITADOR_DESCONTO = .Item("COD_LIMITADOR_DESCONTO").ToString
                                oCliente.sCOD_PROMOCAO = .Item("COD_PROMOCAO").ToString
                                oCliente.sCOD_RESPONSAVEL = .Item("COD_RESPONSAVEL").ToString
                                oCliente.sCOD_SOBREPOSICAO_DESCONTO = .Item("COD_SOBREPOSICAO_DESCONTO").ToString
                                oCliente.sCOD_TIPO_CLIENTE = .Item("COD_TIPO_CLIENTE").ToString
                                oCliente.sCOD_TIPO_DESCONTO = .Item("COD_TIPO_DESCONTO").ToString
                                oCliente.sCOD_TIPO_DOCUMENTO = .Item("COD_TIPO_DOCUMENTO").ToString
                                oCliente.sCOD_USER = .Item("COD_USER").ToString
                                ' CDec fails on DBNull, so a null in any numeric column throws an
                                ' exception. The Catch below then reports it with this client's
                                ' code.
                                oCliente.dCOMISSAO_ENTREGA = CDec(.Item("COMISSAO_ENTREGA"))
                                oCliente.dCOMISSAO_VENDA = CDec(.Item("COMISSAO_VENDA"))
                                oCliente.sCOMPLEMENTO = .Item("COMPLEMENTO").ToString
                                ' The inclusion date is always converted, while birth and due
                                ' dates are converted only when present and otherwise keep the
                                ' object's defaults.
                                oCliente.sDTA_INCLUSAO = _oData.DToS(.Item("DTA_INCLUSAO"))

                                If .Item("DTA_NASCIMENTO") IsNot DBNull.Value Then
                                    oCliente.sDTA_NASCIMENTO = _oData.DToS(.Item("DTA_NASCIMENTO"))
                                End If

                                If .Item("DTA_VENCIMENTO") IsNot DBNull.Value Then
                                    oCliente.sDTA_VENCIMENTO = _oData.DToS(.Item("DTA_VENCIMENTO"))
                                End If

                                oCliente.sFLAG_DEBITO_CUPOM = .Item("FLAG_DEBITO_CUPOM").ToString
                                oCliente.sFLAG_FIXA_PROMOCAO = .Item("FLAG_FIXA_PROMOCAO").ToString
                                oCliente.sFLAG_GERA_COD_DEPENDENTE = .Item("FLAG_GERA_COD_DEPENDENTE").ToString
                                oCliente.sFLAG_LIMITE_CREDITO = .Item("FLAG_LIMITE_CREDITO").ToString
                                oCliente.sFLAG_MILHAGEM = .Item("FLAG_MILHAGEM").ToString
                                oCliente.sFLAG_SEXO = .Item("FLAG_SEXO").ToString
                                oCliente.sFLAG_TICKET_SIMPLIFICADO = .Item("FLAG_TICKET_SIMPLIFICADO").ToString
                                oCliente.sFLAG_VALOR_CORRIGIDO = .Item("FLAG_VALOR_CORRIGIDO").ToString
                                oCliente.sFLG_PBM = .Item("FLG_PBM").ToString
                                oCliente.sINSC_ESTADUAL = .Item("INSC_ESTADUAL").ToString
                                oCliente.sMUNICIPIO = .Item("MUNICIPIO").ToString
                                oCliente.sNOME_FANTASIA = .Item("NOME_FANTASIA").ToString
                                oCliente.sNOME_LOGRADOURO = .Item("NOME_LOGRADOURO").ToString
                                oCliente.sNRO_CELULAR = .Item("NRO_CELULAR").ToString
                                oCliente.sNRO_CEP = .Item("NRO_CEP").ToString
                                oCliente.sNRO_DDD = .Item("NRO_DDD").ToString
                                oCliente.sNRO_DOCUMENTO = .Item("NRO_DOCUMENTO").ToString
                                oCliente.sNRO_FAX = .Item("NRO_FAX").ToString
                                oCliente.sNRO_FONE = .Item("NRO_FONE").ToString
                                oCliente.sPAIS = .Item("PAIS").ToString
                                oCliente.sRAZAO_SOCIAL = .Item("RAZAO_SOCIAL").ToString
                                oCliente.sSENHA = .Item("SENHA").ToString
                                oCliente.sSTATUS_CLIENTE = .Item("STATUS_CLIENTE").ToString
                                oCliente.sUF = .Item("UF").ToString
                                oCliente.sBAIRRO = .Item("BAIRRO").ToString
                                oCliente.dCOMISSAO_ENTREGA = CDec(.Item("COMISSAO_ENTREGA"))
                                oCliente.dCOMISSAO_VENDA = CDec(.Item("COMISSAO_VENDA"))
                                oCliente.dDESCONTO = CDec(.Item("DESCONTO"))
                                oCliente.dDIAS_BACKUP = CDec(.Item("DIAS_BACKUP"))
                                oCliente.dDIAS_CARENCIA = CDec(.Item("DIAS_CARENCIA"))
                                oCliente.dENCARGOS = CDec(.Item("ENCARGOS"))
                                oCliente.dJUROS_DIA = CDec(.Item("JUROS_DIA"))
                                oCliente.sNRO_IMOVEL = .Item("NRO_IMOVEL").ToString.Trim()
                                oCliente.dPERCT_FATURA = CDec(.Item("PERCT_FATURA"))
                                oCliente.dVLR_LIMITE_CREDITO = CDec(.Item("VLR_LIMITE_CREDITO"))
                                oCliente.sCOD_SETOR = .Item("COD_SETOR").ToString
                                oCliente.sCOD_SUFRAMA = .Item("COD_SUFRAMA").ToString
                                ' A rejected client ends the run with False. Its code is logged,
                                ' and the INI key still holds the previous client's code.
                                If Not ClassLocal.VerificaCliente(oCliente) Then
                                    sLinha &= "Verifica TB_CLIENTE ERRO  => COD_CLIENTE:" & oCliente.sCOD_CLIENTE & vbNewLine
                                    Exit Function
                                End If
                                ' Each saved client's code is written to Obdalin.ini in the
                                ' current directory. A key still present after a run shows the
                                ' last client saved before a failure or abort.
                                sCodigo = CStr(.Item("COD_CLIENTE"))
                                objINI.VarIni("Cliente", "Codigo", sCodigo, CurDir() & "\" & "Obdalin.ini", "R")
                            End If

                        End With
                    Next
                    ' The key is removed only after the loop finishes without an early exit or
                    ' exception, so its presence marks an incomplete run.
                    objINI.DelChave("Cliente", "Codigo", CurDir() & "\" & "Obdalin.ini")

                    ' The dependent updates run in a fixed order and only when client rows were
                    ' found. The first one that returns False exits with AtuCliente False and
                    ' skips the download mark.
                    If Not AtuConsumidor(sLinha, sDtOnline) Then Exit Function
                    If Not AtuCliObs(sLinha, sDtOnline) Then Exit Function
                    If Not AtuEnderecos(sLinha, sDtOnline) Then Exit Function
                    If Not AtuContato(sLinha, sDtOnline) Then Exit Function

                    ' The CLIENTE download is recorded only after the clients and all four
                    ' dependent updates have succeeded.
                    _oComandoOnline.CommandText = CommandSql.Update_Down(ProPublicas.sCodLoja, "CLIENTE", sGetDate, _sVersao)
                    _oAdo.GenericExecSqlNonQuery(_oComandoOnline, False, False, True, True)
                End If
                AtuCliente = True
            End If
        Catch ex As ThreadAbortException

        Catch ex As Exception

            sLinha &= "ERRO AtuCliente: " & vbNewLine & ex.Message & vbNewLine
            ' oCliente is recreated for each row, so the code in the message belongs to the row
            ' being processed when the error occurred. It is empty if that row had been skipped.
            Throw New Exception("Erro AtuCliente (" & oCliente.sCOD_CLIENTE & ")" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Saves client notes in bulk. It starts as True, so an empty result or a failed read counts as
    ''' success. sdtOnline goes straight to CommandSql.CliObs instead of being bound as a parameter.
    ''' </summary>
    Private Function AtuCliObs(ByRef sLinha As String, ByVal sdtOnline As String) As Boolean
        Dim dt As New DataTable
        Try

            AtuCliObs = True
            VerOn(_oComandoOnline, False)
            _oComandoOnline.CommandText = CommandSql.CliObs(sdtOnline)
            If _oAdo.GenericReadSql(dt, _oComandoOnline, "TB_CLI_OBS", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                ' Switching to False before the save means that a thread abort during
                ' VerificaCliObs is reported as failure.
                AtuCliObs = False
                Mensagem("Gravando Cliobs", False, False)
                ' The whole table goes to ClassLocal in one call, and its result becomes the
                ' return value that AtuCliente checks.
                AtuCliObs = ClassLocal.VerificaCliObs(dt)
            End If

        Catch ex As ThreadAbortException

        Catch ex As Exception

            ' As in the other updaters, the failure is logged and rethrown, and the exception then
            ' propagates through AtuCliente's own handler.
            sLinha &= "ERRO AtuCliObs: " & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("Erro AtuCliObs" & vbNewLine & ex.Message)
        End Try

    End Function

End Class
