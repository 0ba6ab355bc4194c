' Copies lookup data from the DBF source into the SQL destination: receipt types, product types,
' product units, and users with their module access. Each routine reads its source rows and, for
' each row, runs a parameterised select on the shared form command oComando to choose between an
' update and an insert, then executes that statement through _sqlAdapter. All of them handle
' errors per row in the same way. SqlException numbers -1, 0 and -2 step the loop index back so
' the same row runs again, duplicate-key error 2627 is passed over silently, and any other error
' is reported through Mensagem before the loop moves on. VerAtrb1 and VerAtrb2 check single codes
' against the destination using their own command object.
Imports System.Data.SqlClient
Imports Conexao
Imports Auxiliares

Partial Public Class frmEnviar
    Inherits System.Windows.Forms.Form

#Region "Declarações"

#End Region

#Region "Tabdiv"

#Region "TIPO DE RECEITUÁRIO-----------------------------------------------------"

    ''' <summary>
    ''' The result is that of the last executed update or insert, held in the function name. An
    ''' empty source therefore returns the default False, and a row that fails after an earlier
    ''' success leaves the earlier True in place.
    ''' </summary>
    Private Function TipoReceituario() As Boolean

        Dim dtrReceituario As DataTable = New DataTable
        Dim dtrReceituarioDest As DataTable = New DataTable

        Try
            MostrarNatela("Tipo Receituario", 0, 0)

            ' Source rows come from the "cd_tprec" group of the tabdiv data. Column tp_tab holds
            ' the code and ds_tab the description, and both are trimmed before use.
            dtrReceituario = ClassDbf.BuscaTabdiv("cd_tprec", String.Empty)

            oComando.CommandText = String.Empty

            For i As Integer = 0 To dtrReceituario.Rows.Count - 1

                ' MostrarNatela is passed the last index and the current one. With 10 source rows
                ' it receives 9 together with 0 through 9.
                MostrarNatela("Tipo Receituario", dtrReceituario.Rows.Count - 1, i)

                Try
                    dtrReceituarioDest = New DataTable

                    ' The select and the following write both go through oComando, so its
                    ' parameters are cleared before each one. Otherwise names left over from the
                    ' previous statement would still be in the collection.
                    oComando.CommandText = Almevik.StringConexao.SelectTipoReceituario()
                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODRECEITUARIO", Trim(dtrReceituario.Rows(i).Item("tp_tab")))
                    End With

                    ' Finding rows selects the update text from TipoReceituario(); anything else
                    ' selects the insert text. A read that returns False also falls through to the
                    ' insert.
                    If _sqlAdapter.GenericReadSql(dtrReceituarioDest, oComando, "Tipo Receituario", Nothing, True) AndAlso dtrReceituarioDest.Rows.Count > 0 Then
                        oComando.CommandText = Almevik.StringConexao.TipoReceituario()
                    Else
                        oComando.CommandText = Almevik.StringConexao.TipoReceituarioInsert()
                    End If

                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODRECEITUARIO", Trim(dtrReceituario.Rows(i).Item("tp_tab")))
                        .AddWithValue("@DSCRECEITUARIO", Trim(dtrReceituario.Rows(i).Item("ds_tab")))
                        .AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja)
                        ' The user column is sent as an empty string. The change date is
                        ' drEmpresa's DTA_FATURAMENTO value, not the current clock.
                        .AddWithValue("@CODUSUARIOSISTEMA", "")
                        .AddWithValue("@DTAULTALTERACAO", Publicas.drEmpresa("DTA_FATURAMENTO"))
                    End With

                    TipoReceituario = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)

                Catch exSql As SqlException

                    ' For -1, the stored _sMsgQueda text is shown instead of the server message.
                    ' Then i is decremented so that Next returns to the same row; for example,
                    ' failing at i = 4 sets i to 3 and the loop resumes at 4.
                    If exSql.Number = -1 Then
                        Mensagem("TIPO DE RECEITUARIO -->" & vbNewLine & "Cod_Receituario = " & Trim(dtrReceituario.Rows(i).Item("tp_tab")) & vbNewLine & "Mensagem : " & vbNewLine & _sMsgQueda & vbNewLine, True)
                        i = i - 1
                    ElseIf exSql.Number = 0 Or exSql.Number = -2 Then
                        If Not Conectar("TIPO RECEITUARIO") Then Exit Function
                        i = i - 1
                    Else
                        ' 2627 is SQL Server's duplicate-key violation, so a row that already
                        ' exists is skipped without a message.
                        If Not exSql.Number = 2627 Then
                            Mensagem("TIPO DE RECEITUARIO-->" & vbNewLine & "Cod_Receituario = " & Trim(dtrReceituario.Rows(i).Item("tp_tab")) & vbNewLine & "Mensagem : " & vbNewLine & exSql.Message & vbNewLine & "Numero: " & exSql.Number, False)
                        End If
                    End If

                Catch ex As Exception
                    ' Non-SQL errors are reported but not retried, so the loop continues with the
                    ' next row.
                    Mensagem("TIPO DE RECEITUARIO -->" & vbNewLine & "Cod_Tipo_Receituario = " & Trim(dtrReceituario.Rows(i).Item("tp_tab")) & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine, False)
                End Try
            Next

        Catch ex As Exception
            ' Only failures outside the per-row handler, such as reading the source, reach this
            ' point and force False.
            Mensagem("ERRO TIPO DE RECEITUARIO -->" & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine, False)
            Return False
        End Try

    End Function

#End Region

#Region "Tipo de Produto-----------------------------------------------------"

    ''' <summary>
    ''' Uses the same update-or-insert flow and result rule as TipoReceituario. It reads the
    ''' "id_prdsp" group and writes through the CommandCnvsql statements, with no store or user
    ''' columns.
    ''' </summary>
    Private Function Tipo_Produto() As Boolean

        Dim dt_Prd As DataTable = New DataTable
        Dim dt_dest As DataTable = New DataTable

        Try

            dt_Prd = New DataTable

            MostrarNatela("Tipo De Produto", 0, 0)

            dt_Prd = ClassDbf.BuscaTabdiv("id_prdsp", String.Empty)

            For i As Integer = 0 To dt_Prd.Rows.Count - 1

                MostrarNatela("Tipo De Produto", dt_Prd.Rows.Count - 1, i)

                Try
                    dt_dest = New DataTable
                    'Se existe o código do Tipo de Produto na base de destino exec update, se o codigo do tipo produto não esta na base de destino exec insert
                    oComando.CommandText = CommandCnvsql.SelectIdprdsp()
                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODTIPOPRODUTO", Trim(dt_Prd.Rows(i).Item("tp_tab")))
                    End With

                    If _sqlAdapter.GenericReadSql(dt_dest, oComando, "TIPOPRODUTO", Nothing, True) AndAlso dt_dest.Rows.Count > 0 Then
                        oComando.CommandText = CommandCnvsql.UpdateIdprdsp()
                    Else
                        oComando.CommandText = CommandCnvsql.InsertIdprdsp()
                    End If

                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODTIPOPRODUTO", Trim(dt_Prd.Rows(i).Item("tp_tab")))
                        .AddWithValue("@DSCTIPOPRODUTO", Trim(dt_Prd.Rows(i).Item("ds_tab")))
                        .AddWithValue("@DTAULTALTERACAO", Publicas.drEmpresa("DTA_FATURAMENTO"))
                    End With

                    Tipo_Produto = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)

                Catch exSql As SqlException

                    ' The retry policy matches TipoReceituario. Stepping i back makes Next repeat
                    ' the same product type, and a failed reconnect ends the whole function.
                    If exSql.Number = -1 Then
                        Mensagem("TPPRD -->" & vbNewLine & "Cod_Tipo_Produto = " & Trim(dt_Prd.Rows(i).Item("tp_tab")) & vbNewLine & "Mensagem : " & vbNewLine & _sMsgQueda & vbNewLine, True)
                        i = i - 1
                    ElseIf exSql.Number = 0 Or exSql.Number = -2 Then
                        If Not Conectar("TPPRD") Then Exit Function
                        i = i - 1
                    Else
                        If Not exSql.Number = 2627 Then
                            Mensagem("TPPRD -->" & vbNewLine & "Cod_Tipo_Produto = " & Trim(dt_Prd.Rows(i).Item("tp_tab")) & vbNewLine & "Mensagem : " & vbNewLine & exSql.Message & vbNewLine & "Numero: " & exSql.Number, False)
                        End If
                    End If


                Catch ex As Exception
                    Mensagem("TPPRD -->" & vbNewLine & "Cod_Tipo_Produto = " & Trim(dt_Prd.Rows(i).Item("tp_tab")) & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine, False)
                End Try
            Next

        Catch ex As Exception
            Mensagem("ERRO TPPRD -->" & vbNewLine & "Mensagem : " & ex.Message & vbNewLine, False)
            Return False
        End Try

    End Function

