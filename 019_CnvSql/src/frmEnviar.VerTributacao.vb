' These lookups check a raw code from the converted data against the target SQL database. Each
' returns the code when a matching row exists and DBNull.Value otherwise, so callers can store the
' result straight into a nullable column. Every lookup builds its own GenericCommand on the shared
' GenericConnection, binds the code as a parameter and reads through _sqlAdapter.GenericReadSql.
' SqlException reaches the caller, while any other error becomes DBNull. VerTab drives the
' conversion: it may first rewrite product codes from a DBF table in batches, then runs the table
' conversions in a fixed order, keeping resume markers in cnvsql.ini on the shared oComando path.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.IO
Imports Conexao
Imports Auxiliares
Imports Almevik

Partial Public Class frmEnviar
    Inherits System.Windows.Forms.Form

#Region "Funções De Verificação"
    ''' <summary>
    ''' With no declared return type the function returns Object, which lets it yield either the
    ''' string or DBNull.Value. A code is kept only when SelectMVA finds a row for it together with
    ''' the current store code from ProPublicas.sCodLoja.
    ''' </summary>
    Private Function VerMva(ByVal sCodMva As String)

        Dim oCmd As New GenericCommand
        Dim dt As New DataTable

        Try

            oCmd.Connection = GenericCommand.GenericConnection
            oCmd.CommandText = CommandCnvsql.SelectMVA

            ' Trim is used only for this test, so a blank or whitespace-only code gives DBNull
            ' without a query. A non-blank code is bound and returned untrimmed.
            If Trim(sCodMva) = String.Empty Then
                Return DBNull.Value
            End If

            With oCmd.Parameters
                .Clear()
                .AddWithValue("@CODMVA", sCodMva)
                .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
            End With

            ' A failed read from GenericReadSql is treated the same as a read that finds no rows.
            If _sqlAdapter.GenericReadSql(dt, oCmd, "MVA", Nothing, True) Then
                If dt.Rows.Count > 0 Then
                    Return sCodMva
                Else
                    Return DBNull.Value
                End If
            Else
                Return DBNull.Value
            End If
        Catch ex As SqlException

            ' SQL errors go to the caller, while every other exception is turned into DBNull
            ' below.
            Throw ex

        Catch ex As Exception

            Return DBNull.Value

        End Try
    End Function

    ''' <summary>
    ''' This uses the same pattern as VerMva for a product type code, but binds no store code.
    ''' </summary>
    Private Function VerPrdsp(ByVal sPrdsp As String)

        Dim oCmd As New GenericCommand
        Dim dt As New DataTable

        Try

            If Trim(sPrdsp) = String.Empty Then
                Return DBNull.Value
            End If

            oCmd.Connection = GenericCommand.GenericConnection
            oCmd.CommandText = StringConexao.SelectIdprdsp

            With oCmd.Parameters
                .Clear()
                .AddWithValue("@CODTIPOPRODUTO", sPrdsp)
            End With

            If _sqlAdapter.GenericReadSql(dt, oCmd, "PRDSP", Nothing, True) Then
                If dt.Rows.Count > 0 Then
                    Return sPrdsp
                Else
                    Return DBNull.Value
                End If
            Else
                Return DBNull.Value
            End If
        Catch ex As SqlException

            Throw ex

        Catch ex As Exception

            Return DBNull.Value

        End Try
    End Function

    ''' <summary>
    ''' This uses the same pattern for a tax situation code; only the presence of a row matters, not
    ''' its contents.
    ''' </summary>
    Private Function VerSitTrib(ByVal sSitTrib As String)

        Dim oCmd As New GenericCommand
        Dim dt As New DataTable

        Try


            If Trim(sSitTrib) = String.Empty Then
                Return DBNull.Value
            End If

            oCmd.Connection = GenericCommand.GenericConnection
            oCmd.CommandText = StringConexao.SelectSitTrib

            With oCmd.Parameters
                .Clear()
                .AddWithValue("@CODSITUACAO", sSitTrib)
            End With

            If _sqlAdapter.GenericReadSql(dt, oCmd, "SITTRIB", Nothing, True) Then
                If dt.Rows.Count > 0 Then
                    Return sSitTrib
                Else
                    Return DBNull.Value
                End If
            Else
                Return DBNull.Value
            End If
        Catch ex As SqlException

            Throw ex

        Catch ex As Exception

            Return DBNull.Value

        End Try
    End Function

    Private Sub VerTab()

        Try
            Dim oCon As New System.Data.OleDb.OleDbConnection
            Dim dt As New DataTable

            Dim sPath As New String(String.Empty)
            Dim sCodBarr As New String(String.Empty)
            Dim sTabela As New String(String.Empty)
            Dim sProduto As New String(String.Empty)

            Dim bAtivo As Boolean = False

            ' The DBF folder defaults to the current directory, and a debug.ini there overrides it
            ' with Geral/Path.
            sPath = CurDir()

            If File.Exists(CurDir() & "\debug.ini") Then
                Publicas.objINI.VarInis("Geral", "Path", sPath, CurDir() & "\debug.ini", "R")
            End If

            Publicas.objAUX.AjeitaPath(sPath, "\")

            ' Ultimo holds the letter of the last conversion step that was started. Produto holds
            ' the EAN of the last product batch that was committed.
            Publicas.objINI.VarInis("Cliente", "Ultimo", sTabela, CurDir() & "\cnvsql.ini", "R")
            Publicas.objINI.VarInis("Cliente", "Produto", sProduto, CurDir() & "\cnvsql.ini", "R")


            ' The product-code rewrite runs only when DBEANPR.DBF is present. Otherwise control
            ' goes straight to the conversion steps.
            If File.Exists(sPath & "\DBEANPR.DBF") Then
                ' Data Source names a folder, and the dBASE provider treats each DBF in it as a
                ' table. That is why the query below reads FROM DBEANPR.
                oCon.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sPath & "\;Extended Properties=dBASE IV;User ID=Admin;Password=;"
                oCon.Open()

                If oCon.State <> 0 Then

                    MostrarNatela("Alterando CÓdigo Dos Produto Da Tabela TB_ITENS_VENDAS", 0, 0)

                    ' The adapter is given the connection string rather than oCon, so it opens and
                    ' closes its own connection for the Fill.
                    Dim DtAdapter As New System.Data.OleDb.OleDbDataAdapter("SELECT * FROM DBEANPR", oCon.ConnectionString)

                    DtAdapter.Fill(dt)

                    If dt.Rows.Count > 0 Then
                        oComando.CommandText = String.Empty
                        For i As Integer = 0 To dt.Rows.Count - 1

                            Dim co As DataRow = dt.Rows(i)

                            ' The text counts from zero while the bar counts from one. With 100
                            ' rows, the first row shows "0 De 99" with bar value 1.
                            MostrarNatela("Verificando Código " & CStr(i) & " De " & CStr(dt.Rows.Count - 1), dt.Rows.Count, CInt(i + 1))

                            ' When a Produto checkpoint was saved, a row is taken only if its
                            ' trimmed EAN equals it exactly. Once sProduto is empty, rows are
                            ' taken when their trimmed EAN has at most 13 characters.
                            If sProduto.Trim <> String.Empty AndAlso sProduto = co("CD_EANPR").Trim Then

                                bAtivo = True

                            ElseIf sProduto.Trim = String.Empty AndAlso co("CD_EANPR").Trim.ToString.Length <= 13 Then

                                bAtivo = True

                            Else

                                bAtivo = False

                            End If

                            If bAtivo Then
                                ' Each taken row appends one UpdateProdutos statement, so oComando
                                ' builds up a multi-statement batch.
                                oComando.CommandText += StringConexao.UpdateProdutos(co("CD_PRD").Trim, co("CD_EANPR").Trim) & vbNewLine

                                ' A flush happens only when the current row is taken and i is a
                                ' nonzero multiple of 50. If rows 0 through 50 are all taken, the
                                ' first flush at i=50 sends 51 statements. If the row at a
                                ' multiple of 50 is skipped, the batch keeps growing until the
                                ' next taken multiple.
                                If i > 0 AndAlso i Mod 50 = 0 Then

                                    _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, False, True)
                                    oComando.CommandText = String.Empty
                                    ' After a flush, the committed EAN is saved as the Produto
                                    ' checkpoint. The local value is then cleared so that later
                                    ' rows fall back to the length rule.
                                    sProduto = co("CD_EANPR").Trim
                                    Publicas.objINI.VarInis("Cliente", "Produto", sProduto, CurDir() & "\cnvsql.ini", "W")
                                    sProduto = String.Empty
                                    MostrarNatela("Alterando Código Dos Produto Da Tabela TB_ITENS_VENDAS", dt.Rows.Count, CInt(i + 1))

                                End If

                            End If

                            co = Nothing

                        Next

                        ' Statements left over after the last multiple of 50 are sent here in one
                        ' final call.
                        If oComando.CommandText <> String.Empty Then
                            _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)
                        End If


                    End If

                End If

                If oCon.State <> 0 Then
                    oCon.Close()

                End If

                ' Produto is removed once the DBF pass ends without an exception, so the next pass
                ' starts unfiltered.
                Publicas.objINI.DelChave("Cliente", "Produto", CurDir() & "\cnvsql.ini")

            End If

            ' oComando is pointed back at the shared connection before the step procedures run.
            oComando.Connection = GenericCommand.GenericConnection

            ' Each block runs when sTabela is empty or equals its own letter. The block saves that
            ' letter as Ultimo before its work starts, then clears sTabela so every later block
            ' also runs. The order is V, P, I, N, L, T, F, A, B, C. For example, Ultimo "I" skips
            ' Vendas and Pagamento, then runs TB_ITENS through TB_FORMAS_PAGTO.
            If sTabela = String.Empty OrElse sTabela = "V" Then
                MostrarNatela("Convertendo Vendas", 0, 0)
                sTabela = "V"
                Publicas.objINI.VarInis("Cliente", "Ultimo", sTabela, CurDir() & "\cnvsql.ini", "W")
                sTabela = String.Empty
                Vendas()

            End If

            If sTabela = String.Empty OrElse sTabela = "P" Then
                MostrarNatela("Convertendo Pagamentos", 0, 0)
                sTabela = "P"
                Publicas.objINI.VarInis("Cliente", "Ultimo", sTabela, CurDir() & "\cnvsql.ini", "W")
                sTabela = String.Empty

                Pagamento()

            End If

            If sTabela = String.Empty OrElse sTabela = "I" Then
                MostrarNatela("Convertendo Itens", 0, 0)
                sTabela = "I"
                Publicas.objINI.VarInis("Cliente", "Ultimo", sTabela, CurDir() & "\cnvsql.ini", "W")
                sTabela = String.Empty

                TB_ITENS()

            End If

            If sTabela = String.Empty OrElse sTabela = "N" Then
                MostrarNatela("Convertendo Nota Produto", 0, 0)
                sTabela = "N"
                Publicas.objINI.VarInis("Cliente", "Ultimo", sTabela, CurDir() & "\cnvsql.ini", "W")
                sTabela = String.Empty

                TB_NOTA_PRODUTO()

            End If

            If sTabela = String.Empty OrElse sTabela = "L" Then
                MostrarNatela("Convertendo Transferencia", 0, 0)
                sTabela = "L"
                Publicas.objINI.VarInis("Cliente", "Ultimo", sTabela, CurDir() & "\cnvsql.ini", "W")
                sTabela = String.Empty
                TB_TRANSLOJA_PRODUTO()

            End If

            If sTabela = String.Empty OrElse sTabela = "T" Then
                MostrarNatela("Convertendo Titulos", 0, 0)
                sTabela = "T"
                Publicas.objINI.VarInis("Cliente", "Ultimo", sTabela, CurDir() & "\cnvsql.ini", "W")
                sTabela = String.Empty
                TB_TITULO()

            End If

            If sTabela = String.Empty OrElse sTabela = "F" Then
                MostrarNatela("Convertendo Financeiro", 0, 0)
                sTabela = "F"
                Publicas.objINI.VarInis("Cliente", "Ultimo", sTabela, CurDir() & "\cnvsql.ini", "W")
                sTabela = String.Empty
                TB_FINANCEIRO()

            End If

            If sTabela = String.Empty OrElse sTabela = "A" Then
                MostrarNatela("Convertendo Tb_Venda", 0, 0)
                sTabela = "A"
                Publicas.objINI.VarInis("Cliente", "Ultimo", sTabela, CurDir() & "\cnvsql.ini", "W")
                sTabela = String.Empty
                TB_VENDA()

            End If

            If sTabela = String.Empty OrElse sTabela = "B" Then
                MostrarNatela("Convertendo Tb_Itens_Venda", 0, 0)
                sTabela = "B"
                Publicas.objINI.VarInis("Cliente", "Ultimo", sTabela, CurDir() & "\cnvsql.ini", "W")
                sTabela = String.Empty
                TB_ITENS_VENDAS()

            End If

            If sTabela = String.Empty OrElse sTabela = "C" Then
                MostrarNatela("Convertendo Tb_Forma_Pagto", 0, 0)
                sTabela = "C"
                Publicas.objINI.VarInis("Cliente", "Ultimo", sTabela, CurDir() & "\cnvsql.ini", "W")
                sTabela = String.Empty
                TB_FORMAS_PAGTO()

            End If

            ' The Cliente section is deleted once the chain finishes, so the next run starts again
            ' at Vendas. This also happens when Ultimo held a letter that matches no block, in
            ' which case no step runs.
            Publicas.objINI.DelSecao("Cliente", CurDir() & "\cnvsql.ini")

        Catch ex As Threading.ThreadAbortException

        Catch ex As NullReferenceException

            ' A NullReferenceException or SqlException leaves cnvsql.ini as it is, and so does the
            ' thread abort caught above, which the runtime raises again after its empty catch.
            ' Ultimo and Produto therefore still point at the interrupted work for the next run.
            Throw ex

        Catch ex As SqlException

            Throw ex

        Catch ex As Exception

            ' Any other error deletes the resume markers before rethrowing, so the next run starts
            ' from the beginning.
            Publicas.objINI.DelSecao("Cliente", CurDir() & "\cnvsql.ini")

            Throw ex

        Finally
            ' The shared command is bound to GenericConnection again on every exit path.
            oComando.Connection = GenericCommand.GenericConnection
        End Try

    End Sub

    ''' <summary>
    ''' Unlike the other lookups, the code is upper-cased and trimmed for both the query and the
    ''' return value. A code that is not found, or a failed read, gives "A" instead of DBNull. For
    ''' example, " x " returns "X" when found and "A" when not. A blank code or a non-SQL error
    ''' still gives DBNull.
    ''' </summary>
    Private Function VerTpFor(ByVal sTpFor As String)

        Dim oCmd As New GenericCommand
        Dim dt As New DataTable

        Try

            If Trim(sTpFor) = String.Empty Then
                Return DBNull.Value
            End If

            oCmd.Connection = GenericCommand.GenericConnection
            oCmd.CommandText = CommandCnvsql.SelectTpfor

            With oCmd.Parameters
                .Clear()
                .AddWithValue("@CODTIPOFABRICANTE", sTpFor.ToUpper.Trim)
            End With

            If _sqlAdapter.GenericReadSql(dt, oCmd, "TPFOR", Nothing, True) Then
                If dt.Rows.Count > 0 Then
                    Return sTpFor.ToUpper.Trim
                Else
                    Return "A"
                End If
            Else
                Return "A"
            End If
        Catch ex As SqlException

            Throw ex

        Catch ex As Exception

            Return DBNull.Value

        End Try
    End Function

    ''' <summary>
    ''' sTrib receives the tax code and dTrib the rate, and both are reset on failure to DBNull and
    ''' Nothing. Nothing is 0 for a Decimal.
    ''' </summary>
    Private Function VerTrib(ByVal sCodtrib As String, ByVal sCodSecao As String, ByRef sTrib As Object,
                             ByRef dTrib As Decimal)

        Dim oCmd As New GenericCommand
        Dim dt As New DataTable

        Try

            If Trim(sCodtrib) = String.Empty Then
                sTrib = DBNull.Value
                dTrib = Nothing
                Return DBNull.Value
            End If

            oCmd.Connection = GenericCommand.GenericConnection
            oCmd.CommandText = StringConexao.SelectTrib

            ' sTrib starts as DBNull. When a section is given but is neither SS nor FF, DBNull is
            ' what gets bound in the query.
            sTrib = DBNull.Value

            ' With no section, a code accepted by TestNumero becomes "T" with rate Val/100, so
            ' "17" gives "T" and 0.17. Any other code is used as it is, with rate 0.
            If Trim(sCodSecao) = String.Empty Then

                If Publicas.objAUX.TestNumero(sCodtrib) Then

                    sTrib = "T"
                    dTrib = Val(sCodtrib) / 100

                Else

                    sTrib = sCodtrib
                    dTrib = Nothing

                End If

            Else

                ' When a section is given, dTrib is not assigned here and keeps the caller's value
                ' unless the lookup below fails.
                If Trim(sCodSecao) = "SS" Then
                    sTrib = "S"
                ElseIf Trim(sCodSecao) = "FF" Then
                    sTrib = "F"
                End If

            End If

            With oCmd.Parameters
                .Clear()
                .AddWithValue("@CODTRIBUTACAO", sTrib)
            End With

            ' Success returns sTrib as set above, so the same value comes back both as the result
            ' and through the ByRef parameter.
            If _sqlAdapter.GenericReadSql(dt, oCmd, "TRIB", Nothing, True) Then
                If dt.Rows.Count > 0 Then
                    Return sTrib
                Else
                    sTrib = DBNull.Value
                    dTrib = Nothing
                    Return DBNull.Value
                End If
            Else
                sTrib = DBNull.Value
                dTrib = Nothing
                Return DBNull.Value
            End If
        Catch ex As SqlException

            Throw ex

        Catch ex As Exception
            sTrib = DBNull.Value
            dTrib = Nothing
            Return DBNull.Value

        End Try

    End Function

    ''' <summary>
    ''' This uses the same pattern for a state code, bound and returned untrimmed.
    ''' </summary>
    Private Function VerUf(ByVal sUf As String)

        Dim oCmd As New GenericCommand
        Dim dt As New DataTable

        Try


            If Trim(sUf) = String.Empty Then
                Return DBNull.Value
            End If

            oCmd.Connection = GenericCommand.GenericConnection
            oCmd.CommandText = StringConexao.SelectUf

            With oCmd.Parameters
                .Clear()
                .AddWithValue("@UF", sUf)
            End With

            If _sqlAdapter.GenericReadSql(dt, oCmd, "UF", Nothing, True) Then
                If dt.Rows.Count > 0 Then
                    Return sUf
                Else
                    Return DBNull.Value
                End If
            Else
                Return DBNull.Value
            End If
        Catch ex As SqlException

            Throw ex

        Catch ex As Exception

            Return DBNull.Value

        End Try
    End Function

    ''' <summary>
    ''' This uses the same pattern for a product group code.
    ''' </summary>
    Private Function VerUncp(ByVal sUncp As String)

        Dim oCmd As New GenericCommand
        Dim dt As New DataTable

        Try


            If Trim(sUncp) = String.Empty Then
                Return DBNull.Value
            End If

            oCmd.Connection = GenericCommand.GenericConnection
            oCmd.CommandText = StringConexao.SelectUncp

            With oCmd.Parameters
                .Clear()
                .AddWithValue("@CODGRUPOPRODUTO", sUncp)
            End With

            If _sqlAdapter.GenericReadSql(dt, oCmd, "UNCP", Nothing, True) Then
                If dt.Rows.Count > 0 Then
                    Return sUncp
                Else
                    Return DBNull.Value
                End If
            Else
                Return DBNull.Value
            End If


        Catch ex As SqlException

            Throw ex

        Catch ex As Exception

            Return DBNull.Value

        End Try
    End Function

    ''' <summary>
    ''' This uses the same pattern for a unit code, checked with CommandCnvsql.SelectUnva.
    ''' </summary>
    Private Function VerUnva(ByVal sUnva As String)

        Dim oCmd As New GenericCommand
        Dim dt As New DataTable

        Try


            If Trim(sUnva) = String.Empty Then
                Return DBNull.Value
            End If

            oCmd.Connection = GenericCommand.GenericConnection
            oCmd.CommandText = CommandCnvsql.SelectUnva

            With oCmd.Parameters
                .Clear()
                .AddWithValue("@CODUNIDADE", sUnva)
            End With

            If _sqlAdapter.GenericReadSql(dt, oCmd, "UNVA", Nothing, True) Then
                If dt.Rows.Count > 0 Then
                    Return sUnva
                Else
                    Return DBNull.Value
                End If
            Else
                Return DBNull.Value
            End If


        Catch ex As SqlException

            Throw ex

        Catch ex As Exception

            Return DBNull.Value

        End Try
    End Function

#End Region


End Class
