' Copies lookup tables and user records from the online database into local storage, one function
' per table. Each function sets the shared _oComandoOnline to a query from CommandSql, filtered by
' sDtOnline when it is not empty, and reads the result into a DataTable through _oAdo. Every row
' with a non-null key becomes a TB_ record that goes to the matching ClassLocal.Verifica method.
' Progress goes to Mensagem, and a text log builds up in the ByRef sLinha parameter. All functions
' rewrite the same command object's text and parameters, so calls must not overlap. AtuUsuario
' also applies deletions recorded on the server and sends a download record back to it.
Imports System.Threading
Imports Almevik.ProPublicas
Imports Auxiliares.ConstantesGeral
Imports Conexao
Imports Conexao.ADOSeven
Imports ObdaLin.FuncoesGlobais.Mensagem
Imports ObdaLin.FuncoesGlobais
Imports ObdaLin.ClassEstrutura
Imports Conexao.Util
Imports Auxiliares
Imports System.ServiceModel

Partial Public Class FormSol001
    Inherits System.Windows.Forms.Form

#Region "Tabelas Produtos"

#Region "Tipo Produto"

    ''' <summary>
    ''' Returns True once every fetched row has passed ClassLocal.VerificaTipoPrd, and also when the
    ''' read reports failure or finds no rows. It returns False as soon as one row fails, and the
    ''' rows after it are not processed. Unexpected errors are logged to sLinha and rethrown.
    ''' </summary>
    Private Function AtuTipoPrd(ByRef sLinha As String, sDtOnline As String) As Boolean
        AtuTipoPrd = False
        Dim dados As New DataTable
        Dim tipoproduto As New TB_TIPO_PRODUTO
        Try
            Mensagem("Tipo Produto", False)

            ' The online check is stored in _bOnline but not tested here, so the read is attempted
            ' whatever it returns.
            _bOnline = VerOn(_oComandoOnline)
            _oComandoOnline.CommandText = CommandSql.TipoProduto
            ' A non-empty sDtOnline becomes the @DTAULTALTERACAO parameter, so only rows changed
            ' since that date are fetched; parameters are cleared first because the command is
            ' shared with the other functions.
            If sDtOnline <> "" Then
                _oComandoOnline.Parameters.Clear()
                _oComandoOnline.Parameters.AddWithValue("@DTAULTALTERACAO", sDtOnline)
            Else
                ' With no date, everything from the first WHERE (any case) onward is cut off,
                ' turning an incremental query into a full load; for example "SELECT * FROM T
                ' WHERE DTA > @DTAULTALTERACAO" becomes "SELECT * FROM T ".
                If _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE") >= 0 Then _oComandoOnline.CommandText = _oComandoOnline.CommandText.Substring(0, _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE"))
            End If

            ' The third argument names the table that GenericReadSql fills; a False result skips
            ' the loop, and the function still reports success.
            If _oAdo.GenericReadSql(dados, _oComandoOnline, "TB_TIPO_PRODUTO") Then
                If dados.Rows.Count > 0 Then
                    sLinha &= "Dado(s) Encontrado(s) " & dados.Rows.Count & "." & vbCrLf
                    For cont = 0 To dados.Rows.Count - 1
                        Mensagem("Tipo Produto " & cont + 1 & " De " & dados.Rows.Count)
                        With dados.Rows(cont)
                            tipoproduto = New TB_TIPO_PRODUTO
                            ' Rows whose key column is null are skipped without any log entry.
                            If .Item("COD_TIPO_PRODUTO") IsNot DBNull.Value Then
                                tipoproduto.sCOD_TIPO_PRODUTO = .Item("COD_TIPO_PRODUTO")
                                tipoproduto.sDSC_TIPO_PRODUTO = .Item("DSC_TIPO_PRODUTO")
                                ' The first failing row stops the whole table: the code is logged
                                ' and the function exits with its result still False.
                                If Not ClassLocal.VerificaTipoPrd(tipoproduto) Then
                                    sLinha &= "Verifica TB_TIPO_PRODUTO ERRO " & " => COD_TIPO_PRODUTO:" & tipoproduto.sCOD_TIPO_PRODUTO & vbCrLf
                                    Exit Function
                                End If
                            End If
                        End With
                    Next
                End If
            End If

            AtuTipoPrd = True

        Catch ex As ThreadAbortException
        Catch ex As Exception
            ' Only the message is carried into the new exception, so callers see the function name
            ' plus the original text.
            sLinha &= "Erro AtuTipoPrd:" & vbCrLf & ex.Message & vbCrLf
            Throw New Exception("Erro AtuTipoPrd" & vbCrLf & ex.Message)
        End Try
    End Function

#End Region

#Region "Classe Produto"

#End Region

#Region "Unidade"

    ''' <summary>
    ''' Same flow as AtuTipoPrd, except that sDtOnline is handed to CommandSql.UnidadeMedida to
    ''' build the filter instead of being bound as a parameter.
    ''' </summary>
    Private Function AtuUnidadeMedida(ByRef sLinha As String, sDtOnline As String) As Boolean
        AtuUnidadeMedida = False
        Dim dados As New DataTable
        Dim unidademedida As New TB_UNIDADE_MEDIDA
        Try
            Mensagem("Unidade Medida", False)
            ' _bOnline is refreshed here but not used to gate the read.
            _bOnline = VerOn(_oComandoOnline)
            _oComandoOnline.CommandText = CommandSql.UnidadeMedida(sDtOnline)

            If _oAdo.GenericReadSql(dados, _oComandoOnline, "TB_UNIDADE_MEDIDA") Then
                If dados.Rows.Count > 0 Then
                    sLinha &= "Dado(s) Encontrado(s) " & dados.Rows.Count & "." & vbCrLf
                    For cont = 0 To dados.Rows.Count - 1
                        Mensagem("Unidade Medida " & cont + 1 & " De " & dados.Rows.Count)
                        With dados.Rows(cont)
                            unidademedida = New TB_UNIDADE_MEDIDA
                            If .Item("COD_UNIDADE_MEDIDA") IsNot DBNull.Value Then
                                ' ToString turns any non-null value into text, so the code and
                                ' description are stored as strings whatever their column type.
                                unidademedida.sCOD_UNIDADE_MEDIDA = .Item("COD_UNIDADE_MEDIDA").ToString
                                unidademedida.sDSC_UNIDADE_MEDIDA = .Item("DSC_UNIDADE_MEDIDA").ToString
                                ' A failed check is logged by description rather than by code, and
                                ' no later rows are processed.
                                If ClassLocal.VerificaUnidadeMedida(unidademedida) = False Then
                                    sLinha &= "Verifica TB_UNIDADE_MEDIDA ERRO " & " => DSC_UNIDADE_MEDIDA:" & unidademedida.sDSC_UNIDADE_MEDIDA & vbCrLf
                                    Exit Function
                                End If


                            End If
                        End With
                    Next
                End If
            End If
            AtuUnidadeMedida = True
        Catch ex As ThreadAbortException
        Catch ex As Exception
            sLinha &= "Erro AtuUnidadeMedida:" & vbCrLf & ex.Message & vbCrLf
            Throw New Exception("Erro AtuUnidadeMedida" & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Loads product units in the same way as AtuUnidadeMedida, with the date filter built by
    ''' CommandSql.UnidadeProduto from sDtOnline.
    ''' </summary>
    Private Function AtuUnidadeProduto(ByRef sLinha As String, sDtOnline As String) As Boolean
        AtuUnidadeProduto = False
        Dim dados As New DataTable
        Dim unidade As New TB_UNIDADE
        Try
            Mensagem("Unidade Produto", False)
            _bOnline = VerOn(_oComandoOnline)
            _oComandoOnline.CommandText = CommandSql.UnidadeProduto(sDtOnline)

            If _oAdo.GenericReadSql(dados, _oComandoOnline, "TB_UNIDADE") Then
                If dados.Rows.Count > 0 Then
                    sLinha &= "Dado(s) Encontrado(s) " & dados.Rows.Count & "." & vbCrLf
                    For cont = 0 To dados.Rows.Count - 1
                        Mensagem("Unidade Produto " & cont + 1 & " De " & dados.Rows.Count)
                        With dados.Rows(cont)
                            unidade = New TB_UNIDADE
                            If .Item("COD_UNIDADE") IsNot DBNull.Value Then
                                unidade.sCOD_UNIDADE = .Item("COD_UNIDADE").ToString
                                unidade.sDSC_UNIDADE = .Item("DSC_UNIDADE").ToString
                                ' Stops at the first unit the local store rejects and returns
                                ' False; units already checked are not undone.
                                If ClassLocal.VerificaUnidadeProduto(unidade) = False Then
                                    sLinha &= "Verifica TB_UNIDADE ERRO " & " => DSC_UNIDADE:" & unidade.sDSC_UNIDADE & vbCrLf
                                    Exit Function
                                End If
                            End If
                        End With
                    Next
                End If
            End If
            AtuUnidadeProduto = True
        Catch ex As ThreadAbortException
        Catch ex As Exception
            sLinha &= "Erro AtuUnidadeProduto:" & vbCrLf & ex.Message & vbCrLf
            Throw New Exception("Erro AtuUnidadeProduto" & vbCrLf & ex.Message)
        End Try
    End Function

#End Region


#Region "Via Injetavel"
    'ClasseAberta1 - 10/03/2017 - Incluido nova tabela
    Private Function AtuViaInjetavel(ByRef sLinha As String, sDtOnline As String) As Boolean
        ' Follows the AtuTipoPrd pattern: date-bound parameter when sDtOnline is set, otherwise
        ' the WHERE clause is cut off.
        AtuViaInjetavel = False
        Dim dados As New DataTable
        Dim viainjetavel As New TB_VIA_INJETAVEL
        Try
            Mensagem("Via Injetavel", False)

            _bOnline = VerOn(_oComandoOnline)
            _oComandoOnline.CommandText = CommandSql.ViaInjetavel
            If sDtOnline <> "" Then
                _oComandoOnline.Parameters.Clear()
                _oComandoOnline.Parameters.AddWithValue("@DTAULTALTERACAO", sDtOnline)
            Else
                ' Without a date the query is trimmed at its first WHERE so that every
                ' injectable-route row is fetched.
                If _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE") >= 0 Then _oComandoOnline.CommandText = _oComandoOnline.CommandText.Substring(0, _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE"))
            End If

            If _oAdo.GenericReadSql(dados, _oComandoOnline, "TB_VIA_INJETAVEL") Then
                If dados.Rows.Count > 0 Then
                    sLinha &= "Dado(s) Encontrado(s) " & dados.Rows.Count & "." & vbCrLf
                    For cont = 0 To dados.Rows.Count - 1
                        Mensagem("Via Injetavel " & cont + 1 & " De " & dados.Rows.Count)
                        With dados.Rows(cont)
                            viainjetavel = New TB_VIA_INJETAVEL
                            ' The key is read from COD_TB_VIA_APLICACAO, and the values are
                            ' assigned without ToString, so a null description fails on conversion
                            ' and ends in the catch block.
                            If .Item("COD_TB_VIA_APLICACAO") IsNot DBNull.Value Then
                                viainjetavel.sCOD_TB_VIA_APLICACAO = .Item("COD_TB_VIA_APLICACAO")
                                viainjetavel.sDSC_TB_VIA_APLICACAO = .Item("DSC_TB_VIA_APLICACAO")
                                If Not ClassLocal.VerificaViaInjetavel(viainjetavel) Then
                                    sLinha &= "Verifica TB_VIA_INJETAVEL ERRO " & " => COD_TB_VIA_APLICACAO:" & viainjetavel.sCOD_TB_VIA_APLICACAO & vbCrLf
                                    Exit Function
                                End If
                            End If
                        End With
                    Next
                End If
            End If
            AtuViaInjetavel = True

        Catch ex As ThreadAbortException
        Catch ex As Exception
            sLinha &= "Erro AtuViaInjetavel:" & vbCrLf & ex.Message & vbCrLf
            Throw New Exception("Erro AtuViaInjetavel" & vbCrLf & ex.Message)
        End Try
    End Function

#End Region

#End Region

#Region "Classe Usuario"
    ''' <summary>
    ''' Unlike the other loaders, this one does all of its work only when the online check succeeds;
    ''' when offline it logs the state and returns True without touching local data. sGetdate is
    ''' sent back in the final download record.
    ''' </summary>
    Private Function AtuUsuario(ByRef slinha As String, sGetdate As String, sDtOnline As String) As Boolean
        AtuUsuario = False
        Dim dados As New DataTable
        Dim Usuario As New TB_USUARIO_SISTEMA

        Try
            Mensagem("Usuario", False)
            ' A new Server instance supplies the database name and IP written to the log below.
            _strGeral = New Server
            slinha &= "Verificando Banco AtuUsuario." & vbCrLf
            _bOnline = VerOn(_oComandoOnline)
            slinha &= "Conectado Banco AtuUsuario = " & _bOnline & vbCrLf

            If _bOnline Then
                slinha &= "Banco = " & _strGeral.sBD & " IP = " & _strGeral.sIP & "." & vbCrLf
                ' The query variant depends only on whether a date was given, and the date itself
                ' is bound separately as @DTAULTALTERACAO.
                _oComandoOnline.CommandText = CommandSql.UsuarioSistema(sDtOnline <> String.Empty)
                If sDtOnline <> String.Empty Then
                    _oComandoOnline.Parameters.Clear()
                    _oComandoOnline.Parameters.AddWithValue("@DTAULTALTERACAO", sDtOnline)
                End If

                If _oAdo.GenericReadSql(dados, _oComandoOnline, "TB_USUARIO_SISTEMA") Then
                    If dados.Rows.Count > 0 Then
                        slinha &= "Dado(s) Encontrado(s) " & dados.Rows.Count & "." & vbCrLf
                        For cont = 0 To dados.Rows.Count - 1
                            Mensagem("Usuario " & cont + 1 & " De " & dados.Rows.Count)
                            With dados.Rows(cont)
                                Usuario = New TB_USUARIO_SISTEMA
                                If .Item("COD_USUARIO_SISTEMA") IsNot DBNull.Value Then
                                    Usuario.sCOD_USUARIO_SISTEMA = .Item("COD_USUARIO_SISTEMA")
                                    Usuario.sDSC_USUARIO_SISTEMA = .Item("DSC_USUARIO_SISTEMA")
                                    ' Fields assigned straight from the row, such as CD_SENHA,
                                    ' DSC_USUARIO_SISTEMA and MASTER, fail on conversion if the
                                    ' column is null; fields ending in ToString become text
                                    ' instead.
                                    Usuario.sCD_SENHA = .Item("CD_SENHA")
                                    Usuario.sCD_MAT = .Item("CD_MAT").ToString
                                    ' The two date columns are converted only when present, so a
                                    ' null timestamp leaves the field at its default.
                                    If .Item("HR_STAMP") IsNot DBNull.Value Then Usuario.sHR_STAMP = _oData.DToS(CDate(.Item("HR_STAMP")))
                                    If .Item("DT_TERMCX") IsNot DBNull.Value Then Usuario.sDT_TERMCX = _oData.DToS(CDate(.Item("DT_TERMCX")))
                                    Usuario.sID_LOGON = .Item("ID_LOGON").ToString
                                    ' CDec on a null PC_CMS or LIM_DESC_DIGITADO throws, so one
                                    ' incomplete user row aborts the whole function through the
                                    ' catch block.
                                    Usuario.dPC_CMS = CDec(.Item("PC_CMS"))
                                    Usuario.sID_TERMCX = .Item("ID_TERMCX").ToString
                                    Usuario.sST_REG = .Item("ST_REG").ToString
                                    Usuario.sCOD_CLIENTE = .Item("COD_CLIENTE").ToString
                                    Usuario.sCOD_FABRICANTE = .Item("COD_FABRICANTE").ToString
                                    Usuario.sCOD_GRUPO_COMISSAO = .Item("COD_GRUPO_COMISSAO").ToString

                                    Usuario.sEMAIL = .Item("EMAIL").ToString
                                    Usuario.sMASTER = .Item("MASTER")
                                    Usuario.sID_MODULO_LOGADO = .Item("ID_MODULO_LOGADO").ToString
                                    Usuario.sCOD_LOJA_LOGADO = .Item("COD_LOJA_LOGADO").ToString
                                    Usuario.sFLAG_DESCONTO_PRAZO = .Item("FLAG_DESCONTO_PRAZO").ToString
                                    Usuario.sID_ALTERA_VALORES = .Item("ID_ALTERA_VALORES").ToString
                                    Usuario.sFLG_ENTREGADOR = .Item("FLG_ENTREGADOR").ToString
                                    Usuario.SFLG_CONTROLADOS_SEM_RECEITA = .Item("FLG_CONTROLADOS_SEM_RECEITA").ToString 'ClasseAberta1

                                    'classe Aberta1 - 17/04/2017
                                    Usuario.dLIM_DESC_DIGITADO = CDec(.Item("LIM_DESC_DIGITADO"))
                                    'classe Aberta1 - 18/04/2017
                                    Usuario.sNRO_CGCPF = .Item("NRO_CGCPF").ToString

                                    ' A rejected user ends the function before the deletion and
                                    ' download steps below, so neither runs on that pass.
                                    If Not ClassLocal.VerificaUsuario(Usuario) Then
                                        slinha &= "Verifica TB_USUARIO_SISTEMA ERRO" & " => COD_USUARIO_SISTEMA:" & Usuario.sCOD_USUARIO_SISTEMA & vbCrLf
                                        Exit Function
                                    End If

                                    ' A failed access update is only logged; the loop goes on with
                                    ' the next user.
                                    If Not AtuAcessos(Usuario.sCOD_USUARIO_SISTEMA) Then
                                        slinha &= "Verifica TB_ACESSOS ERRO" & " => COD_USUARIO_SISTEMA:" & Usuario.sCOD_USUARIO_SISTEMA & vbCrLf
                                    End If

                                End If
                            End With
                        Next
                    End If

                End If

                ' Second pass: fetch the deletion records for users and remove each one locally.
                _oComandoOnline.CommandText = CommandSql.DadosDeletado(CommandSql.TipoDeletado.USUARIO)
                dados = New DataTable
                If _oAdo.GenericReadSql(dados, _oComandoOnline, "TB_USUARIO_SISTEMA") Then
                    If dados.Rows.Count > 0 Then
                        ' The command text is emptied so that one UPDATE per deleted user can be
                        ' appended and sent as a single batch.
                        _oComandoOnline.CommandText = String.Empty
                        For i = 0 To dados.Rows.Count - 1
                            With dados.Rows(i)
                                ' An update is queued only when the local delete succeeds, so
                                ' deletions that fail locally stay pending on the server and come
                                ' back on the next run.
                                If ClassLocal.DeletaUsuario(.Item("COD_DELETADO")) Then _oComandoOnline.CommandText &= CommandSql.Update_Deletado(sCodLoja, _oData.DToS(CDate(.Item("DTA_DELETADO"))), .Item("FLG_DELETADO"), .Item("COD_DELETADO"))
                            End With
                        Next
                        _oAdo.GenericExecSqlNonQuery(_oComandoOnline, False, False, True, True)
                    End If
                End If
                ' Records on the server that this store finished the user download, using the
                ' caller's sGetdate and the program version.
                _oComandoOnline.CommandText = CommandSql.Update_Down(sCodLoja, "DBUSER", sGetdate, _sVersao)
                _oAdo.GenericExecSqlNonQuery(_oComandoOnline, False, False, True, True)
            End If
            AtuUsuario = True
        Catch ex As ThreadAbortException
        Catch ex As Exception
            slinha &= "ERRO AtuUsuario: " & vbCrLf & ex.Message & vbCrLf
            Throw New Exception("Erro AtuUsuario" & vbCrLf & ex.Message)
        End Try
    End Function