#End Region

#Region "UNIDADE DE PRODUTO-----------------------------------------------------"

    Private Function Unidade_Produto() As Boolean

        Dim dt_Prd As DataTable = New DataTable
        Dim dt_dest As DataTable = New DataTable

        Try

            dt_Prd = New DataTable

            MostrarNatela("Unidade De Produto", 0, 0)

            dt_Prd = ClassDbf.BuscaTabdiv("cd_unva", String.Empty)

            For i As Integer = 0 To dt_Prd.Rows.Count - 1

                MostrarNatela("Unidade De Produto", dt_Prd.Rows.Count - 1, i)

                Try
                    dt_dest = New DataTable

                    'Se existe o código da Unidade do Produto na base de destino exec update, se o codigo da Unidade do Produto não esta na base de destino exec insert


                    oComando.CommandText = CommandCnvsql.SelectUnva()
                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODUNIDADE", Trim(dt_Prd.Rows(i).Item("tp_tab")))
                    End With

                    If _sqlAdapter.GenericReadSql(dt_dest, oComando, "UNIDADEPRODUTO", Nothing, True) AndAlso dt_dest.Rows.Count > 0 Then
                        oComando.CommandText = CommandCnvsql.UpdateUnva()
                    Else
                        oComando.CommandText = CommandCnvsql.InsertUnva()
                    End If

                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODUNIDADE", Trim(dt_Prd.Rows(i).Item("tp_tab")))
                        .AddWithValue("@DSCUNIDADE", Trim(dt_Prd.Rows(i).Item("ds_tab")))
                        .AddWithValue("@DTAULTALTERACAO", Publicas.drEmpresa("DTA_FATURAMENTO"))
                    End With

                    ' As in the other lookup routines, only the last row's outcome is returned.
                    Unidade_Produto = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)

                Catch exSql As SqlException

                    If exSql.Number = -1 Then
                        Mensagem("UNVA -->" & vbNewLine & "Cod_Unidade = " & Trim(dt_Prd.Rows(i).Item("tp_tab")) & vbNewLine & "Mensagem : " & vbNewLine & _sMsgQueda & vbNewLine, True)
                        i = i - 1
                    ElseIf exSql.Number = 0 Or exSql.Number = -2 Then
                        If Not Conectar("UNVA") Then Exit Function
                        i = i - 1
                    Else
                        If Not exSql.Number = 2627 Then
                            Mensagem("UNVA -->" & vbNewLine & "Cod_Unidade = " & Trim(dt_Prd.Rows(i).Item("tp_tab")) & vbNewLine & "Mensagem : " & vbNewLine & exSql.Message & vbNewLine & "Numero: " & exSql.Number, False)
                        End If
                    End If


                Catch ex As Exception
                    Mensagem("UNVA -->" & vbNewLine & "Cod_Unidade = " & Trim(dt_Prd.Rows(i).Item("tp_tab")) & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine, False)
                End Try
            Next

        Catch ex As Exception
            Mensagem("ERRO UNVA -->" & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine, False)
            Return False
        End Try
    End Function

