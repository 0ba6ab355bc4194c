' Reads TB_FABRICANTE, TB_FCP_UF, TB_GAVETAS, TB_GRUPO, TB_GRUPO_COMISSAO and
' TB_GRUPO_COMISSAO_LINHA rows through the shared _oComandoOnline and passes each row to a
' ClassLocal Verifica method. Each method calls VerOn first, loads SQL from CommandSql, and then
' reads the rows into a DataTable with _oAdo. A non-empty sDtOnline is bound as @DTAULTALTERACAO
' for an incremental pull; an empty one cuts the query at WHERE for a full pull. AtuFabricante,
' AtuFCP and AtuGrupoComissaoLinha then record the pull with Update_Down, and AtuFabricante also
' handles TB_DELETADO rows. Every method appends its progress to the by-reference sLinha, so the
' caller keeps the log even when an exception is rethrown.
Imports Almevik

Partial Public Class FormSol001
    Inherits System.Windows.Forms.Form

#Region " Métodos "
    ''' <summary>
    ''' Pulls manufacturer rows and passes each one to ClassLocal.VerificaFab. It then records the
    ''' pull under the "FORBAS" key and handles the manufacturer deletions. It returns True only
    ''' when the whole path finishes while online; offline, a failed verify, or a swallowed thread
    ''' abort all leave it False.
    ''' </summary>
    Private Function AtuFabricante(ByVal sGetDate As String,
                                   ByRef sLinha As String,
                                   ByVal sDtOnline As String) As Boolean
        Dim dtDados As New DataTable
        Dim oDados As ClassEstrutura.TB_FABRICANTE = New ClassEstrutura.TB_FABRICANTE

        Try
            ' The function name acts as the return variable, so every Exit Function or swallowed
            ' abort below returns this False.
            AtuFabricante = False

            Mensagem("Fabricante", False, False)

            Me._strGeral = New Conexao.Util.Server
            sLinha &= "Verificando Banco AtuFabricante." & vbNewLine
            ' _bOnline is shared form state, so each Atu method refreshes it before it uses the
            ' connection.
            Me._bOnline = VerOn(Me._oComandoOnline, False)

            sLinha &= "Conectado Banco AtuFabricante = " & Me._bOnline & vbNewLine
            If Me._bOnline Then

                Me._oComandoOnline.CommandText = CommandSql.AtuForBas()

                ' A non-empty sDtOnline turns this into an incremental pull bound to
                ' @DTAULTALTERACAO. The empty-string branch does not clear Parameters, so whatever
                ' an earlier call bound stays attached to the command.
                If sDtOnline <> String.Empty Then
                    With Me._oComandoOnline.Parameters
                        .Clear()
                        .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                    End With
                Else
                    ' Full pull: everything from WHERE onward is dropped. If the text were "SELECT
                    ' * FROM T WHERE X > @DTAULTALTERACAO", it would become "SELECT * FROM T ",
                    ' and the next line appends the ordering to that.
                    If Me._oComandoOnline.CommandText.ToUpper.IndexOf("WHERE") >= 0 Then
                        Me._oComandoOnline.CommandText = Me._oComandoOnline.CommandText.Substring(0, Me._oComandoOnline.CommandText.ToUpper.IndexOf("WHERE"))
                    End If
                    Me._oComandoOnline.CommandText &= " ORDER BY DSC_FANTASIA "
                End If

                ' When GenericReadSql returns False or finds no rows, Update_Down and the deletion
                ' step are both skipped, but the function still returns True.
                If Me._oAdo.GenericReadSql(dtDados, Me._oComandoOnline, "TB_FABRICANTE", Nothing, True) Then
                    If dtDados.Rows.Count > 0 Then
                        sLinha &= "Dado(s) Encontrado(s) " & dtDados.Rows.Count & "." & vbNewLine

                        For i As Integer = 0 To dtDados.Rows.Count - 1
                            Mensagem("Fabricante " & i + 1 & " De " & dtDados.Rows.Count, False, False)
                            ' The loop pauses 10 ms and pumps the message loop when i is 0, 10, 20
                            ' and so on, so the form can repaint its progress text. For 25 rows
                            ' that gives three pauses.
                            If i Mod 10 = 0 Then
                                Threading.Thread.Sleep(10)
                                Application.DoEvents()
                            End If

                            With dtDados.Rows(i)
                                oDados = New ClassEstrutura.TB_FABRICANTE
                                ' Rows with a null key are skipped silently. CStr on the key would
                                ' throw on DBNull, while ToString on a DBNull column gives an
                                ' empty string, so the other text fields never fail on null.
                                If .Item("COD_FABRICANTE") IsNot DBNull.Value Then
                                    oDados.sCOD_FABRICANTE = CStr(.Item("COD_FABRICANTE"))
                                    oDados.sCOD_INTERNO = .Item("COD_INTERNO").ToString()
                                    oDados.sFLAG_NOTA = .Item("FLAG_NOTA").ToString()
                                    oDados.sFLAG_SISTEMA_NOTA = .Item("FLAG_SISTEMA_NOTA").ToString()
                                    oDados.sFLAG_PEDIDO = .Item("FLAG_PEDIDO").ToString()
                                    oDados.sFLAG_SISTEMA_PEDIDO = .Item("FLAG_SISTEMA_PEDIDO").ToString()
                                    oDados.sFLAG_PRECO = .Item("FLAG_PRECO").ToString()
                                    oDados.sFLAG_SISTEMA_PRECO = .Item("FLAG_SISTEMA_PRECO").ToString()
                                    oDados.sUF = .Item("UF").ToString()
                                    oDados.sDSC_BAIRRO = .Item("DSC_BAIRRO").ToString()
                                    oDados.sDSC_NOTA = .Item("DSC_NOTA").ToString()
                                    oDados.sDSC_PEDIDO_ENVIAR = .Item("DSC_PEDIDO_ENVIAR").ToString()
                                    oDados.sDSC_PEDIDO_RECEBER = .Item("DSC_PEDIDO_RECEBER").ToString()
                                    oDados.sDSC_PRECO = .Item("DSC_PRECO").ToString()
                                    oDados.sDSC_ESPECIALISTA = .Item("DSC_ESPECIALISTA").ToString()
                                    oDados.sDSC_EMAIL = .Item("DSC_EMAIL").ToString()
                                    oDados.sDSC_ENDERECO = .Item("DSC_ENDERECO").ToString()
                                    oDados.sDSC_FANTASIA = .Item("DSC_FANTASIA").ToString()
                                    oDados.sDSC_MUNICIPIO = .Item("DSC_MUNICIPIO").ToString()
                                    oDados.sDSC_RAZAO = .Item("DSC_RAZAO").ToString()
                                    oDados.sDSC_SITE = .Item("DSC_SITE").ToString()
                                    oDados.sCOD_ORGAO = .Item("COD_ORGAO").ToString()
                                    oDados.sCOD_ORGAOUF = .Item("COD_ORGAOUF").ToString()
                                    oDados.sNRO_AGENCIA = .Item("NRO_AGENCIA").ToString()
                                    oDados.sNRO_BANCO = .Item("NRO_BANCO").ToString()
                                    oDados.sNRO_CONTA = .Item("NRO_CONTA").ToString()
                                    oDados.sNRO_CELULAR = .Item("NRO_CELULAR").ToString()
                                    oDados.sNRO_CEP = .Item("NRO_CEP").ToString()
                                    oDados.sCNPJCPF = .Item("CNPJCPF").ToString()
                                    oDados.sINSCRICAO_ESTADUAL = .Item("INSCRICAO_ESTADUAL").ToString()
                                    oDados.sNRO_FAX = .Item("NRO_FAX").ToString()
                                    oDados.sNRO_TELEFONE = .Item("NRO_TELEFONE").ToString()
                                    oDados.sCOD_TIPO_FABRICANTE = .Item("COD_TIPO_FABRICANTE").ToString()
                                    ' Guarded separately because CDate would throw on DBNull. When
                                    ' the column is null, sDTA_VALIDADE keeps the default of a
                                    ' newly created TB_FABRICANTE.
                                    If .Item("DTA_VALIDADE") IsNot DBNull.Value Then
                                        oDados.sDTA_VALIDADE = Me._oData.DToST(CDate(.Item("DTA_VALIDADE")), False)
                                    End If
                                    oDados.sDDD_FAX = .Item("DDD_FAX").ToString()
                                    oDados.sDDD_TELEFONE = .Item("DDD_TELEFONE").ToString()
                                    oDados.sSTATUS_FABRICANTE = .Item("STATUS_FABRICANTE").ToString()
                                    oDados.sFLAG_CADASTRO = .Item("FLAG_CADASTRO").ToString()
                                    oDados.sFLAG_CONSIGNADO = .Item("FLAG_CONSIGNADO").ToString()
                                    oDados.sDSC_PEDIDO_PROGRAMA = .Item("DSC_PEDIDO_PROGRAMA").ToString()
                                    oDados.sDDD_CELULAR = .Item("DDD_CELULAR").ToString()
                                    oDados.sFLAG_ESTOQUE = .Item("FLAG_ESTOQUE").ToString()

                                    ' Stops at the first rejected row. It logs that row's code and
                                    ' returns False without running Update_Down or the deletion
                                    ' step. The ClassLocal calls for earlier rows have already
                                    ' been made.
                                    If Not ClassLocal.VerificaFab(oDados) Then
                                        sLinha &= "Verifica TB_FABRICANTE ERRO => COD_FABRICANTE:" & oDados.sCOD_FABRICANTE & vbNewLine
                                        Exit Function
                                    End If
                                End If
                            End With
                        Next

                        ' Update_Down is built from the store code, the "FORBAS" key, the sGetDate
                        ' value passed in and _sVersao. It reuses the shared command, which
                        ' replaces the read query.
                        Me._oComandoOnline.CommandText = CommandSql.Update_Down(ProPublicas.sCodLoja, "FORBAS", sGetDate, Me._sVersao)
                        Me._oAdo.GenericExecSqlNonQuery(Me._oComandoOnline, False, False, True, True)

                        Me._oComandoOnline.CommandText = CommandSql.DadosDeletado(CommandSql.TipoDeletado.FABRICANTE, False)
                        ' A fresh DataTable is needed because GenericReadSql fills the table it
                        ' receives, and the old one still holds the manufacturer rows.
                        dtDados = New DataTable
                        If Me._oAdo.GenericReadSql(dtDados, Me._oComandoOnline, "TB_DELETADO", Nothing, True) Then
                            If dtDados.Rows.Count > 0 Then
                                ' The text is reset so the loop can append one Update_Deletado
                                ' statement per deleted row and send them all in a single
                                ' execution.
                                Me._oComandoOnline.CommandText = String.Empty
                                sLinha &= "Dado(s) Encontrado(s) Deleta AtuFabricante " & dtDados.Rows.Count & vbNewLine
                                For y As Integer = 0 To dtDados.Rows.Count - 1
                                    With dtDados.Rows(y)
                                        ' The local record is deleted first, and the matching
                                        ' Update_Deletado text is queued with the same row's
                                        ' COD_LOJA, DTA_DELETADO, FLG_DELETADO, COD_DELETADO and
                                        ' COD_AUXILIAR. CStr or CDate on a null column throws,
                                        ' which goes to the general catch.
                                        ClassLocal.DeletaFab(CStr(.Item("COD_DELETADO")))
                                        Me._oComandoOnline.CommandText &= CommandSql.Update_Deletado(CStr(.Item("COD_LOJA")), _oData.DToS(CDate(.Item("DTA_DELETADO"))), CStr(.Item("FLG_DELETADO")), CStr(.Item("COD_DELETADO")), CStr(.Item("COD_AUXILIAR")))
                                    End With
                                Next
                                ' Always true after at least one row, as long as Update_Deletado
                                ' returned non-empty text.
                                If Me._oComandoOnline.CommandText <> String.Empty Then
                                    Me._oAdo.GenericExecSqlNonQuery(Me._oComandoOnline, False, False, False, True)
                                End If
                            End If
                        End If

                    End If
                End If

                AtuFabricante = True

            End If

        Catch eX As System.Threading.ThreadAbortException

        Catch ex As Exception
            ' The message goes into the log before it is rethrown. The new Exception carries only
            ' the message text, not the original exception.
            sLinha &= "ERRO AtuFabricante: " & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("Erro AtuFabricante" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Clears the local FCP data through DeleteFCP and then reloads every returned TB_FCP_UF row
    ''' through ClassLocal.VerificaFCP. It records the pull under the "FCP" key.
    ''' </summary>
    Private Function AtuFCP(ByRef sLinha As String,
                            ByVal sGetDate As String,
                            ByVal sDtOnline As String) As Boolean
        Dim dtDados As New DataTable
        Dim oDados As ClassEstrutura.TB_FCP_UF = New ClassEstrutura.TB_FCP_UF

        Try
            AtuFCP = False

            Mensagem("FCP", False, False)

            Me._bOnline = VerOn(Me._oComandoOnline, False)

            If Me._bOnline Then

                ' The delete runs only after VerOn succeeds, so an offline call leaves the
                ' existing local data alone. Once it runs, a read that returns no rows leaves that
                ' data empty.
                DeleteFCP(sLinha)

                ' The date goes straight into CommandSql.Fcp instead of being bound as
                ' @DTAULTALTERACAO, so the WHERE-trimming logic of the other methods does not
                ' apply here.
                Me._oComandoOnline.CommandText = CommandSql.Fcp(sDtOnline)
                If Me._oAdo.GenericReadSql(dtDados, Me._oComandoOnline, "TB_FCP_UF", Nothing, True) Then
                    If dtDados.Rows.Count > 0 Then
                        sLinha &= "Dado(s) Encontrado(s) " & dtDados.Rows.Count & "." & vbNewLine

                        For i As Integer = 0 To dtDados.Rows.Count - 1
                            Mensagem("FCP " & i + 1 & " De " & dtDados.Rows.Count, False, False)
                            With dtDados.Rows(i)
                                oDados = New ClassEstrutura.TB_FCP_UF
                                ' Rows without COD_PRODUTO are skipped. CDec on a null PER_FCP
                                ' throws InvalidCastException, which lands in the general catch.
                                If .Item("COD_PRODUTO") IsNot DBNull.Value Then
                                    oDados.sCOD_PRODUTO = .Item("COD_PRODUTO").ToString()
                                    oDados.sUF = .Item("UF").ToString()
                                    oDados.dPER_FCP = CDec(.Item("PER_FCP"))

                                    ' A rejected row ends the method with False before
                                    ' Update_Down, so this pull is not recorded.
                                    If Not ClassLocal.VerificaFCP(oDados) Then
                                        sLinha &= "Verifica TB_FCP ERRO  => COD_PRODUTO:" & oDados.sCOD_PRODUTO & vbNewLine
                                        Exit Function
                                    End If
                                End If
                            End With
                        Next
                        ' Runs only when at least one row was read, as in AtuFabricante.
                        Me._oComandoOnline.CommandText = CommandSql.Update_Down(ProPublicas.sCodLoja, "FCP", sGetDate, Me._sVersao)
                        Me._oAdo.GenericExecSqlNonQuery(Me._oComandoOnline, False, False, True, True)
                    End If
                End If

                AtuFCP = True
            End If

        Catch eX As System.Threading.ThreadAbortException

        Catch ex As Exception
            sLinha &= "Erro AtuFCP:" & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("Erro AtuFCP" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reloads TB_GAVETAS rows through ClassLocal.VerificaGavetas. It takes no sGetDate and calls
    ''' no Update_Down.
    ''' </summary>
    Private Function AtuGavetas(ByRef sLinha As String,
                                ByVal sDtOnline As String) As Boolean
        Dim dtDados As New DataTable
        Dim oDados As ClassEstrutura.TB_GAVETAS = New ClassEstrutura.TB_GAVETAS

        Try
            AtuGavetas = False

            Mensagem("Gavetas", False, False)

            ' The VerOn result is stored in _bOnline, but this method has no online check before
            ' the read.
            Me._bOnline = VerOn(Me._oComandoOnline, False)

            Me._oComandoOnline.CommandText = CommandSql.Gavetas()

            ' Same incremental/full choice as AtuFabricante, written as ElseIf. The full pull here
            ' adds no ORDER BY.
            If sDtOnline <> String.Empty Then
                With Me._oComandoOnline.Parameters
                    .Clear()
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                End With
            ElseIf Me._oComandoOnline.CommandText.ToUpper.IndexOf("WHERE") >= 0 Then
                Me._oComandoOnline.CommandText = Me._oComandoOnline.CommandText.Substring(0, Me._oComandoOnline.CommandText.ToUpper.IndexOf("WHERE"))
            End If

            If Me._oAdo.GenericReadSql(dtDados, Me._oComandoOnline, "TB_GAVETAS", Nothing, True) Then
                If dtDados.Rows.Count > 0 Then
                    sLinha &= "Dado(s) Encontrado(s) " & dtDados.Rows.Count & "." & vbNewLine

                    For i As Integer = 0 To dtDados.Rows.Count - 1
                        Mensagem("Gavetas " & i + 1 & " De " & dtDados.Rows.Count, False, False)
                        With dtDados.Rows(i)
                            oDados = New ClassEstrutura.TB_GAVETAS
                            ' Both fields are strings. A null description becomes an empty string
                            ' through ToString.
                            If .Item("COD_GAVETAS") IsNot DBNull.Value Then
                                oDados.sCOD_GAVETAS = CStr(.Item("COD_GAVETAS"))
                                oDados.sDSC_GAVETAS = .Item("DSC_GAVETAS").ToString()

                                If Not ClassLocal.VerificaGavetas(oDados) Then
                                    sLinha &= "Verifica TB_GAVETAS ERRO  => COD_GAVETAS:" & oDados.sCOD_GAVETAS & vbNewLine
                                    Exit Function
                                End If
                            End If
                        End With
                    Next
                End If
            End If

            ' Also reached when the read fails or returns no rows.
            AtuGavetas = True

        Catch eX As System.Threading.ThreadAbortException

        Catch ex As Exception
            sLinha &= "Erro AtuGavetas:" & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("Erro AtuGavetas" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reloads client groups into TB_GRUPO through ClassLocal.VerificaGrupo. It follows the
    ''' AtuGavetas pattern and has no Update_Down.
    ''' </summary>
    Private Function AtuGrupoCli(ByRef sLinha As String,
                                 ByVal sDtOnline As String) As Boolean
        Dim dtDados As New DataTable
        Dim oDados As ClassEstrutura.TB_GRUPO = New ClassEstrutura.TB_GRUPO

        Try
            AtuGrupoCli = False

            Mensagem("GrupoCli", False, False)

            Me._bOnline = VerOn(Me._oComandoOnline, False)

            Me._oComandoOnline.CommandText = CommandSql.Grupo_Cliente()
            If sDtOnline <> String.Empty Then
                With Me._oComandoOnline.Parameters
                    .Clear()
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                End With
            ElseIf Me._oComandoOnline.CommandText.ToUpper.IndexOf("WHERE") >= 0 Then
                Me._oComandoOnline.CommandText = Me._oComandoOnline.CommandText.Substring(0, Me._oComandoOnline.CommandText.ToUpper.IndexOf("WHERE"))
            End If

            If Me._oAdo.GenericReadSql(dtDados, Me._oComandoOnline, "TB_GRUPO", Nothing, True) Then
                If dtDados.Rows.Count > 0 Then
                    For i As Integer = 0 To dtDados.Rows.Count - 1
                        ' Yields to the UI every tenth row. This loop shows no per-row Mensagem
                        ' and writes no row count to sLinha.
                        If i Mod 10 = 0 Then
                            Threading.Thread.Sleep(10)
                            Application.DoEvents()
                        End If

                        With dtDados.Rows(i)
                            oDados = New ClassEstrutura.TB_GRUPO
                            If .Item("COD_GRUPO") IsNot DBNull.Value Then
                                oDados.sCOD_GRUPO = CStr(.Item("COD_GRUPO"))
                                ' Unlike the other text fields in this file, DSC_GRUPO goes
                                ' through CStr, so a null description throws and is reported
                                ' through the catch.
                                oDados.sDSC_GRUPO = CStr(.Item("DSC_GRUPO"))

                                If Not ClassLocal.VerificaGrupo(oDados) Then
                                    sLinha &= "Verifica TB_GRUPO ERRO  => COD_GRUPO:" & oDados.sCOD_GRUPO & vbNewLine
                                    Exit Function
                                End If
                            End If
                        End With
                    Next
                End If
            End If
            AtuGrupoCli = True
        Catch eX As System.Threading.ThreadAbortException

        Catch ex As Exception
            sLinha &= "Erro AtuGrupoCli:" & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("Erro AtuGrupoCli" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reloads TB_GRUPO_COMISSAO rows through ClassLocal.VerificaGrpComissao. It uses the same
    ''' incremental/full query handling as AtuGavetas, with no Update_Down.
    ''' </summary>
    Private Function AtuGrupoComissao(ByRef sLinha As String,
                                      ByVal sDtOnline As String) As Boolean
        Dim sRet As String = String.Empty
        Dim dtDados As New DataTable
        Dim oDados As ClassEstrutura.TB_GRUPO_COMISSAO = New ClassEstrutura.TB_GRUPO_COMISSAO

        Try
            AtuGrupoComissao = False

            Mensagem("Gavetas", False, False)

            Me._bOnline = VerOn(Me._oComandoOnline, False)

            Me._oComandoOnline.CommandText = CommandSql.Grupo_Comissao()

            If sDtOnline <> String.Empty Then
                With Me._oComandoOnline.Parameters
                    .Clear()
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                End With
            ElseIf Me._oComandoOnline.CommandText.ToUpper.IndexOf("WHERE") >= 0 Then
                Me._oComandoOnline.CommandText = Me._oComandoOnline.CommandText.Substring(0, Me._oComandoOnline.CommandText.ToUpper.IndexOf("WHERE"))
            End If

            If Me._oAdo.GenericReadSql(dtDados, Me._oComandoOnline, "TB_GRUPO_COMISSAO", Nothing, True) Then
                If dtDados.Rows.Count > 0 Then
                    sLinha &= "Dado(s) Encontrado(s) " & dtDados.Rows.Count & "." & vbNewLine

                    For i As Integer = 0 To dtDados.Rows.Count - 1
                        Mensagem("GrupoComissaoLinha " & i + 1 & " De " & dtDados.Rows.Count, False, False)
                        With dtDados.Rows(i)
                            oDados = New ClassEstrutura.TB_GRUPO_COMISSAO
                            ' Code and description both go through CStr, so a null description
                            ' raises an exception. A null code only skips the row.
                            If .Item("COD_GRUPO_COMISSAO") IsNot DBNull.Value Then
                                oDados.sCOD_GRUPO_COMISSAO = CStr(.Item("COD_GRUPO_COMISSAO"))
                                oDados.sDSC_GRUPO_COMISSAO = CStr(.Item("DSC_GRUPO_COMISSAO"))

                                If Not ClassLocal.VerificaGrpComissao(oDados) Then
                                    sLinha &= "Verifica TB_GRUPO_COMISSAO ERRO  => COD_GRUPO_COMISSAO:" & oDados.sCOD_GRUPO_COMISSAO & vbNewLine
                                    Exit Function
                                End If
                            End If
                        End With
                    Next

                End If
            End If

            AtuGrupoComissao = True
        Catch eX As System.Threading.ThreadAbortException

        Catch ex As Exception
            sLinha &= "Erro AtuGrupoComissao:" & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("Erro AtuGrupoComissao" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Deletes the local commission-group-by-line data, then reloads it for the store and records
    ''' the pull under the "VENCOM" key.
    ''' </summary>
    Private Function AtuGrupoComissaoLinha(ByRef sLinha As String,
                                           ByVal sGetDate As String,
                                           ByVal sDtOnline As String) As Boolean
        Dim sRet As String = String.Empty
        Dim dtDados As New DataTable
        Dim oDados As ClassEstrutura.TB_GRUPO_COMISSAO_LINHA = New ClassEstrutura.TB_GRUPO_COMISSAO_LINHA

        Try
            AtuGrupoComissaoLinha = False

            Mensagem("GrupoComissaoLinha", False, False)

            ' A new Server object is created here so the log can show its sBD and sIP once the
            ' connection is confirmed.
            Me._strGeral = New Conexao.Util.Server
            sLinha &= "Verificando Banco AtuGrupoComissaoLinha." & vbNewLine

            ' The delete runs before VerOn, so it happens even when the online check then fails.
            ' In that case the method returns False with the local data already removed.
            DeletaGrupoComisssaoLinha(sLinha)

            Me._bOnline = VerOn(Me._oComandoOnline, False)

            sLinha &= "Conectado Banco AtuGrupoComissaoLinha = " & Me._bOnline & vbNewLine
            If Me._bOnline Then
                sLinha &= "Banco = " & Me._strGeral.sBD & " IP = " & Me._strGeral.sIP & "." & vbNewLine

                Me._oComandoOnline.CommandText = CommandSql.Grupo_Comissao_Linha()
                If sDtOnline <> String.Empty Then
                    With Me._oComandoOnline.Parameters
                        .Clear()
                        ' @CODLOJA is bound only on the incremental path. The full path cuts at
                        ' WHERE, which also drops any store filter that came after it.
                        .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                        .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                    End With
                ElseIf Me._oComandoOnline.CommandText.ToUpper.IndexOf("WHERE") >= 0 Then
                    Me._oComandoOnline.CommandText = Me._oComandoOnline.CommandText.Substring(0, Me._oComandoOnline.CommandText.ToUpper.IndexOf("WHERE"))
                End If

                If Me._oAdo.GenericReadSql(dtDados, Me._oComandoOnline, "TB_GRUPO_COMISSAO_LINHA", Nothing, True) Then
                    If dtDados.Rows.Count > 0 Then
                        sLinha &= "Dado(s) Encontrado(s) " & dtDados.Rows.Count & "." & vbNewLine

                        For i As Integer = 0 To dtDados.Rows.Count - 1
                            Mensagem("GrupoComissaoLinha " & i + 1 & " De " & dtDados.Rows.Count, False, False)
                            With dtDados.Rows(i)
                                oDados = New ClassEstrutura.TB_GRUPO_COMISSAO_LINHA
                                ' Both key columns must be non-null. CType to Decimal on a null
                                ' VL_PERC_COMISSAO or PER_LIMITADOR throws and goes to the general
                                ' catch.
                                If .Item("COD_LINHA_PRODUTO") IsNot DBNull.Value AndAlso
                                   .Item("COD_GRUPO_COMISSAO") IsNot DBNull.Value Then
                                    oDados.sCOD_LINHA_PRODUTO = .Item("COD_LINHA_PRODUTO").ToString()
                                    oDados.sCOD_GRUPO_COMISSAO = .Item("COD_GRUPO_COMISSAO").ToString()
                                    oDados.dVL_PERC_COMISSAO = CType(.Item("VL_PERC_COMISSAO"), Decimal)
                                    oDados.dPER_LIMITADOR = CType(.Item("PER_LIMITADOR"), Decimal)
                                    oDados.sCOD_LOJA = .Item("COD_LOJA").ToString()

                                    ' The log line names both key parts, because a line code alone
                                    ' does not identify the row.
                                    If Not ClassLocal.VerificaGrpComLinha(oDados) Then
                                        sLinha &= "Verifica TB_GRUPO_COMISSAO_LINHA ERRO  => COD_LINHA_PRODUTO:" & _
                                            oDados.sCOD_LINHA_PRODUTO & " => COD_GRUPO_COMISSAO:" & _
                                            oDados.sCOD_GRUPO_COMISSAO & vbNewLine
                                        Exit Function
                                    End If
                                End If
                            End With
                        Next

                        ' Runs only when rows were read. A rejected row exits before this line, so
                        ' that pull is not recorded.
                        Me._oComandoOnline.CommandText = CommandSql.Update_Down(ProPublicas.sCodLoja, "VENCOM", sGetDate, Me._sVersao)
                        Me._oAdo.GenericExecSqlNonQuery(Me._oComandoOnline, False, False, True, True)
                    End If
                End If

                ' Set only inside the online branch, so an offline call returns False after the
                ' delete has already run.
                AtuGrupoComissaoLinha = True

            End If
        Catch eX As System.Threading.ThreadAbortException

        Catch ex As Exception
            sLinha &= "Erro AtuGrupoComissaoLinha:" & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("Erro AtuGrupoComissaoLinha" & vbNewLine & ex.Message)
        End Try
    End Function

#End Region
End Class
