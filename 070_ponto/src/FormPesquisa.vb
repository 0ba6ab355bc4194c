''' <summary>
''' Lets the operator pick which system user a report covers, then closes so the caller can read the
''' public fields it filled. Enter with a typed name queries users filtered by the Ativo radio,
''' lists the matches in a browse grid and stores the chosen code in _sUser. An empty name, once
''' confirmed, closes with _sUser empty to mean all users. F9 closes with _bF9 set, and Load must
''' attach the shared connection before any query runs.
''' </summary>
Public Class FormPesquisa

#Region "Declarações"

    Dim _oComando As Conexao.GenericCommand = New Conexao.GenericCommand
    Dim _oAdo As Conexao.ADOSeven.GenericSql = New Conexao.ADOSeven.GenericSql
    Dim _oBrowser As Almevik.FormbrowsePrd = New Almevik.FormbrowsePrd
    Dim _oMsg As Auxiliares.FrmShowAlert = New Auxiliares.FrmShowAlert
    ''' <summary>
    ''' Filled only when a row is picked in the browse grid; it stays empty for the all-users, F9
    ''' and plain-close paths.
    ''' </summary>
    Public _sUser As String = String.Empty
    Public _sNome As String = String.Empty
    Public _bF9 As Boolean = False

#End Region

#Region "Botões"

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click

        Try

            If F9Button.Enabled Then

                ' Disabling first stops a second click from re-entering during the close; the
                ' catch restores it if Sair throws.
                F9Button.Enabled = False

                _bF9 = True

                Sair()

                F9Button.Enabled = True

            End If

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro F9Buttton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True

        End Try

    End Sub

#End Region

#Region "Funções"

    Private Sub FormPesquisa_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            ' Every later query through _oComando needs this connection; a failure here is only
            ' shown, and the form stays open without one.
            _oComando.Connection = Conexao.GenericCommand.GenericConnection

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro Form_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    Public Sub Sair()

        Try

            Me.Close()

        Catch ex As Exception

            Throw New Exception("Erro Sair" & vbNewLine & ex.Message)

        End Try

    End Sub

    Private Sub FormPesquisa_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Dim bTodos As Boolean = False
        Dim sSituacao As String = String.Empty
        Dim _Dt As DataTable = New DataTable
        Dim _oDr As DataRow = Nothing

        Try

            Select Case e.KeyCode
                Case Keys.Enter

                    If UsuarioTextBox.Text.Trim = String.Empty Then

                        ' The default button is No, so a stray Enter on an empty box cancels
                        ' instead of reporting on everyone.
                        If MessageBox.Show(Me, "Relatório de Todos os Usuários?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then

                            Exit Sub

                        Else

                            bTodos = True

                        End If

                    End If

                    If Not bTodos Then

                        ' A checked Ativo sends "A" to the query, and any other state sends "E".
                        If AtivoRadioButton.Checked Then

                            sSituacao = "A"

                        Else

                            sSituacao = "E"

                        End If

                        _oComando.CommandText = ClassComando.SelectUsuario(UsuarioTextBox.Text, sSituacao)

                        If _oAdo.GenericReadSql(_Dt, _oComando, "Usuario", Nothing, True) Then

                            If _Dt.Rows.Count > 0 Then

                                ' A Nothing result means the grid closed without a choice, so
                                ' focus returns to the box for another try.
                                _oDr = _oBrowser.BrowseTable(_Dt, "Usuários", "U1", False, False, False, True, True, False, False)

                                If Not _oDr Is Nothing Then

                                    _sUser = _oDr.Item("COD_USUARIO_SISTEMA").ToString

                                    Sair()

                                Else

                                    UsuarioTextBox.Select()
                                    UsuarioTextBox.SelectAll()

                                End If

                            Else

                                MessageBox.Show(Me, "Usuário Não Localizado!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                UsuarioTextBox.Select()
                                UsuarioTextBox.SelectAll()

                            End If

                        End If

                    Else

                        ' Closing with _sUser still empty tells the caller to include all users.
                        Sair()

                    End If

            End Select

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro FormPesquisa_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

#End Region

End Class