#End Region

#End Region

#Region "Funções Auxiliares"

#Region "Usuários -----> DBUser - Users - DBAcesso_Adm"

    ''' <summary>
    ''' Inserts each source user together with that user's module access rows. Unlike the lookup
    ''' routines, it makes no existence check, so the insert is always attempted.
    ''' </summary>
    Private Function Usuarios() As Boolean

        Dim dt_user As DataTable = New DataTable
        Dim dt_dest As DataTable = New DataTable

        Dim i As Integer = 0

        Dim drLib As DataRow = Nothing
        Dim sAcesso As String = String.Empty
        Try
            MostrarNatela("Usuários", 0, 0)

            dt_user = ClassDbf.BuscaDbUser("")

            For i = 0 To dt_user.Rows.Count - 1
                Try

                ' The Try opens before progress is shown, so any failure for this user, including
                ' a bad source value, stays within the per-row handler.
                MostrarNatela("Usuario", dt_user.Rows.Count - 1, i)

                'Inserção do usuario

                sAcesso = CommandCnvsql.InsertUsuario()

                ' Every parameter for the user insert and for each access statement appended below
                ' goes into this one collection, because the whole batch runs as a single command.
                With oComando.Parameters
                    .Clear()

                    .AddWithValue("@CODUSUARIOSISTEMA", Trim(dt_user.Rows(i).Item("cd_user")))
                    .AddWithValue("@DSCUSUARIOSISTEMA", Trim(dt_user.Rows(i).Item("ds_fanta")))
                    ' cd_senha is passed exactly as read, without the trimming applied to the
                    ' other text columns.
                    .AddWithValue("@CDSENHA", dt_user.Rows(i).Item("cd_senha"))

                    .AddWithValue("@CDMAT", Trim(dt_user.Rows(i).Item("cd_mat")))
                    .AddWithValue("@HRSTAMP", DBNull.Value)
                    ' Only the first character of id_logon is kept, in upper case; "yes" becomes
                    ' "Y". A blank value is sent as NULL.
                    If dt_user.Rows(i).Item("id_logon").ToString() <> String.Empty Then
                        .AddWithValue("@IDLOGON", dt_user.Rows(i).Item("id_logon").ToString().Substring(0, 1).ToUpper())
                    Else
                        .AddWithValue("@IDLOGON", DBNull.Value)
                    End If
                    .AddWithValue("@IDTERMCX", dt_user.Rows(i).Item("id_termcx"))
                    ' dt_termcx is converted with oData.SToD only when it is not blank; a blank
                    ' date goes as NULL.
                    If Trim(dt_user.Rows(i).Item("dt_termcx")) <> String.Empty Then
                        .AddWithValue("@DTTERMCX", oData.SToD(CStr(dt_user.Rows(i).Item("dt_termcx"))))
                    Else
                        .AddWithValue("@DTTERMCX", DBNull.Value)
                    End If
                    ' Commas become dots before parsing with the invariant culture, so both "12,5"
                    ' and "12.5" give 12.5. A blank value gives 0.
                    If dt_user.Rows(i).Item("pc_cms") <> String.Empty Then
                        .AddWithValue("@PCCMS", Convert.ToDecimal(dt_user.Rows(i).Item("pc_cms").ToString().Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture))
                    Else
                        .AddWithValue("@PCCMS", 0)
                    End If

                    .AddWithValue("@STREG", dt_user.Rows(i).Item("st_reg"))
                    .AddWithValue("@EMAIL", DBNull.Value)
                    .AddWithValue("@CODFABRICANTE", "")
                    .AddWithValue("@CODCLIENTE", DBNull.Value)

                    .AddWithValue("@MASTER", "N")
                    .AddWithValue("@IDMODULOLOGADO", DBNull.Value)
                    .AddWithValue("@CODLOJALOGADO", DBNull.Value)

                    ' The change timestamp is sent as a string: DTA_FATURAMENTO, a space, then the
                    ' current time of day from oData.DToHS.
                    .AddWithValue("@DTAULTALTERACAO", Publicas.drEmpresa("DTA_FATURAMENTO") & " " & oData.DToHS(Date.Now))

                    'Query para buscar os alavoes do vendedor origem na tabela de vendedores
                    drLib = Nothing
                    ' Venestr looks up the seller row for this user. Nothing means there is no
                    ' seller data, and the four seller-derived parameters are then sent as NULL.
                    drLib = ClassDbf.Venestr(Trim(dt_user.Rows(i).Item("cd_user")))

                    ' The commission-group select temporarily replaces oComando.CommandText, which
                    ' is why the insert text is kept in sAcesso and put back before execution. The
                    ' select runs with the user parameters already in the collection. A group code
                    ' missing from the destination is sent as NULL.
                    If drLib IsNot Nothing Then

                        'Se o grupo de comissão vcom origem existir na tabela grupocomissao de destino adiciona no insert, caso contrario adiciona null
                        oComando.CommandText = CommandCnvsql.SelectGrupoComissao(drLib("GR_COM_V").ToString().Trim())

                        'Caso achou grupo de comissão na tabela de destino
                        If _sqlAdapter.GenericReadSql(dt_dest, oComando, "Grupo", Nothing, True) AndAlso dt_dest.Rows.Count > 0 Then
                            .AddWithValue("@CODGRUPOCOMISSAO", drLib("GR_COM_V").ToString().Trim())

                        Else 'Caso não achou o grupo de comissão adiciona null na tabela de destino

                            .AddWithValue("@CODGRUPOCOMISSAO", DBNull.Value)
                        End If

                        .AddWithValue("@FLAGDESCONTOPRAZO", drLib("ID_VDPRA").ToString().Trim())
                        .AddWithValue("@IDALTERAVALORES", drLib("ID_ALTVL").ToString().Trim())

                        ' PC_LIMD1 falls back to 0 when it is blank or rejected by
                        ' objAUX.TestNumero, so Convert.ToDecimal only sees values TestNumero
                        ' accepts.
                        If drLib("PC_LIMD1").ToString().Trim() = String.Empty OrElse Not Publicas.objAUX.TestNumero(drLib("PC_LIMD1").ToString().Trim()) Then
                            .AddWithValue("@LIMDESCDIGITADO", 0)
                        Else
                            .AddWithValue("@LIMDESCDIGITADO", Convert.ToDecimal(drLib("PC_LIMD1")))
                        End If

                    Else
                        ' Without seller data, LIMDESCDIGITADO is NULL, whereas a seller with a
                        ' blank or non-numeric limit gets 0.
                        .AddWithValue("@CODGRUPOCOMISSAO", DBNull.Value)
                        .AddWithValue("@FLAGDESCONTOPRAZO", DBNull.Value)
                        .AddWithValue("@IDALTERAVALORES", DBNull.Value)
                        .AddWithValue("@LIMDESCDIGITADO", DBNull.Value)
                    End If

                End With


                ' The table then returned by VerAutorizacao supplies the MODULO values used below.
                ' It is called with cd_autori, cd_autori2 and a flag that is True when the trimmed
                ' TP_FUN is "S".
                dt_dest = New DataTable

                'INSERIR OS ACESSOS DO USUARIO

                dt_dest = VerAutorizacao(CStr(dt_user.Rows(i).Item("cd_autori")), CStr(dt_user.Rows(i).Item("cd_autori2")), Trim(CStr(dt_user.Rows(i).Item("TP_FUN"))).ToUpper() = "S")

                ' InsertAcesso builds each access statement as text from the user code, module
                ' number, drEmpresa's COD_LOJA and TP_FUN. Each one is appended on its own line
                ' after the user insert; for example, three modules give one insert plus three
                ' access statements in the same batch.
                For n As Integer = 0 To dt_dest.Rows.Count - 1
                    sAcesso = sAcesso & CommandCnvsql.InsertAcesso(Trim(dt_user.Rows(i).Item("cd_user")), Convert.ToInt32(dt_dest.Rows(n)("MODULO")), Trim(CStr(Publicas.drEmpresa("COD_LOJA"))), Trim(dt_user.Rows(i).Item("TP_FUN"))) & vbNewLine
                Next

                ' Because the user insert and all access statements form one command text, they
                ' reach the server together in a single call.
                oComando.CommandText = sAcesso

                ' A False result, not only an exception, is reported as a user that could not be
                ' added, and the loop then moves on. The last user's outcome is what the function
                ' returns.
                Usuarios = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, False, True)
                If Not Usuarios Then
                    Mensagem("Dbuser -->" & vbNewLine & "Cd_user = " & dt_user.Rows(i).Item("cd_user") & vbNewLine & "Mensagem : " & vbNewLine & "Não Foi Possível Adicionar Usuário." & vbNewLine, False)
                End If

                Catch exSql As SqlException

                    ' The same retry rule as the lookup routines applies to the whole batch, so a
                    ' repeated user resends both the user insert and every access statement.
                    If exSql.Number = -1 Then
                        Mensagem("Dbuser -->" & vbNewLine & "Cd_user = " & dt_user.Rows(i).Item("cd_user") & vbNewLine & "Mensagem : " & vbNewLine & _sMsgQueda & vbNewLine, True)
                        i = i - 1
                    ElseIf exSql.Number = 0 Or exSql.Number = -2 Then
                        If Not Conectar("DBUSER") Then Exit Function
                        i = i - 1
                    Else
                        If Not exSql.Number = 2627 Then
                            Mensagem("DBUSER -->" & vbNewLine & "Cod_Usuario = " & dt_user.Rows(i).Item("cd_user") & vbNewLine & "Mensagem : " & vbNewLine & exSql.Message & vbNewLine & "Numero: " & exSql.Number, False)
                        End If
                    End If


                Catch ex As Exception
                    Mensagem("DBUSER -->" & vbNewLine & "Cod_Usuario = " & dt_user.Rows(i).Item("cd_user") & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine, False)
                End Try
            Next

        Catch ex As Exception
            Mensagem("ERRO DBUSER -->" & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine, False)
            Return False
        End Try


    End Function