#End Region

#Region "Classe Cliente"
#End Region

#Region "Tabelas Gerais"

#Region "Tipo Livro"
    'ClasseAberta1 - 27/03/2017 - Incluido nova tabela para buscar os dados no IXROVEL_ONLINE
    Private Function AtuTipoLivro(ByRef sLinha As String, sDtOnline As String) As Boolean
        ' Loads book types with the same date-or-full-load logic as AtuTipoPrd, stopping at the
        ' first row ClassLocal.VerificaTipoLiv rejects.
        AtuTipoLivro = False
        Dim dados As New DataTable
        Dim tipolivro As New TB_TIPO_LIVRO
        Try
            Mensagem("Tipo Livro", False)

            _bOnline = VerOn(_oComandoOnline)
            _oComandoOnline.CommandText = CommandSql.TipoLivro
            If sDtOnline <> "" Then
                _oComandoOnline.Parameters.Clear()
                _oComandoOnline.Parameters.AddWithValue("@DTAULTALTERACAO", sDtOnline)
            Else
                ' An empty sDtOnline removes the WHERE clause, so every book type is fetched
                ' again.
                If _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE") >= 0 Then _oComandoOnline.CommandText = _oComandoOnline.CommandText.Substring(0, _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE"))
            End If

            If _oAdo.GenericReadSql(dados, _oComandoOnline, "TB_TIPO_LIVRO") Then
                If dados.Rows.Count > 0 Then
                    sLinha &= "Dado(s) Encontrado(s) " & dados.Rows.Count & "." & vbCrLf
                    For cont = 0 To dados.Rows.Count - 1
                        Mensagem("Tipo Livro " & cont + 1 & " De " & dados.Rows.Count)
                        With dados.Rows(cont)
                            tipolivro = New TB_TIPO_LIVRO
                            If .Item("COD_TIPO_LIVRO") IsNot DBNull.Value Then
                                ' The key is assigned as read, while the description goes through
                                ' ToString, so only a null description is tolerated here.
                                tipolivro.sCOD_TIPO_LIVRO = .Item("COD_TIPO_LIVRO")
                                tipolivro.sDSC_TIPO_LIVRO = .Item("DSC_TIPO_LIVRO").ToString
                                If Not ClassLocal.VerificaTipoLiv(tipolivro) Then
                                    sLinha &= "Verifica TB_TIPO_LIVRO ERRO " & " => COD_TIPO_LIVRO:" & tipolivro.sCOD_TIPO_LIVRO & vbCrLf
                                    Exit Function
                                End If
                            End If
                        End With
                    Next
                End If
            End If

            AtuTipoLivro = True

        Catch ex As ThreadAbortException
        Catch ex As Exception
            sLinha &= "Erro AtuTipoLivro:" & vbCrLf & ex.Message & vbCrLf
            Throw New Exception("Erro AtuTipoLivro" & vbCrLf & ex.Message)
        End Try
    End Function

