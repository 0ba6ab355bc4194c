' Handles keyboard input and fiscal record inserts for the product form. The discount-value box
' filters keystrokes through FormatVal.Valor and moves focus on Enter, while the entry box accepts
' only control keys, X and slash. The Cofins, Pis and Mva insert helpers each load SQL into a
' caller-supplied GenericCommand and run it through _oAdo, so one command can be reused across
' several inserts. ConectarRemoto and DesconectaRemoto open and close a SqlConnection built from
' the drEmpresa row's address, database, user and password columns, with bVazio reporting when
' those columns are not filled.
Imports Conexao
Imports Conexao.ADOSeven
Imports Almevik
Imports Almevik.StringConexao
Imports Auxiliares
Imports Auxiliares.Publicas

Partial Public Class FormPro001
    Inherits System.Windows.Forms.Form

    Private Sub ValorDescontoTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ValorDescontoTextBox.KeyPress

        Try

            ' FormatVal.Valor receives the key event, the current text, 5 and the value decimal
            ' places from ProPublicas.iCasasVlr, and decides whether the key is accepted; any
            ' failure is shown in a message box instead of propagating.
            FormatVal.Valor(e, ValorDescontoTextBox.Text, 5, ProPublicas.iCasasVlr)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ValorDescontoTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    Private Sub ValorDescontoTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ValorDescontoTextBox.KeyDown

        Try

            Select Case e.KeyValue

                Case Keys.Enter
                    ' Enter moves focus forward, preferring ValidoTEditData and falling back to
                    ' MaximoTextBox; if neither is enabled, focus stays in this box.
                    If ValidoTEditData.Enabled Then
                        ValidoTEditData.Select()
                    Else
                        If MaximoTextBox.Enabled Then MaximoTextBox.Select()
                    End If

                    ' Suppressing the key keeps Enter from being processed any further by the text
                    ' box.
                    e.SuppressKeyPress = True
                    Exit Sub
                Case Keys.Delete
                    ' Delete raises no KeyPress event in Windows Forms, so the DEL control
                    ' character is sent to the KeyPress handler to run the same formatting rules.
                    ValorDescontoTextBox_KeyPress(sender, New KeyPressEventArgs(ChrW(127)))
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ValorDescontoTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    Private Function CadastraCofins(ByVal sCodCofins As String, ByVal sFlgCofins As String, ByVal dPer As Decimal, ByRef oComando As GenericCommand) As Boolean

        Try

            oComando.CommandText = CommandProduto.CadastraCofins(sCodCofins, sFlgCofins, dPer)

            ' The SQL comes fully built from CommandProduto.CadastraCofins; only CommandText is
            ' set here, and the parameter collection of oComando is not touched.
            Return _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True)

        Catch ex As Exception
            ' The error is rethrown as a plain Exception whose message starts with the method
            ' name, so callers see which insert failed.
            Throw New Exception("CadastraCofins -" & vbCrLf & ex.Message)
        End Try

    End Function

    Private Function CadastraMva(ByVal sCodMva As String, ByVal sDscMva As String, _
                                 ByVal dPerEst As Decimal, ByVal dPerInt As Decimal, _
                                 ByVal sCodLoja As String, ByRef oComando As GenericCommand) As Boolean

        Try

            With oComando.Parameters
                ' Clearing first matters because oComando belongs to the caller, and parameters
                ' from a previous statement would otherwise go out with this insert.
                .Clear()
                .AddWithValue("@CODMVA", sCodMva)
                .AddWithValue("@DSCMVA", sDscMva)
                .AddWithValue("@PERESTADUAL", dPerEst)
                .AddWithValue("@PERINTERESTADUAL", dPerInt)
                .AddWithValue("@CODLOJA", sCodLoja)
            End With

            oComando.CommandText = MvaInsert()

            Return _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True)

        Catch ex As Exception
            Throw New Exception("CadastraMva -" & ex.Message)
        End Try

    End Function

    Private Function CadastraPis(ByVal sCodPis As String, ByVal sFlgPis As String, ByVal dPer As Decimal, ByRef oComando As GenericCommand) As Boolean

        Try

            oComando.CommandText = CommandProduto.CadastraPis(sCodPis, sFlgPis, dPer)

            Return _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True)

        Catch ex As Exception
            Throw New Exception("CadastraPis -" & vbCrLf & ex.Message)
        End Try

    End Function

    Private Function ConectarRemoto(ByRef oConexao As System.Data.SqlClient.SqlConnection, ByRef bVazio As Boolean) As Boolean

        ConectarRemoto = False
        bVazio = False

        Try

            ' All four connection columns must be non-null and non-blank. Otherwise no connection
            ' is attempted, bVazio is set to True and the function returns False.
            If drEmpresa("NRO_IP") IsNot System.DBNull.Value AndAlso _
               drEmpresa("DSC_USUARIO") IsNot System.DBNull.Value AndAlso _
               drEmpresa("DSC_BANCO") IsNot System.DBNull.Value AndAlso _
               drEmpresa("PWD_BANCO") IsNot System.DBNull.Value AndAlso _
               drEmpresa("NRO_IP").ToString.Trim <> String.Empty AndAlso _
               drEmpresa("DSC_USUARIO").ToString.Trim <> String.Empty AndAlso _
               drEmpresa("DSC_BANCO").ToString.Trim <> String.Empty AndAlso _
               drEmpresa("PWD_BANCO").ToString.Trim <> String.Empty Then

                oConexao.ConnectionString = "Data Source=" & drEmpresa("NRO_IP") & "; " & _
                  "Initial Catalog=" & drEmpresa("DSC_BANCO") & ";" & "User Id=" & drEmpresa("DSC_USUARIO") & _
                  ";" & "Password=" & drEmpresa("PWD_BANCO") & ";"

                oConexao.Open()
                ' After Open, the state is compared against Connecting, so an opened connection
                ' yields True.
                Return (oConexao.State <> ConnectionState.Connecting)

            Else
                bVazio = True
            End If

        Catch ex As Exception
            Throw New Exception("ConectarRemoto - " & vbCrLf & ex.Message)
        End Try

    End Function

    Private Function DesconectaRemoto(ByRef oConexao As System.Data.SqlClient.SqlConnection) As Boolean

        Try

            If oConexao.State <> ConnectionState.Connecting Then
                oConexao.Close()
            End If

        Catch ex As Exception
            Throw New Exception("DesconectaRemoto-" & vbCrLf & ex.Message)
        End Try

    End Function

    Private Sub EntradaTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles EntradaTextBox.KeyPress

        Try

            ' Control keys such as Backspace, uppercase X and slash pass through; every other key
            ' is marked handled and never reaches the text box.
            If Char.IsControl(e.KeyChar) OrElse e.KeyChar = "X" OrElse e.KeyChar = "/" Then Exit Try

            e.Handled = True

        Catch ex As Exception

        End Try

    End Sub

End Class