#End Region

    'Verifica os attributo do programa
    Private Function VerAtrb1(ByVal sAtrb1 As String) As Object

        ' This local command shadows the form's oComando, so the check leaves the caller's command
        ' text and parameters untouched. It is bound to the shared GenericConnection.
        Dim oComando As New Conexao.GenericCommand
        Dim dAtrb1 As New DataTable

        Try
            ' A blank code returns DBNull.Value without running a query.
            If Trim(sAtrb1) = String.Empty Then
                Return DBNull.Value
            End If

            oComando.Connection = Conexao.GenericCommand.GenericConnection
            oComando.CommandText = Almevik.StringConexao.SelectAtributo1()
            With oComando.Parameters
                .Clear()
                .AddWithValue("@CODATRIBUTO1", sAtrb1)
            End With

            ' When the destination has the code, it is returned exactly as passed, untrimmed.
            ' Otherwise the result is DBNull.Value, which can be passed straight on as a nullable
            ' parameter value.
            If _sqlAdapter.GenericReadSql(dAtrb1, oComando, "ATRB1", Nothing, True) AndAlso dAtrb1.Rows.Count > 0 Then
                Return sAtrb1
            Else
                Return DBNull.Value
            End If

        Catch exSql As SqlException
            ' SqlException is rethrown so that a caller's connection-retry handling can see it.
            ' Any other error degrades to DBNull.Value.
            Throw exSql
        Catch ex As Exception
            Return DBNull.Value
        End Try
    End Function

    Private Function VerAtrb2(ByVal sAtrb2 As String) As Object

        Dim oComando As New Conexao.GenericCommand
        Dim dAtrb2 As New DataTable

        Try
            If Trim(sAtrb2) = String.Empty Then
                Return DBNull.Value
            End If

            oComando.Connection = Conexao.GenericCommand.GenericConnection
            oComando.CommandText = Almevik.StringConexao.SelectAtributo2()
            With oComando.Parameters
                .Clear()
                .AddWithValue("@CODATRIBUTO2", sAtrb2)
            End With

            If _sqlAdapter.GenericReadSql(dAtrb2, oComando, "ATRB2", Nothing, True) AndAlso dAtrb2.Rows.Count > 0 Then
                Return sAtrb2
            Else
                Return DBNull.Value
            End If

        Catch exSql As SqlException
            Throw exSql
        Catch ex As Exception
            Return DBNull.Value
        End Try
    End Function

#End Region


End Class
