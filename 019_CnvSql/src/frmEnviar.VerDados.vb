' Validates or creates SQL Server reference data and copies one client's DBF records into the
' database during a transfer. The small Ver* lookups query SQL Server through a fresh
' GenericCommand on GenericConnection. They return the code when it exists or was created there,
' and DBNull otherwise. VerDados reads the client's C and I DBF files, plus the F and A files for
' some client types. It builds statements with the Cadastra* helpers and sends them through the
' shared oComando and _sqlAdapter in batches sized from cnvsql.ini. SqlException is rethrown by
' every method; other exceptions become DBNull in the lookups or a wrapped exception in VerDados.
Imports System.Data.SqlClient
Imports System.Text
Imports Conexao
Imports Conexao.GenericCommand
Imports Conexao.ADOSeven
Imports Auxiliares.Publicas
Imports Almevik.ProPublicas
Imports Almevik.StringConexao

Partial Public Class frmEnviar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the classification code when a classification row exists for sCodLoja, or after
    ''' inserting a default sales exit operation for it. A blank code is replaced by ZZ. The result
    ''' is DBNull when the classification read fails or a non-SQL exception occurs. The return type
    ''' is Object, so callers may receive either a String or DBNull.
    ''' </summary>
    Private Function VerClasFis(sClasFis As String, sTributacao As String, dTributacao As Decimal, sSituacao As String, dSituacao As Decimal)
        Dim oAdo As New GenericCommand
        Dim oDt As New DataTable
        Dim sStr As New String("")
        Dim sIdeCfop As New String("")

        Try
            oAdo.Connection = GenericConnection

            ' A blank classification becomes ZZ. If the INI key Cfop/ZZ yields a non-empty value,
            ' the method returns ZZ at once with no database work. S is passed for that key once
            ' the ZZ operation has been inserted.
            If Trim(sClasFis) = String.Empty Then
                sClasFis = "ZZ"
                VerClasFis = "ZZ"
                objINI.VarInis("Cfop", "ZZ", sIdeCfop, CurDir() & "\CNVSQL.INI", "RW")

                If sIdeCfop <> String.Empty Then
                    Exit Function
                End If
            End If

            ' The CFOP identifier is cached in CNVSQL.INI under Cfop/IDE, so the CFOP table is
            ' queried only while that key is empty.
            objINI.VarInis("Cfop", "IDE", sStr, CurDir() & "\CNVSQL.INI", "R")

            If sStr = String.Empty Then
                oAdo.CommandText = SelectCfop()
                oAdo.Parameters.Clear()
                ' The identifier is taken from the first row found for CFOP 5102 and written back
                ' to the INI for later calls.
                oAdo.Parameters.AddWithValue("@CODCFOP", "5102")
                If _sqlAdapter.GenericReadSql(oDt, oAdo, "CFOP", Nothing, True) Then
                    If oDt.Rows.Count > 0 Then
                        sStr = oDt.Rows(0)("IDE_CFOP").ToString
                        objINI.VarInis("Cfop", "IDE", sStr, CurDir() & "\CNVSQL.INI", "W")
                    End If
                End If
            End If

            ' A failed read leaves the else branch to return DBNull. A successful read with rows
            ' returns the code without inserting anything.
            oAdo.CommandText = StringConexao.Classificacao(sClasFis, "", "", sCodLoja)
            oDt = New DataTable

            If _sqlAdapter.GenericReadSql(oDt, oAdo, "CLASFIS", Nothing, True) Then
                VerClasFis = sClasFis
                If oDt.Rows.Count = 0 Then
                    With oAdo.Parameters
                        .Clear()

                        If sClasFis = String.Empty Then sClasFis = "ZZ"

                        .AddWithValue("@CODCLASSIFICACAO", sClasFis)
                        ' When neither the INI nor the CFOP query supplied an identifier,
                        ' Convert.ToInt32 throws on the empty string, and the general catch makes
                        ' the result DBNull.
                        .AddWithValue("@IDECFOP", Convert.ToInt32(sStr))
                        .AddWithValue("@FLGTIPOOPERACAO", "V")
                        .AddWithValue("@FLGOPERACAO", "S")
                        .AddWithValue("@FLGCGCPF", "N")

                        If oDt.Rows.Count > 0 AndAlso oDt.Rows(0)("PRINCIPAL").ToString.ToUpper = "S" Then
                            .AddWithValue("@FLGPRINCIPAL", "N")
                        Else
                            .AddWithValue("@FLGPRINCIPAL", "S")
                        End If

                        ' Combines the company's billing date from drEmpresa with the current time
                        ' as produced by oData.DToHS.
                        .AddWithValue("@DTAULT_ALTERACAO", drEmpresa("DTA_FATURAMENTO") & " " & oData.DToHS(Now))
                        .AddWithValue("@FLGDEFAULT", "S")
                        .AddWithValue("@DSCOPERACAO", "Venda")
                        .AddWithValue("@FLGESTADO", "D")

                        ' An empty taxation code defaults to F, and an empty situation code
                        ' defaults to 060 further down. The percentages are passed through
                        ' unchanged.
                        If sTributacao = String.Empty Then sTributacao = "F"

                        .AddWithValue("@CODTRIBUTACAO", sTributacao)
                        .AddWithValue("@PERTRIBUTACAO", dTributacao)

                        If sSituacao = String.Empty Then
                            .AddWithValue("@CODSITUACAO", "060")
                        Else
                            .AddWithValue("@CODSITUACAO", sSituacao)
                        End If

                        .AddWithValue("@PERSITUACAO", dSituacao)
                        .AddWithValue("@CODLOJA", Trim(drEmpresa("COD_LOJA")))
                    End With

                    oAdo.CommandText = CommandCnvsql.InserirOperacaoSaida()
                    _sqlAdapter.GenericExecSqlNonQuery(oAdo, True, False, True, True)

                    ' Only the ZZ classification is recorded in the INI. Other codes are detected
                    ' by the classification query on later calls.
                    If sClasFis = "ZZ" Then
                        sIdeCfop = "S"
                        objINI.VarInis("Cfop", "ZZ", sIdeCfop, CurDir() & "\CNVSQL.INI", "RW")
                    End If
                End If
            Else
                VerClasFis = DBNull.Value
            End If
        Catch ex3 As SqlException
            Throw ex3
        Catch ex As Exception
            VerClasFis = DBNull.Value
        End Try
    End Function

    ''' <summary>
    ''' Copies one client's dependents, dependents of dependents, titles, sales and sold items in
    ''' that order, each group in batches. The Boolean result is whatever the most recently executed
    ''' batch returned. When no batch runs at all, the function returns False.
    ''' </summary>
    Private Function VerDados(sCodCliente As String, sTpCliente As String, sCodAnt As String) As Boolean
        Dim dtC As New DataTable 'CLIENTE
        Dim dtI As New DataTable 'ITENS - PARTE
        Dim dtF As New DataTable 'DEPENDENTES
        Dim dtA As New DataTable 'DEPENDENTES DO DEPENDENTE
        Dim sDbf As New StringBuilder
        Dim rwC() As DataRow
        Dim rwI() As DataRow
        Dim rwF() As DataRow
        Dim rwA() As DataRow
        Dim rwWork() As DataRow

        Dim iQtdVez As Integer, iQtdReg As Integer, iQtdPrt As Integer
        Dim sQtdReg As New String("")
        Dim sQtdVez As New String("")
        Dim sStr As New String("")
        Dim sCodigo As New String("")
        Dim sDataFat As New String("")

        Try
            iQtdVez = 0
            iQtdReg = 0
            iQtdPrt = 0
            sQtdReg = "1000"
            sQtdVez = "500"
            ' Batch sizes come from the QtdVez section of cnvsql.ini, with 1000 for dependents and
            ' 500 for titles, sales and items. They are converted with Convert.ToInt32 at each
            ' test, so a non-numeric value throws inside the loops.
            objINI.VarInis("QtdVez", "Dep", sQtdReg, CurDir() & "\cnvsql.ini", "RW")
            objINI.VarInis("QtdVez", "Vda", sQtdVez, CurDir() & "\cnvsql.ini", "RW")

            ' sCodAnt, when given, only selects which DBF files are read. The statements are still
            ' built with sCodCliente.
            If sCodAnt <> String.Empty Then
                sCodigo = sCodAnt
            Else
                sCodigo = sCodCliente
            End If
            ' RECUPERANDO DADOS

            If sTpCliente = "CC" Or sTpCliente = "CN" Then
                ' Only client types CC and CN load the F and A files. For other types dtF and dtA
                ' stay empty, so their sections are skipped.
                dtF = ClassDbf.BuscaDep("F" & sCodigo & ".dbf")
            End If

            If sTpCliente = "CC" Or sTpCliente = "CN" Then
                dtA = ClassDbf.BuscaDepDep("A" & sCodigo & ".dbf")
            End If

            ' sStr accumulates a trail of reached stages. It is added to the message of a wrapped
            ' exception to show how far the copy got.
            sStr &= "LENDO DBF => "
            dtC = ClassDbf.BuscaC("C" & sCodigo & ".dbf")
            dtI = ClassDbf.BuscaI("I" & sCodigo & ".dbf")
            ' LENDO DBF
            sStr &= "DEPENDENTE =>"

            ' dependentes
            If dtF.Rows.Count > 0 Then 'DEPENDENTE
                sDbf = New StringBuilder

                For iAtu = 0 To dtF.Rows.Count - 1
                    MostrarNatela(" Cliente " & sCodCliente & " Dependente " & iAtu + 1 & " De " & dtF.Rows.Count, dtF.Rows.Count, iAtu + 1)
                    sDbf.AppendLine(CadastraDep(dtF.Rows(iAtu), iQtdVez, sCodCliente))

                    ' The first flush happens at index 1000, after rows 0 through 1000 are
                    ' appended, so it holds 1001 statements. Later flushes hold 1000 each. The
                    ' remainder is sent after the loop.
                    If iAtu > 0 AndAlso iAtu Mod Convert.ToInt32(sQtdReg) = 0 Then
                        oComando.CommandText = sDbf.ToString
                        If oComando.CommandText.Trim <> String.Empty Then
                            MostrarNatela(" Cliente " & sCodCliente & " Gravando Dependente(s) ", 0, 0)
                            VerDados = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, False, False)
                            sDbf = New StringBuilder
                        End If
                    End If
                Next

                ' Sends whatever the loop did not flush. The Trim test skips the call when nothing
                ' is left.
                oComando.CommandText = sDbf.ToString
                If oComando.CommandText.Trim <> String.Empty Then
                    MostrarNatela(" Cliente " & sCodCliente & " Gravando Dependente(s) ", 0, 0)
                    VerDados = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, False, False)
                    sDbf = New StringBuilder
                End If
            End If
            sStr &= "DEP DEP => "
            ' dependentes Dos dependentes.
            If dtA.Rows.Count > 0 Then
                sDbf = New StringBuilder

                ' Dependents of dependents use the same batching rule as dependents and are sent
                ' only after all dependent batches.
                For iAtu = 0 To dtA.Rows.Count - 1
                    MostrarNatela(" Cliente " & sCodCliente & " Dependente Do Dependente " & CStr(iAtu) & " De " & dtA.Rows.Count, dtA.Rows.Count, iAtu + 1)
                    sDbf.AppendLine(CadastraDepDep(dtA.Rows(iAtu), sCodCliente, iQtdVez))

                    If iAtu > 0 AndAlso iAtu Mod Convert.ToInt32(sQtdReg) = 0 Then
                        oComando.CommandText = sDbf.ToString
                        If oComando.CommandText.Trim <> String.Empty Then
                            MostrarNatela(" Cliente " & sCodCliente & " Gravando Dependente Do Dependente", 0, 0)
                            VerDados = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, False, False)
                            sDbf = New StringBuilder
                        End If
                    End If
                Next

                oComando.CommandText = sDbf.ToString
                If oComando.CommandText.Trim <> String.Empty Then
                    MostrarNatela(" Cliente " & sCodCliente & " Gravando Dependente Do Dependente", 0, 0)
                    VerDados = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, False, False)
                    sDbf = New StringBuilder
                End If

            End If

            sStr &= "TITULO E VENDAS => "
            ' TITULO E VENDAS.
            If dtC.Rows.Count > 0 Then
                Try
                    ' rwC holds rows with a title number, rwI rows with a sale number, and rwA
                    ' sale rows that also carry nr_titq. All three filter on emission date from
                    ' the date box. If Select throws with the converted date, the catch rebuilds
                    ' the date as a #...# literal and filters again.
                    rwC = dtC.Select("nr_tit <> '' and dt_emis >= '" & oData.CToDT(DataMaskedTextBox.Text) & "'")
                    rwI = dtC.Select("nr_vda <> '' and dt_emis >= '" & oData.CToDT(DataMaskedTextBox.Text) & "'")
                    rwA = dtC.Select("nr_vda <> '' and nr_titq <> '' and dt_emis >= '" & oData.CToDT(DataMaskedTextBox.Text) & "'")
                Catch ex As Exception
                    sDataFat = oData.CToS(DataMaskedTextBox.Text)
                    ' oData.CToS is taken to give yyyyMMdd, so the substrings at 4, 6 and 0
                    ' produce MM/dd/yyyy. The time 00:00:01 AM is then appended inside #
                    ' delimiters.
                    sDataFat = sDataFat.Substring(4, 2) & "/" & sDataFat.Substring(6, 2) & "/" & sDataFat.Substring(0, 4)
                    sDataFat &= " 00:00:01 AM#"
                    sDataFat = "#" & sDataFat

                    rwC = dtC.Select("nr_tit <> '' and dt_emis >= '" & sDataFat & "'")
                    rwI = dtC.Select("nr_vda <> '' and dt_emis >= '" & sDataFat & "'")
                    rwA = dtC.Select("nr_vda <> '' and nr_titq <> '' and dt_emis >= '" & sDataFat & "'")
                End Try

                If Not rwC Is Nothing AndAlso rwC.Length > 0 Then
                    iQtdPrt = 0
                    sDbf = New StringBuilder

                    For iAtu = 0 To rwC.Length - 1
                        MostrarNatela(" Cliente " & sCodCliente & " Titulo(s) " & CStr(iAtu) & " De " & rwC.Length, rwC.Length, iAtu + 1)

                        ' Each row is checked against the date box again before its statement is
                        ' added. Only added rows advance iQtdPrt.
                        If rwC(iAtu)("dt_emis") >= oData.CToDT(DataMaskedTextBox.Text) Then
                            sDbf.AppendLine(CadastraTit(rwC(iAtu), sCodCliente, iQtdReg, sTpCliente))
                            iQtdPrt += 1
                        End If

                        ' iQtdPrt does not advance on skipped rows, so this modulo test can stay
                        ' true on several iterations in a row. The empty-text check stops an
                        ' already flushed batch from being sent again.
                        If iQtdPrt > 0 AndAlso iQtdPrt Mod Convert.ToInt32(sQtdVez) = 0 Then
                            oComando.CommandText = sDbf.ToString
                            If oComando.CommandText.Trim <> String.Empty Then
                                MostrarNatela(" Cliente " & sCodCliente & " Gravando Titulo(s) ", 0, 0)
                                VerDados = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, False, False)
                                sDbf = New StringBuilder
                            End If
                        End If
                    Next

                    oComando.CommandText = sDbf.ToString
                    If oComando.CommandText.Trim <> String.Empty Then
                        MostrarNatela(" Cliente " & sCodCliente & " Gravando Titulo(s) ", 0, 0)
                        VerDados = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, False, False)
                        sDbf = New StringBuilder
                    End If
                End If

                If Not rwI Is Nothing AndAlso rwI.Length > 0 Then
                    iQtdPrt = 0
                    sDbf = New StringBuilder

                    For iAtu = 0 To rwI.Length - 1
                        MostrarNatela(" Cliente " & sCodCliente & " Venda(s) " & CStr(iAtu) & " De " & rwI.Length, rwI.Length, iAtu + 1)

                        If rwI(iAtu)("dt_emis") >= oData.CToD(DataMaskedTextBox.Text) Then
                            If dtI.Rows.Count > 0 Then
                                rwF = Nothing
                                ' Passes the item rows with the same sale number to CadastraVda. A
                                ' sale is written only while dtI has at least one row.
                                rwF = dtI.Select("nr_vda = '" & rwI(iAtu)("nr_vda") & "'")

                                sDbf.AppendLine(CadastraVda(rwI(iAtu), sCodCliente, rwF, sCodAnt))
                                iQtdPrt += 1
                            End If
                        End If

                        If iQtdPrt > 0 AndAlso iQtdPrt Mod Convert.ToInt32(sQtdVez) = 0 Then
                            oComando.CommandText = sDbf.ToString
                            If oComando.CommandText.Trim <> String.Empty Then
                                MostrarNatela(" Cliente " & sCodCliente & " Gravando Venda(s) ", 0, 0)
                                VerDados = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, False, False)
                                sDbf = New StringBuilder
                            End If
                        End If
                    Next

                    oComando.CommandText = sDbf.ToString
                    If oComando.CommandText.Trim <> String.Empty Then
                        MostrarNatela(" Cliente " & sCodCliente & " Gravando Venda(s) ", 0, 0)
                        VerDados = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, False, False)
                        sDbf = New StringBuilder
                    End If
                End If

                If Not rwA Is Nothing AndAlso rwA.Length > 0 Then
                    iQtdPrt = 0
                    sDbf = New StringBuilder

                    For iAtu = 0 To rwA.Length - 1
                        MostrarNatela(" Cliente " & sCodCliente & " Titulo(s) " & CStr(iAtu) & " De " & rwA.Length, rwA.Length, iAtu + 1)

                        ' Sale rows that also have a settled title number go through
                        ' CadastraTitVda, batched like titles and sales.
                        If rwA(iAtu)("dt_emis") >= oData.CToD(DataMaskedTextBox.Text) Then
                            sDbf.AppendLine(CadastraTitVda(rwA(iAtu), sCodCliente))
                            iQtdPrt += 1
                        End If

                        If iQtdPrt > 0 AndAlso iQtdPrt Mod Convert.ToInt32(sQtdVez) = 0 Then
                            oComando.CommandText = sDbf.ToString
                            If oComando.CommandText.Trim <> String.Empty Then
                                MostrarNatela(" Cliente " & sCodCliente & " Gravando Titulo(s) ", 0, 0)
                                VerDados = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, False, False)
                                sDbf = New StringBuilder
                            End If
                        End If
                    Next

                    oComando.CommandText = sDbf.ToString
                    If oComando.CommandText.Trim <> String.Empty Then
                        MostrarNatela(" Cliente " & sCodCliente & " Gravando Titulo(s) Venda(s) ", 0, 0)
                        VerDados = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, False, False)
                        sDbf = New StringBuilder
                    End If
                End If

            End If

            sStr &= "ITENS => "
            If dtI.Rows.Count > 0 Then
                iQtdPrt = 0
                sDbf = New StringBuilder

                For iAtu = 0 To dtI.Rows.Count - 1
                    ' Item dates are read through oData.SToD, while titles and sales compare
                    ' dt_emis directly.
                    If oData.SToD(dtI.Rows(iAtu)("dt_emis")) >= oData.CToD(DataMaskedTextBox.Text) Then
                        ' pesquisar no dtc se nao tiver nao grava
                        rwWork = Nothing
                        ' An item is written only when its sale number also appears in the C file.
                        ' The id_acucli of the first matching C row is passed to CadastraItens.
                        rwWork = dtC.Select("nr_vda = '" & dtI.Rows(iAtu)("nr_vda") & "'")

                        If rwWork.Length > 0 Then
                            sDbf.AppendLine(CadastraItens(dtI.Rows(iAtu), rwWork(0)("id_acucli").ToString))
                            iQtdPrt += 1
                        End If
                    End If

                    If iQtdPrt > 0 AndAlso iQtdPrt Mod Convert.ToInt32(sQtdVez) = 0 Then
                        oComando.CommandText = sDbf.ToString
                        If oComando.CommandText.Trim <> String.Empty Then
                            MostrarNatela(" Cliente " & sCodCliente & " Gravando Produto(s) Vendido(s) ", 0, 0)
                            VerDados = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, False, False)
                            sDbf = New StringBuilder
                        End If
                    End If
                Next

                oComando.CommandText = sDbf.ToString
                If oComando.CommandText.Trim <> String.Empty Then
                    MostrarNatela(" Cliente " & sCodCliente & " Gravando Produto(s) Vendido(s) ", 0, 0)
                    VerDados = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, False, False)
                    sDbf = New StringBuilder
                End If
            End If
        Catch ex3 As SqlException
            Throw ex3
        Catch ex As Exception
            ' The wrapped exception keeps the stage trail and the original message, but not the
            ' original exception object.
            VerDados = False
            Throw New Exception("Erro VerDados" & vbCrLf & sStr & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns the product address code when SelectEndpr finds it, otherwise DBNull. A blank code
    ''' returns DBNull without querying.
    ''' </summary>
    Private Function VerEndpr(sEndpr As String)
        Dim oAdo As New GenericCommand
        Dim oDt As New DataTable

        Try
            If Trim(sEndpr) = String.Empty Then
                VerEndpr = DBNull.Value
                Exit Function
            End If

            oAdo.Connection = GenericConnection

            oAdo.CommandText = SelectEndpr()
            With oAdo.Parameters
                .Clear()
                .AddWithValue("@CODENDERECOPRODUTO", sEndpr)
            End With

            If _sqlAdapter.GenericReadSql(oDt, oAdo, "ENDPR", Nothing, True) AndAlso oDt.Rows.Count > 0 Then
                VerEndpr = sEndpr
            Else
                VerEndpr = DBNull.Value
            End If
        Catch ex3 As SqlException
            Throw ex3
        Catch ex As Exception
            VerEndpr = DBNull.Value
        End Try
    End Function

    ''' <summary>
    ''' Returns the manufacturer code when SelectForbas finds it, otherwise DBNull. A blank code
    ''' returns DBNull without querying.
    ''' </summary>
    Private Function VerFor(sFor As String)
        Dim oAdo As New GenericCommand
        Dim oDt As New DataTable

        Try
            If Trim(sFor) = String.Empty Then
                VerFor = DBNull.Value
                Exit Function
            End If

            oAdo.Connection = GenericConnection

            oAdo.CommandText = CommandCnvsql.SelectForbas()
            With oAdo.Parameters
                .Clear()
                .AddWithValue("@CODFABRICANTE", sFor)
            End With

            If _sqlAdapter.GenericReadSql(oDt, oAdo, "FORBAS", Nothing, True) AndAlso oDt.Rows.Count > 0 Then
                VerFor = sFor
            Else
                VerFor = DBNull.Value
            End If
        Catch ex3 As SqlException
            Throw ex3
        Catch ex As Exception
            VerFor = DBNull.Value
        End Try
    End Function

    ''' <summary>
    ''' Returns the trimmed group code when it exists in SQL Server. Otherwise it looks up the code
    ''' under gr_cli in the DBF table and inserts it with the DS_TAB description. The result is
    ''' DBNull when the DBF has no such code or the insert reports failure.
    ''' </summary>
    Private Function VerificaGrupo(sGrupo As String)
        Dim oAdo As New GenericCommand
        Dim oDt As New DataTable
        Dim oDbf As New DataTable

        Try
            oAdo.Connection = GenericConnection

            oAdo.CommandText = CommandCnvsql.SelectGrupoCliente()
            With oAdo.Parameters
                .Clear()
                .AddWithValue("@CODGRUPO", sGrupo.Trim)
            End With

            If _sqlAdapter.GenericReadSql(oDt, oAdo, "Setor", Nothing, True) AndAlso oDt.Rows.Count > 0 Then
                VerificaGrupo = sGrupo.Trim
            Else
                ' Only the first DBF row found is used for the description.
                oDbf = ClassDbf.BuscaTabdiv("gr_cli", sGrupo.Trim)

                If oDbf.Rows.Count > 0 Then
                    oAdo.CommandText = CommandCnvsql.InsertGrupo()
                    With oAdo.Parameters
                        .Clear()
                        .AddWithValue("@CODGRUPO", sGrupo.Trim)
                        .AddWithValue("@DSCGRUPO", oDbf.Rows(0)("DS_TAB").ToString.Trim)
                    End With

                    If _sqlAdapter.GenericExecSqlNonQuery(oAdo, False, False, True, True) Then
                        VerificaGrupo = sGrupo.Trim
                    Else
                        VerificaGrupo = DBNull.Value
                    End If
                Else
                    VerificaGrupo = DBNull.Value
                End If
            End If
        Catch ex3 As SqlException
            Throw ex3
        Catch ex As Exception
            VerificaGrupo = DBNull.Value
        End Try
    End Function

    ''' <summary>
    ''' Works like VerificaGrupo for client sectors, checking SelectSetorClientes first and falling
    ''' back to the cd_setor entries of the DBF table before inserting.
    ''' </summary>
    Private Function VerificaSetor(sSetor As String)
        Dim oAdo As New GenericCommand
        Dim oDt As New DataTable
        Dim oDbf As New DataTable

        Try
            oAdo.Connection = GenericConnection

            oAdo.CommandText = CommandCnvsql.SelectSetorClientes()
            With oAdo.Parameters
                .Clear()
                .AddWithValue("@CODSETOR", sSetor.Trim)
            End With

            If _sqlAdapter.GenericReadSql(oDt, oAdo, "Setor", Nothing, True) AndAlso oDt.Rows.Count > 0 Then
                VerificaSetor = sSetor.Trim
            Else
                oDbf = ClassDbf.BuscaTabdiv("cd_setor", sSetor.Trim)

                If oDbf.Rows.Count > 0 Then
                    oAdo.CommandText = CommandCnvsql.InsertSetor()
                    With oAdo.Parameters
                        .Clear()
                        .AddWithValue("@CODSETOR", sSetor.Trim)
                        .AddWithValue("@DSCSETOR", oDbf.Rows(0)("DS_TAB").ToString.Trim)
                    End With

                    If _sqlAdapter.GenericExecSqlNonQuery(oAdo, False, False, True, True) Then
                        VerificaSetor = sSetor.Trim
                    Else
                        VerificaSetor = DBNull.Value
                    End If
                Else
                    VerificaSetor = DBNull.Value
                End If
            End If
        Catch ex3 As SqlException
            Throw ex3
        Catch ex As Exception
            VerificaSetor = DBNull.Value
        End Try
    End Function

    ''' <summary>
    ''' Returns the product line code when SelectLinpr finds it, otherwise DBNull. A blank code
    ''' returns DBNull without querying.
    ''' </summary>
    Private Function VerLinpr(sLinpr As String)
        Dim oAdo As New GenericCommand
        Dim oDt As New DataTable

        Try
            If Trim(sLinpr) = String.Empty Then
                VerLinpr = DBNull.Value
                Exit Function
            End If

            oAdo.Connection = GenericConnection

            oAdo.CommandText = CommandCnvsql.SelectLinpr()
            With oAdo.Parameters
                .Clear()
                .AddWithValue("@CODLINHAPRODUTO", sLinpr)
            End With

            If _sqlAdapter.GenericReadSql(oDt, oAdo, "LINPR", Nothing, True) AndAlso oDt.Rows.Count > 0 Then
                VerLinpr = sLinpr
            Else
                VerLinpr = DBNull.Value
            End If
        Catch ex3 As SqlException
            Throw ex3
        Catch ex As Exception
            VerLinpr = DBNull.Value
        End Try
    End Function

End Class
