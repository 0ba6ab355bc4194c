' Holds the form routines that load tax rates for a state and product classification from a
' separate fiscal database, and that replay deletions recorded on the online server onto the local
' store. It also holds helpers that check the e-commerce link and confirm closing the form. Most
' deletion routines follow one path. They put a CommandSql.DadosDeletado query into the shared
' _oComandoOnline, read the pending rows through _oAdo.GenericReadSql and apply each row locally
' through a ClassLocal method. When the local step succeeds, they reuse the same command to mark
' that row on the server with CommandSql.Update_Deletado. Each routine appends a trace to the
' ByRef sLinha and rethrows failures with its own prefix.
Imports ObdaLin.ClassEstrutura.ListaColetor
Imports Conexao
Imports Auxiliares
Imports Almevik
Partial Public Class FormSol001
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns True only when at least one row with a classification was read and every such row up
    ''' to that point was saved by ClassLocal.VerificaImp. It opens and closes its own connection
    ''' rather than using the shared online command.
    ''' </summary>
    Private Function CadastraImp(ByVal sDtUlt As String, ByVal sDscClas As String, ByVal sUf As String) As Boolean
        Dim dt As New DataTable
        Dim oImp As New ClassEstrutura.TB_IMPOSTO
        Dim con As New SqlClient.SqlConnection
        Dim oCmd As New GenericCommand
        Dim sIp As String = String.Empty
        Dim sUser As String = "fiscal"
        Dim sSenha As String = "<password>"

        Try
            ' Starts as False, so an empty UF, an empty result, or a result whose rows all lack a
            ' classification all report failure to the caller.
            CadastraImp = False

            Mensagem("Imposto", False, False)

            ' An empty UF skips the whole load and asks the user to check the store's registered
            ' state. Nothing is opened, so the Finally block has nothing to close.
            If sUf <> String.Empty Then
                ' The default server is placed in sIp before the INI call. If the call leaves sIp
                ' empty, the default is put back, so the connection string always has a Data
                ' Source. The login and password come from the same section, the built-in account
                ' where the file names none.
                sIp = "203.0.113.10"
                Publicas.objINI.VarInis("Fiscal", "IP", sIp, CurDir() & "/ObdaLin.ini", "RW")
                If sIp = String.Empty Then
                    sIp = "203.0.113.10"
                End If
                Publicas.objINI.VarInis("Fiscal", "User", sUser, CurDir() & "/ObdaLin.ini", "R")
                Publicas.objINI.VarInis("Fiscal", "Senha", sSenha, CurDir() & "/ObdaLin.ini", "R")
                ' The catalog is fixed as Fiscal. The server, login and password come from the
                ' values read just above.
                con.ConnectionString = "Data Source=" & sIp & ";User Id=" & sUser & ";Initial Catalog=Fiscal;Password=" & sSenha & ";"
                con.Open()

                ' The query runs only when Open left the connection in a state other than Closed.
                If con.State <> ConnectionState.Closed Then
                    oCmd.Connection = con
                    ' The three arguments go straight into the query text built by
                    ' CommandSql.Imposto, so the caller's date, classification and UF decide which
                    ' rates come back.
                    oCmd.CommandText = CommandSql.Imposto(sDtUlt, sDscClas, sUf)

                    ' Both conditions are needed. A failed read or a read with zero rows takes the
                    ' Else branch, shows the not-found message with the UF and classification, and
                    ' then sleeps the thread for one second.
                    If _oAdo.GenericReadSql(dt, oCmd, "TB_IMPOSTO", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                        For i As Integer = 0 To dt.Rows.Count - 1
                            ' The progress counter is one-based, so three rows show "Imposto 1 De
                            ' 3" through "Imposto 3 De 3".
                            Mensagem("Imposto " & (i + 1) & " De " & dt.Rows.Count, False, False)
                            With dt.Rows(i)
                                ' A fresh object is created per row so no field value carries over
                                ' from the previous row.
                                oImp = New ClassEstrutura.TB_IMPOSTO
                                ' Rows with a null classification are skipped and leave the
                                ' running return value unchanged.
                                If Not .Item("DSC_CLASSIFICACAO") Is DBNull.Value Then
                                    oImp.sDSC_CHAVE = .Item("DSC_CHAVE").ToString
                                    oImp.sDSC_CLASSIFICACAO = .Item("DSC_CLASSIFICACAO").ToString
                                    oImp.sDSC_FONTE = .Item("DSC_FONTE").ToString
                                    oImp.sDSC_IMPOSTO = .Item("DSC_IMPOSTO").ToString
                                    ' Both dates go through _oData.DToST with False before being
                                    ' stored as strings on the object.
                                    oImp.sDTA_FINAL = _oData.DToST(.Item("DTA_FINAL"), False)
                                    oImp.sDTA_INICIO = _oData.DToST(.Item("DTA_INICIO"), False)
                                    oImp.sIDE_EXCECAO = .Item("IDE_EXCECAO").ToString
                                    oImp.sIDE_TABELA = .Item("IDE_TABELA").ToString
                                    oImp.sIDE_VERSAO = .Item("IDE_VERSAO").ToString
                                    oImp.sUF = .Item("UF").ToString
                                    ' The four percentage columns are cast directly to Decimal. A
                                    ' null in any of them throws, and the catch below rewraps the
                                    ' error with the CadastraImp prefix.
                                    oImp.dPER_ESTADUAL = CType(.Item("PER_ESTADUAL"), Decimal)
                                    oImp.dPER_IMPORTADO = CType(.Item("PER_IMPORTADO"), Decimal)
                                    oImp.dPER_MUNICIPAL = CType(.Item("PER_MUNICIPAL"), Decimal)
                                    oImp.dPER_NACIONAL = CType(.Item("PER_NACIONAL"), Decimal)

                                    ' The first row that fails to save stops the load, and its
                                    ' False is the return value.
                                    CadastraImp = ClassLocal.VerificaImp(oImp)
                                    If Not CadastraImp Then Exit For
                                End If
                            End With
                        Next
                    Else
                        Mensagem("Imposto Não Localizado, UF: " & sUf & " Classificação: " & sDscClas & ".", False, False)
                        Threading.Thread.Sleep(1000)
                    End If
                End If
            Else
                Mensagem("Por Favor Verifique UF Cadastrado na Loja.", True, False)
            End If
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            ' A ThreadAbortException is caught separately with an empty handler, so an aborted
            ' load returns whatever value CadastraImp held. Every other error is rethrown with the
            ' method name prefixed.
            Throw New Exception("Erro CadastraImp - " & ex.Message)
        Finally
            ' Runs on every exit path, including a thrown error, so the fiscal connection is
            ' released whenever it was opened.
            If con.State <> ConnectionState.Closed Then
                con.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' With bTodos False, each pending alternative-code deletion is applied locally and then marked
    ''' on the server. With bTodos True, one Update_Deletado call with the store code and flag "E"
    ''' marks all of them at once, with no local deletes. The result is assigned only by the server
    ''' update. If nothing is found, or no local delete succeeds, the function returns False.
    ''' </summary>
    Private Function DeletaCodAlternativo(ByRef sLinha As String, ByVal bTodos As Boolean) As Boolean
        Dim dt As New DataTable
        Try
            If Not bTodos Then
                _oComandoOnline.CommandText = CommandSql.DadosDeletado(CommandSql.TipoDeletado.CODIGO_ALTERNATIVO, False)
                ' Parameters are cleared because _oComandoOnline is shared, so parameters left by
                ' an earlier call would otherwise be sent with this query.
                _oComandoOnline.Parameters.Clear()

                ' No line break follows the command text, so the next text appended to sLinha
                ' continues on the same line.
                sLinha &= "Deleta AtuCodAlternativo" & ChrW(13) & ChrW(10) & "Comando Deleta AtuCodAlternativo: " & ChrW(13) & ChrW(10) & _oComandoOnline.CommandText
                Mensagem("Verificando Codigo Alternativo Deletado", False, False)
                If _oAdo.GenericReadSql(dt, _oComandoOnline, "TB_COD_ALTERNATIVO", Nothing, True) Then
                    If dt.Rows.Count > 0 Then
                        sLinha &= "Dado(s) Encontrado(s) Deleta AtuCodAlternativo " & dt.Rows.Count & ChrW(13) & ChrW(10)
                        For i As Integer = 0 To dt.Rows.Count - 1
                            ' The counter here is zero-based and has no space after the word, so
                            ' three rows show "Deletando0 de 3" through "Deletando2 de 3".
                            Mensagem("Deletando" & i & " de " & dt.Rows.Count, False, False)
                            ' The local delete is keyed by the row's store code, deleted code and
                            ' both auxiliary codes. The server is marked only when it returns
                            ' True.
                            If ClassLocal.DeletaCodAlternativo(dt.Rows(i).Item("COD_LOJA").ToString, dt.Rows(i).Item("COD_DELETADO").ToString, dt.Rows(i).Item("COD_AUXILIAR").ToString, dt.Rows(i).Item("COD_AUXILIAR_1").ToString) Then
                                ' The shared command's text is replaced after the read has already
                                ' filled dt. The mark uses the row's own store, date, flag,
                                ' deleted code and first auxiliary code.
                                _oComandoOnline.CommandText = CommandSql.Update_Deletado(dt.Rows(i).Item("COD_LOJA").ToString, _
                                                                                         _oData.DToS(dt.Rows(i).Item("DTA_DELETADO")), _
                                                                                         dt.Rows(i).Item("FLG_DELETADO").ToString, _
                                                                                         dt.Rows(i).Item("COD_DELETADO").ToString, _
                                                                                         dt.Rows(i).Item("COD_AUXILIAR").ToString)
                                ' Overwritten on each successful row, so the return value reflects
                                ' the last server update. Rows whose local delete failed stay
                                ' pending and do not change it.
                                DeletaCodAlternativo = _oAdo.GenericExecSqlNonQuery(_oComandoOnline, True, False, True, True)
                            End If
                        Next
                    End If
                End If

            Else
                ' Marks every alternative-code deletion for the current store in one statement.
                ' The parameters are not cleared on this path.
                _oComandoOnline.CommandText = CommandSql.Update_Deletado(ProPublicas.sCodLoja, "E")
                DeletaCodAlternativo = _oAdo.GenericExecSqlNonQuery(_oComandoOnline, True, False, True, True)
            End If
        Catch ex As Exception
            Throw New Exception("DeletaCodAlternativo-" & ChrW(13) & ChrW(10) & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Each pending FCP deletion becomes a DELETE on TB_FCP_UF keyed by product code (COD_DELETADO)
    ''' and state (COD_AUXILIAR). That statement runs locally, and on success the row is marked on
    ''' the server with flag "H".
    ''' </summary>
    Private Function DeleteFCP(ByRef sLinha As String) As Boolean
        Dim dt As New DataTable
        Dim sDML As String = String.Empty

        Try
            DeleteFCP = False

            _oComandoOnline.CommandText = CommandSql.DadosDeletado(CommandSql.TipoDeletado.FCP, False)
            _oComandoOnline.Parameters.Clear()

            sLinha &= "Deleta DeleteFCP" & ChrW(13) & ChrW(10) & "Comando Deleta DeleteFCP: " & ChrW(13) & ChrW(10) & _oComandoOnline.CommandText

            ' A failed read and an empty result both lead to True. Having nothing pending counts
            ' as success here.
            If _oAdo.GenericReadSql(dt, _oComandoOnline, "TABDIV", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                For i As Integer = 0 To dt.Rows.Count - 1
                    With dt.Rows(i)
                        ' Single quotes are doubled before the codes go into the literal. For
                        ' example, a code D'1 becomes 'D''1' inside the WHERE clause.
                        sDML = " DELETE TB_FCP_UF " & ChrW(13) & ChrW(10) & _
                                " WHERE " & ChrW(13) & ChrW(10) & _
                                " COD_PRODUTO = '" & .Item("COD_DELETADO").ToString.Replace("'", "''") & "' AND " & ChrW(13) & ChrW(10) & _
                                " UF = '" & .Item("COD_AUXILIAR").ToString.Replace("'", "''") & "' " & ChrW(13) & ChrW(10)
                        If sDML <> String.Empty Then
                            If ClassLocal.DeletaTabdiv(sDML) Then
                                ' The mark uses the current store code from ProPublicas rather
                                ' than the row's COD_LOJA, with the fixed flag "H".
                                _oComandoOnline.CommandText = CommandSql.Update_Deletado(ProPublicas.sCodLoja, _oData.DToS(.Item("DTA_DELETADO")), "H", _
                                    .Item("COD_DELETADO").ToString, .Item("COD_AUXILIAR").ToString)
                                DeleteFCP = _oAdo.GenericExecSqlNonQuery(_oComandoOnline, True, False, True, True)
                            Else
                                ' A failed local delete only shows a message. The row stays
                                ' unmarked on the server and the loop moves on to the next row.
                                Mensagem("Não foi Possível Deletar " & .Item("DSC_DELETADO").ToString.Replace("TB_", "") & " Código " & _
                                         .Item("cod_DELETADO").ToString, False, False)
                            End If
                        End If
                    End With
                Next
            Else
                DeleteFCP = True
            End If
        Catch ex As Exception
            Throw New Exception("Erro DeletaTabdiv" & ChrW(13) & ChrW(10) & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Replays pending kit deletions. The return value follows the same last-successful-update rule
    ''' as DeletaCodAlternativo, and it is False when nothing is found.
    ''' </summary>
    Private Function DeletaPrdKit(ByRef sLinha As String) As Boolean
        Dim dt As New DataTable
        Try
            _oComandoOnline.CommandText = CommandSql.DadosDeletado(CommandSql.TipoDeletado.KIT, False)
            _oComandoOnline.Parameters.Clear()
            sLinha &= "Deleta Atuprdkit" & ChrW(13) & ChrW(10) & "Comando Deleta Atuprdkit: " & ChrW(13) & ChrW(10) & _oComandoOnline.CommandText
            Mensagem("Verificando Produto Kit Deletado", False, False)
            If _oAdo.GenericReadSql(dt, _oComandoOnline, "TB_KIT", Nothing, True) Then
                If dt.Rows.Count > 0 Then
                    sLinha &= "Dado(s) Encontrado(s) Deleta AtuprdKit " & dt.Rows.Count & ChrW(13) & ChrW(10)
                    For i As Integer = 0 To dt.Rows.Count - 1
                        Mensagem("Deletando" & i & " de " & dt.Rows.Count, False, False)
                        ' The argument order is auxiliary code, then deleted code, then store
                        ' code. This differs from the other ClassLocal delete calls in this class.
                        If ClassLocal.DeletaKit(dt.Rows(i).Item("COD_AUXILIAR").ToString, _
                                                dt.Rows(i).Item("COD_DELETADO").ToString, _
                                                dt.Rows(i).Item("COD_LOJA").ToString) Then

                            _oComandoOnline.CommandText = CommandSql.Update_Deletado(dt.Rows(i).Item("COD_LOJA").ToString, _
                                                                                     _oData.DToS(dt.Rows(i).Item("DTA_DELETADO")), _
                                                                                     dt.Rows(i).Item("FLG_DELETADO").ToString, _
                                                                                     dt.Rows(i).Item("COD_DELETADO").ToString, _
                                                                                     dt.Rows(i).Item("COD_AUXILIAR").ToString)
                            DeletaPrdKit = _oAdo.GenericExecSqlNonQuery(_oComandoOnline, True, False, True, True)
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            Throw New Exception("DeletaPrdKit-" & ChrW(13) & ChrW(10) & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Replays pending commission-group line deletions, passing deleted code, auxiliary code and
    ''' store code to the local delete. The return value is False unless at least one server mark
    ''' ran.
    ''' </summary>
    Private Function DeletaGrupoComisssaoLinha(ByRef sLinha As String) As Boolean
        Dim dt As New DataTable
        Try
            _oComandoOnline.CommandText = CommandSql.DadosDeletado(CommandSql.TipoDeletado.Grupo_Comissao_Linha, False)
            _oComandoOnline.Parameters.Clear()
            sLinha &= "Deleta AtuGrupoComissaoLinha" & ChrW(13) & ChrW(10) & "Comando Deleta Atuprdkit: " & ChrW(13) & ChrW(10) & _oComandoOnline.CommandText
            Mensagem("Verificando Grupo Comissao Linha Deletado", False, False)
            If _oAdo.GenericReadSql(dt, _oComandoOnline, "TB_Grupo_Comissao_Linha", Nothing, True) Then
                If dt.Rows.Count > 0 Then
                    sLinha &= "Dado(s) Encontrado(s) Deleta AtuGrupoComissaoLinha " & dt.Rows.Count & ChrW(13) & ChrW(10)
                    For i As Integer = 0 To dt.Rows.Count - 1
                        Mensagem("Deletando" & i & " de " & dt.Rows.Count, False, False)
                        If ClassLocal.DeletaGrupoComissaoLinha(dt.Rows(i).Item("COD_DELETADO").ToString, _
                                                dt.Rows(i).Item("COD_AUXILIAR").ToString, _
                                                dt.Rows(i).Item("COD_LOJA").ToString) Then

                            _oComandoOnline.CommandText = CommandSql.Update_Deletado(dt.Rows(i).Item("COD_LOJA").ToString, _
                                                                                     _oData.DToS(dt.Rows(i).Item("DTA_DELETADO")), _
                                                                                     dt.Rows(i).Item("FLG_DELETADO").ToString, _
                                                                                     dt.Rows(i).Item("COD_DELETADO").ToString, _
                                                                                     dt.Rows(i).Item("COD_AUXILIAR").ToString)
                            DeletaGrupoComisssaoLinha = _oAdo.GenericExecSqlNonQuery(_oComandoOnline, True, False, True, True)
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            Throw New Exception("DeletaPrdKit-" & ChrW(13) & ChrW(10) & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Replays pending chart-of-accounts deletions. The local delete uses only the store code and
    ''' the deleted code, while the server mark still passes the row's auxiliary code.
    ''' </summary>
    Private Function DeletaPlanoContas(ByRef sLinha As String) As Boolean
        Dim dt As New DataTable
        Try
            _oComandoOnline.CommandText = CommandSql.DadosDeletado(CommandSql.TipoDeletado.PLANO_DE_CONTA, False)
            _oComandoOnline.Parameters.Clear()
            sLinha &= "Deleta AtuPlanoContas" & ChrW(13) & ChrW(10) & "Comando Deleta AtuPlanoContas: " & ChrW(13) & ChrW(10) & _oComandoOnline.CommandText
            Mensagem("Verificando Plano Contas Deletado", False, False)
            If _oAdo.GenericReadSql(dt, _oComandoOnline, "TB_KIT", Nothing, True) Then
                If dt.Rows.Count > 0 Then
                    sLinha &= "Dado(s) Encontrado(s) Deleta AtuPlanoContas " & dt.Rows.Count & ChrW(13) & ChrW(10)
                    For i As Integer = 0 To dt.Rows.Count - 1
                        Mensagem("Deletando" & i & " de " & dt.Rows.Count, False, False)
                        If ClassLocal.DeletaPlanoDeContas(dt.Rows(i).Item("COD_LOJA").ToString, dt.Rows(i).Item("COD_DELETADO").ToString) Then
                            _oComandoOnline.CommandText = CommandSql.Update_Deletado(dt.Rows(i).Item("COD_LOJA").ToString, _
                                                                                     _oData.DToS(dt.Rows(i).Item("DTA_DELETADO")), _
                                                                                     dt.Rows(i).Item("FLG_DELETADO").ToString, _
                                                                                     dt.Rows(i).Item("COD_DELETADO").ToString, _
                                                                                     dt.Rows(i).Item("COD_AUXILIAR").ToString)
                            DeletaPlanoContas = _oAdo.GenericExecSqlNonQuery(_oComandoOnline, True, False, True, True)
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            Throw New Exception("DeletaPlanoContas-" & ChrW(13) & ChrW(10) & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' DSC_DELETADO names the local table, and the Select picks its key column. For example, a
    ''' TB_ATRIBUTO_1 row with code 7 runs "UPDATE TB_PRODUTO_BASICO SET COD_ATRIBUTO_1 = NULL WHERE
    ''' COD_ATRIBUTO_1 = '7'" and then "DELETE TB_ATRIBUTO_1 WHERE COD_ATRIBUTO_1 = '7'" as one
    ''' batch, so products stop pointing at the code before it is removed.
    ''' </summary>
    Private Function DeleteTabdiv(ByRef sLinha As String) As Boolean
        Dim dt As New DataTable
        Dim sDML As String = String.Empty
        Dim sDMLDeleteLinha As String = String.Empty
        Dim sDMLUpdate As String = String.Empty

        Try
            ' Stays False if the read fails. Only a successful read with zero rows sets True,
            ' unlike DeleteFCP, which treats a failed read as success.
            DeleteTabdiv = False

            _oComandoOnline.CommandText = CommandSql.DadosDeletado(CommandSql.TipoDeletado.TABELAS_AUXILIARES, False)
            _oComandoOnline.Parameters.Clear()

            sLinha &= "Deleta DeleteTabdiv" & ChrW(13) & ChrW(10) & "Comando Deleta DeleteTabdiv: " & ChrW(13) & ChrW(10) & _oComandoOnline.CommandText

            If _oAdo.GenericReadSql(dt, _oComandoOnline, "TABDIV", Nothing, True) Then
                If dt.Rows.Count > 0 Then
                    For i As Integer = 0 To dt.Rows.Count - 1
                        With dt.Rows(i)
                            Dim sCodDeletado As String = .Item("COD_DELETADO").ToString.Replace("'", "''")
                            ' Reset per row so an UPDATE built for a previous row's table is not
                            ' prepended to this row's delete.
                            sDMLUpdate = String.Empty
                            ' The table name is taken from the row as is. The Case Else below
                            ' clears the statement, so only the table names listed here ever
                            ' produce a statement that runs.
                            sDML = " DELETE " & .Item("DSC_DELETADO").ToString & " " & ChrW(13) & ChrW(10) & _
                                    " WHERE " & ChrW(13) & ChrW(10)
                            Select Case .Item("DSC_DELETADO").ToString
                                Case "TB_ATRIBUTO_1"
                                    sDML &= " COD_ATRIBUTO_1 = '" & sCodDeletado & "'"
                                    sDMLUpdate = " UPDATE TB_PRODUTO_BASICO SET COD_ATRIBUTO_1 = NULL WHERE COD_ATRIBUTO_1 = '" & sCodDeletado & "'"
                                Case "TB_ATRIBUTO_2"
                                    sDML &= " COD_ATRIBUTO_2 = '" & sCodDeletado & "'"
                                    sDMLUpdate = " UPDATE TB_PRODUTO_BASICO SET COD_ATRIBUTO_2 = NULL WHERE COD_ATRIBUTO_2 = '" & sCodDeletado & "'"
                                Case "BALANCA"
                                    sDML &= " COD_BALANCA = '" & sCodDeletado & "'"
                                Case "TB_CLASSIFICACAO"
                                    sDML &= " COD_CLASSIFICACAO = '" & sCodDeletado & "'"
                                Case "TB_ENDERECO_PRODUTO"
                                    sDML &= " COD_ENDERECO_PRODUTO = '" & sCodDeletado & "'"
                                    sDMLUpdate = " UPDATE TB_PRODUTO_BASICO SET COD_ENDERECO_PRODUTO = NULL WHERE COD_ENDERECO_PRODUTO = '" & sCodDeletado & "'"
                                Case "GRUPO_PRODUTO"
                                    sDML &= " COD_GRUPO_PRODUTO = '" & sCodDeletado & "'"
                                    sDMLUpdate = " UPDATE TB_PRODUTO_BASICO SET COD_GRUPO_PRODUTO = NULL WHERE COD_GRUPO_PRODUTO = '" & sCodDeletado & "'"
                                ' The line-product delete is set aside and the statement is
                                ' rebuilt. Product references are cleared first, then the six
                                ' dependent tables are emptied for that line, and the line row
                                ' itself is deleted last. sDMLUpdate stays empty for this case, so
                                ' the batch begins with a blank line.
                                Case "TB_LINHA_PRODUTO"
                                    sDML &= " COD_LINHA_PRODUTO = '" & sCodDeletado & "'" & ChrW(13) & ChrW(10)
                                    sDMLDeleteLinha = sDML
                                    sDML = String.Empty
                                    sDML &= " UPDATE TB_PRODUTO_BASICO SET COD_LINHA_PRODUTO = NULL WHERE COD_LINHA_PRODUTO = '" & sCodDeletado & "'" & ChrW(13) & ChrW(10)
                                    sDML &= " DELETE TB_LINHA_BLOQUEADA WHERE COD_LINHA_PRODUTO = '" & sCodDeletado & "' " & ChrW(13) & ChrW(10)
                                    sDML &= " DELETE TB_PROMO_LINHA WHERE COD_LINHA_PRODUTO = '" & sCodDeletado & "' " & ChrW(13) & ChrW(10)
                                    sDML &= " DELETE TB_GRUPO_COMISSAO_LINHA WHERE COD_LINHA_PRODUTO = '" & sCodDeletado & "' " & ChrW(13) & ChrW(10)
                                    sDML &= " DELETE TB_LINHA_PADRAO WHERE COD_LINHA_PRODUTO = '" & sCodDeletado & "' " & ChrW(13) & ChrW(10)
                                    sDML &= " DELETE TB_LINHA_PROD_BLOQ WHERE COD_LINHA_PRODUTO = '" & sCodDeletado & "' " & ChrW(13) & ChrW(10)
                                    sDML &= " DELETE TB_FORNECEDOR_DESCONTO WHERE COD_LINHA_PRODUTO = '" & sCodDeletado & "' " & ChrW(13) & ChrW(10)
                                    sDML &= sDMLDeleteLinha
                                Case "TB_PBM"
                                    sDML &= " COD_PBM = '" & sCodDeletado & "'"
                                ' Unknown table names produce no statement, so such rows are
                                ' neither deleted locally nor marked, and they remain pending on
                                ' the server.
                                Case Else
                                    sDML = String.Empty
                            End Select

                            If sDML <> String.Empty Then
                                ' The reference-clearing UPDATE is placed before the DELETE so
                                ' both run in that order within one local call.
                                If ClassLocal.DeletaTabdiv(sDMLUpdate & ChrW(13) & ChrW(10) & sDML) Then
                                    ' Marked with the current store code, flag "T" and an empty
                                    ' auxiliary code, since these tables are keyed by the deleted
                                    ' code alone.
                                    _oComandoOnline.CommandText = CommandSql.Update_Deletado(ProPublicas.sCodLoja, _oData.DToS(.Item("DTA_DELETADO")), "T", _
                                        .Item("COD_DELETADO").ToString, String.Empty)
                                    DeleteTabdiv = _oAdo.GenericExecSqlNonQuery(_oComandoOnline, True, False, True, True)
                                Else
                                    ' The message strips the "TB_" prefix from the table name. For
                                    ' example, "TB_PBM" is shown as "PBM" next to the code that
                                    ' could not be deleted.
                                    Mensagem("Não foi Possível Deletar " & .Item("DSC_DELETADO").ToString.Replace("TB_", "") & " Código " & .Item("cod_DELETADO").ToString, False, False)
                                End If
                            End If
                        End With
                    Next
                Else
                    DeleteTabdiv = True
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro DeletaTabdiv" & ChrW(13) & ChrW(10) & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds the e-commerce object on first use only. The DisplayMessage handler is therefore
    ''' attached once, even when this check runs many times.
    ''' </summary>
    Private Function eCommerce_Ativo() As Boolean
        eCommerce_Ativo = False
        Try
            If _oeCommerce Is Nothing Then
                _oeCommerce = New clseCommerce.eCommerce
                AddHandler _oeCommerce.DisplayMessage, AddressOf onEventDisplay
                _oeCommerce.Tela = Me
                _oeCommerce.ConectarEm = Auxiliares.Auxiliar.TipoConexao.ECommerce_Local
            End If
            ' The answer is the object's Ativo property on every call after creation. Any error,
            ' including one raised while creating the object, yields False and is shown to the
            ' user.
            eCommerce_Ativo = _oeCommerce.Ativo
        Catch ex As Exception
            eCommerce_Ativo = False
            Mensagem(ex.Message & " - eCommerce_Ativo", True, False)
        End Try

    End Function

    ''' <summary>
    ''' When _bFechamento is set, the form closes without asking. Otherwise the user is asked to
    ''' confirm, and the answer from VerificaUsuario becomes the result.
    ''' </summary>
    Private Function Fechar() As Boolean
        Try
            Dim bRet As Boolean
            Dim bOk As Boolean
            bOk = False
            If Not _bFechamento Then
                bRet = VerificaUsuario(bOk, "Tem Certeza Que Deseja Fechar?")
            Else
                bRet = True
            End If
            ' An aborted thread is swallowed and any other error returns False, so a failure never
            ' allows the close.
            Return bRet
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            Fechar = False
        Finally
            ' The Finally block disconnects the generic connection whenever _bOnline is set, on
            ' every path, including when the user declines to close.
            If _bOnline Then
                _oAdo.GenericDisconnect(GenericCommand.GenericConnection)
            End If
        End Try
    End Function

End Class
