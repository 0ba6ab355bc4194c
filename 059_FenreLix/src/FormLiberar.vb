''' <summary>
''' Lets the operator release cash registers of the current store, either every one or only the one
''' whose user code is typed in the text box. F12 or its button sets registers in state 'U' back to
''' 'A' and clears the matching users' login fields, logs the result, and shows a message. F9 or its
''' button closes the form. The shared connection is attached to the command in Load, which must run
''' before any release.
''' </summary>
Public Class FormLiberar

    Private _oMsg As New Auxiliares.FrmShowAlert
    Private _oComando As New Conexao.GenericCommand
    Private _oAdo As New Conexao.ADOSeven.GenericSql
    Private _oData As New Auxiliares.Data

    Private Sub f9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles f9Button.Click
        Try
            ' The guard skips a second run while one is in progress, because KeyDown calls this
            ' handler directly even when the button is disabled.
            If Me.f9Button.Enabled Then
                Me.f9Button.Enabled = False
                Sair()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.f9Button.Enabled = True
        End Try
    End Sub

    Private Sub F12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F12Button.Click
        ' Starts empty. It holds the trimmed user code first, and later the result message shown
        ' to the operator.
        Dim sMsg As String = New String(String.Empty.ToCharArray)

        Try
            If Me.F12Button.Enabled Then
                Me.F12Button.Enabled = False

                ' A new alert is built on every run because the Finally block closes the previous
                ' one.
                Me._oMsg = New Auxiliares.FrmShowAlert

                If Me.UsuarioTextBox.Text.Trim <> String.Empty Then
                    sMsg = Me.UsuarioTextBox.Text.Trim
                    Me._oMsg.lblMSG.Text = "Liberando Caixa " & sMsg
                Else
                    Me._oMsg.lblMSG.Text = "Liberando Caixas"
                End If

                ' The explicit refreshes paint the alert before the SQL call blocks the UI thread.
                Me._oMsg.Show(Me)
                Me._oMsg.Refresh()
                Me._oMsg.lblMSG.Refresh()

                Me._oComando.CommandText = " UPDATE TB_DADOS_CAIXA SET " & vbNewLine &
                                           " STS_CAIXA = 'A' " & vbNewLine &
                                           " WHERE " & vbNewLine &
                                           " COD_LOJA = '" & Almevik.ProPublicas.sCodLoja & "' AND " & vbNewLine &
                                           " STS_CAIXA = 'U' " & vbNewLine

                ' Quotes are doubled so that a code such as O'Neil becomes O''Neil inside the SQL
                ' literal.
                If sMsg <> String.Empty Then Me._oComando.CommandText &= " AND COD_USUARIO_SISTEMA = '" & sMsg.Replace("'", "''") & "'" & vbNewLine

                ' Both statements go in one command text. With no user typed, this one clears the
                ' login of the system users logged into this store.
                Me._oComando.CommandText &= " UPDATE TB_USUARIO_SISTEMA SET " & vbNewLine &
                                               " ID_MODULO_LOGADO = NULL," & vbNewLine &
                                               " COD_LOJA_LOGADO = NULL "

                ' Exactly one of these two WHERE clauses is appended, depending on whether a user
                ' code was typed.
                If sMsg <> String.Empty Then Me._oComando.CommandText &= " WHERE COD_USUARIO_SISTEMA = '" & sMsg.Replace("'", "''") & "'" & vbNewLine
                If sMsg = String.Empty Then Me._oComando.CommandText &= " WHERE COD_LOJA_LOGADO = @CODLOJA" & vbNewLine
                ' The command object is reused across clicks, so old parameters are cleared.
                ' @CODLOJA is added even when only the typed-user clause is used.
                Me._oComando.Parameters.Clear()
                Me._oComando.Parameters.AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja)

                ' Only a True result takes the success path. Any other result leads to the failure
                ' message.
                If Me._oAdo.GenericExecSqlNonQuery(Me._oComando, False, False, True, True) Then

                    If sMsg = String.Empty Then
                        sMsg = "Caixas Liberado"
                    Else
                        sMsg = "Caixa " & sMsg & " Liberado"
                    End If

                    ' The untrimmed text box value is logged, so it must be read here before the
                    ' box is cleared. The date comes from the company row's billing date.
                    Conexao.Util.Registra_Ocor(sMsg, Me._oData.DToS(CDate(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO"))), Almevik.ProPublicas.sCodLoja, "Q", Me.UsuarioTextBox.Text, Almevik.ProPublicas.sUser, Nothing)

                    Me.UsuarioTextBox.Text = String.Empty
                Else
                    If sMsg = String.Empty Then
                        sMsg = "Não Foi Possível Liberar Caixas."
                    Else
                        sMsg = "Não Foi Possível Liberar o Caixa " & sMsg & "."
                    End If

                End If

                ' Success and failure messages are shown the same way, both with the information
                ' icon.
                MessageBox.Show(Me, sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.UsuarioTextBox.Select()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.F12Button.Enabled = True
            ' The alert is closed even if the update or the logging throws.
            Auxiliares.Auxiliar.FechaShow(Me._oMsg)
        End Try
    End Sub

    Private Sub FormLiberar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Without this assignment the F12 command would have no connection to run on.
            Me._oComando.Connection = Conexao.GenericCommand.GenericConnection
            Me.UsuarioTextBox.Select()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormLiberar_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Sair()
        Try
            ' Closing here is the only action behind F9.
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormLiberar_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Windows.Forms.Keys.F9 '120
                    Call f9Button_Click(sender, New System.EventArgs)
                Case Windows.Forms.Keys.F12 '123
                    Call F12Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormLiberar_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