#End Region

#Region "Tipo Plano Contas"
    'ClasseAberta1 - 27/03/2017 - Incluido nova tabela para buscar os dados no IXROVEL_ONLINE
    Private Function AtuTipoPlanoContas(ByRef sLinha As String, sDtOnline As String) As Boolean
        ' Loads chart-of-accounts types, with the date filter built inside
        ' CommandSql.TipoPlanoContas; returns False at the first rejected row and True otherwise.
        AtuTipoPlanoContas = False
        Dim dados As New DataTable
        Dim tipoplanocontas As New TB_TIPO_PLANO_CONTAS
        Try
            Mensagem("TipoPlanoContas", False)

            _bOnline = VerOn(_oComandoOnline)
            _oComandoOnline.CommandText = CommandSql.TipoPlanoContas(sDtOnline)

            If _oAdo.GenericReadSql(dados, _oComandoOnline, "TB_TIPO_PLANO_CONTAS") Then
                If dados.Rows.Count > 0 Then
                    sLinha &= "Dado(s) Encontrado(s) " & dados.Rows.Count & "." & vbCrLf
                    For cont = 0 To dados.Rows.Count - 1
                        Mensagem("TipoPlanoContas " & cont + 1 & " De " & dados.Rows.Count)
                        With dados.Rows(cont)
                            tipoplanocontas = New TB_TIPO_PLANO_CONTAS
                            If .Item("COD_TIPO_PLANO_CONTAS") IsNot DBNull.Value Then
                                tipoplanocontas.sCOD_TIPO_PLANO_CONTAS = .Item("COD_TIPO_PLANO_CONTAS")
                                tipoplanocontas.sDSC_TIPO_PLANO_CONTAS = .Item("DSC_TIPO_PLANO_CONTAS").ToString
                                tipoplanocontas.sFLG_TIPO = .Item("FLG_TIPO").ToString
                                ' DTA_ULT_ALTERACAO is converted with DToST, not the DToS used for
                                ' the user dates, and without a null check, so a missing date
                                ' throws and ends in the catch block.
                                tipoplanocontas.sDTA_ULT_ALTERACAO = _oData.DToST(CDate(.Item("DTA_ULT_ALTERACAO")))

                                ' On rejection the code is logged and the function exits with
                                ' False, so later account types wait for the next run.
                                If Not ClassLocal.VerificaTipoPlanoContas(tipoplanocontas) Then
                                    sLinha &= "Verifica TB_TIPO_PLANO_CONTAS ERRO " & " => COD_TIPO_PLANO_CONTAS:" & tipoplanocontas.sCOD_TIPO_PLANO_CONTAS & vbCrLf
                                    Exit Function
                                End If

                            End If
                        End With
                    Next
                End If
            End If

            AtuTipoPlanoContas = True

        Catch ex As ThreadAbortException
        Catch ex As Exception
            ' Logged with the function name and then rethrown, so the caller's log and exception
            ' carry the same message.
            sLinha &= "Erro AtuTipoPlanoContas:" & vbCrLf & ex.Message & vbCrLf
            Throw New Exception("Erro AtuTipoPlanoContas" & vbCrLf & ex.Message)
        End Try
    End Function


#End Region

#End Region

End Class
