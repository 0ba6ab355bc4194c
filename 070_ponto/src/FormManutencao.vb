' Edits one user's time-clock record for one date: four entry/exit time pairs and a reason, stored
' per store, date and user. The user is found first by pressing Enter in UsuarioTextBox, which
' queries users and lets one row be picked into _drUsuario. Enter on the date then looks up an
' existing record, loads it and sets _bNovo False, or asks whether to include one and sets _bNovo
' True. F12 checks the reason and calls Inserir or Atualizar according to _bNovo, clearing the
' screen on success. F9 closes the form, and every query shares _oComando, whose connection is
' assigned in Form1_Load.
Imports Almevik
Imports Auxiliares
Imports Conexao
Imports Conexao.ADOSeven

Public Class FormManutencao
    ''' <summary>
    ''' Shows the user query result as a list and returns the row the operator picks, or Nothing.
    ''' </summary>
    Private _oBrowser As New FormbrowsePrd
    ''' <summary>
    ''' Shared command: each lookup, insert or update overwrites CommandText before executing, and
    ''' the connection comes from Form1_Load.
    ''' </summary>
    Private _oComando As New GenericCommand
    ''' <summary>
    ''' Runs reads into DataTables and non-queries through _oComando, returning whether they
    ''' succeeded.
    ''' </summary>
    Private _oAdo As New ADOSeven.GenericSql
    ''' <summary>
    ''' Converts the typed date with CToS before it is passed to the ClassComando builders for
    ''' select, insert and update.
    ''' </summary>
    Private _oData As New Auxiliares.Data
    Public _sUser As New String(String.Empty)
    Public _sNome As New String(String.Empty)
    ''' <summary>
    ''' Row of the chosen user. Its COD_USUARIO_SISTEMA keys every record query. It is Nothing until
    ''' a user is picked, and LimpaTela and each new user search reset it.
    ''' </summary>
    Private _drUsuario As DataRow = Nothing
    ''' <summary>
    ''' Set when Enter is pressed on the date: True only when no record exists and the operator
    ''' agrees to include one. F12 reads it to choose Inserir or Atualizar.
    ''' </summary>
    Private _bNovo As Boolean = False


    ''' <summary>
    ''' Captura o click do botão F9
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try

            ' The button is disabled while the action runs, so a second trigger does nothing until
            ' it finishes. The F9 key and Enter on the button also come through here.
            If F9Button.Enabled Then
                F9Button.Enabled = False

                Sair()

                F9Button.Enabled = True

            End If
        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "ErroF9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
        End Try
    End Sub

    Private Sub f12Button_Click(sender As Object, e As EventArgs) Handles f12Button.Click
        Dim bGravado As Boolean = False
        Dim sMsg As New String(String.Empty)

        Try

            ' Same reentry guard as F9. The F12 key from the form and Enter on the button call
            ' this handler directly, so they respect it too.
            If f12Button.Enabled Then

                f12Button.Enabled = False
                ' Only the reason is checked here. On failure sMsg carries the text to show and
                ' focus goes to the date field.
                If ValidaCampo(sMsg) Then
                    If _bNovo Then
                        bGravado = Inserir()
                        ' sMsg is overwritten whatever the outcome, but it is shown only when
                        ' bGravado is False.
                        sMsg = "Não Foi Possível Inserir Registro !"
                    Else
                        bGravado = Atualizar()
                        sMsg = "Não Foi Possível Atualizar Registro !"
                    End If


                    If bGravado Then
                        ' After a save everything is cleared, including the chosen user, so the
                        ' next record starts again from user selection.
                        LimpaTela()
                    Else
                        MessageBox.Show(Me, sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                Else
                    MessageBox.Show(Me, sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    DataMaskedTextBox.Select()
                    DataMaskedTextBox.SelectAll()
                End If
                ' Skipped when an exception escapes. In that case the Catch below re-enables the
                ' button instead.
                f12Button.Enabled = True
            End If
        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "ErroF12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            f12Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Updates the existing record for the chosen store, date and user. It returns False when no
    ''' user is selected or the execution fails, and the caller then shows its own failure message.
    ''' </summary>
    Private Function Atualizar() As Boolean
        Dim sEntrada_1 As New String(String.Empty)
        Dim sSaida_1 As New String(String.Empty)
        Dim sEntrada_2 As New String(String.Empty)
        Dim sSaida_2 As New String(String.Empty)
        Dim sEntrada_3 As New String(String.Empty)
        Dim sSaida_3 As New String(String.Empty)
        Dim sEntrada_4 As New String(String.Empty)
        Dim sSaida_4 As New String(String.Empty)
        Dim sDsc_Motivo As New String(String.Empty)

        Try
            Atualizar = False

            ' Fills the nine locals from the screen. Blank time fields and a blank reason become
            ' the literal text NULL.
            VerificaCampos(sEntrada_1, sSaida_1, sEntrada_2, sSaida_2, sEntrada_3, sSaida_3, sEntrada_4, sSaida_4, sDsc_Motivo)

            If _drUsuario IsNot Nothing Then
                ' The record is identified by ProPublicas.sCodLoja, the converted date and the
                ' user code, followed by the four time pairs and the reason.
                _oComando.CommandText = ClassComando.Update(ProPublicas.sCodLoja, _oData.CToS(DataMaskedTextBox.Text), CStr(_drUsuario("COD_USUARIO_SISTEMA")), sEntrada_1, sSaida_1, sEntrada_2, sSaida_2, sEntrada_3, sSaida_3, sEntrada_4, sSaida_4, sDsc_Motivo)

                Atualizar = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
            Else
                MessageBox.Show(Me, "Selecione um Usuário!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If


        Catch ex As Exception
            ' Wrapped with an identifying prefix. f12Button_Click catches it and shows the
            ' combined message.
            Throw New Exception("Erro Atualizar" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Copies the nine columns of the found record into the fields. ToString turns a DBNull column
    ''' into an empty string, so a missing time shows as an empty mask. A Nothing row leaves the
    ''' screen unchanged.
    ''' </summary>
    Private Sub CarregaTela(ByVal drPonto As DataRow)
        Try
            If drPonto IsNot Nothing Then
                With drPonto
                    EntradaMaskedTextBox.Text = .Item("HRA_ENTRADA_1").ToString
                    SaidaMaskedTextBox.Text = .Item("HRA_SAIDA_1").ToString
                    Entrada2MaskedTextBox.Text = .Item("HRA_ENTRADA_2").ToString
                    Saida2MaskedTextBox.Text = .Item("HRA_SAIDA_2").ToString
                    Entrada3MaskedTextBox.Text = .Item("HRA_ENTRADA_3").ToString
                    Saida3MaskedTextBox.Text = .Item("HRA_SAIDA_3").ToString
                    Entrada4MaskedTextBox.Text = .Item("HRA_ENTRADA_4").ToString
                    Saida4MaskedTextBox.Text = .Item("HRA_SAIDA_4").ToString
                    MotivoTextBox.Text = .Item("DSC_MOTIVO").ToString
                End With
            End If

        Catch ex As Exception
            Throw New Exception("Erro CarregaTela" & vbNewLine & ex.Message)
        End Try
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Binds the shared command to the common connection once on load. Every later query
            ' and save depends on it.
            _oComando.Connection = GenericCommand.GenericConnection
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, " Form1_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    ''' <summary>
    ''' Mirror of Atualizar that builds an insert command from the same key and values. It is used
    ''' when _bNovo is True.
    ''' </summary>
    Private Function Inserir() As Boolean
        Dim sEntrada_1 As New String(String.Empty)
        Dim sSaida_1 As New String(String.Empty)
        Dim sEntrada_2 As New String(String.Empty)
        Dim sSaida_2 As New String(String.Empty)
        Dim sEntrada_3 As New String(String.Empty)
        Dim sSaida_3 As New String(String.Empty)
        Dim sEntrada_4 As New String(String.Empty)
        Dim sSaida_4 As New String(String.Empty)
        Dim sDsc_Motivo As New String(String.Empty)

        Try
            Inserir = False

            VerificaCampos(sEntrada_1, sSaida_1, sEntrada_2, sSaida_2, sEntrada_3, sSaida_3, sEntrada_4, sSaida_4, sDsc_Motivo)

            If _drUsuario IsNot Nothing Then
                _oComando.CommandText = ClassComando.Inserir(ProPublicas.sCodLoja, _oData.CToS(DataMaskedTextBox.Text), CStr(_drUsuario("COD_USUARIO_SISTEMA")), sEntrada_1, sSaida_1, sEntrada_2, sSaida_2, sEntrada_3, sSaida_3, sEntrada_4, sSaida_4, sDsc_Motivo)

                Inserir = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
            Else
                MessageBox.Show(Me, "Selecione um Usuário!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Inserir = False
            End If

        Catch ex As Exception
            Throw New Exception("Erro Inserir" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Resets the chosen user, date, times and reason. _bNovo is left as it is, but with _drUsuario
    ''' Nothing any save is refused until a user is chosen again.
    ''' </summary>
    Private Sub LimpaTela()
        Try
            _drUsuario = Nothing

            UsuarioTextBox.Text = String.Empty

            DataMaskedTextBox.Clear()

            EntradaMaskedTextBox.Clear()
            SaidaMaskedTextBox.Clear()
            Entrada2MaskedTextBox.Clear()
            Saida2MaskedTextBox.Clear()
            Entrada3MaskedTextBox.Clear()
            Saida3MaskedTextBox.Clear()
            Entrada4MaskedTextBox.Clear()
            Saida4MaskedTextBox.Clear()

            MotivoTextBox.Text = String.Empty


        Catch ex As Exception
            Throw New Exception("Erro LimpaTela" & vbNewLine & ex.Message)
        End Try
    End Sub

    Private Sub Sair()
        Try

            Me.Close()

        Catch ex As Exception
            Throw New Exception("Erro Sair" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the reason has non-blank text. A reason of spaces alone is rejected
    ''' and sMsg is set.
    ''' </summary>
    Private Function ValidaCampo(ByRef sMsg As String) As Boolean
        Try
            ValidaCampo = False
            If MotivoTextBox.Text.Trim <> String.Empty Then
                ValidaCampo = True
            Else
                sMsg = "Campo Motivo Inválida !"
            End If

        Catch ex As Exception

            Throw New Exception("Erro ValidaCampo" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Converts each screen field into the text passed to the command builders. The results are
    ''' returned through the ByRef parameters, in entry/exit order 1 to 4, then the reason.
    ''' </summary>
    Private Sub VerificaCampos(ByRef sEntrada1 As String, ByRef sSaida1 As String, ByRef sEntrada2 As String, ByRef sSaida2 As String, ByRef sEntrada3 As String, ByRef sSaida3 As String, ByRef sEntrada4 As String, ByRef sSaida4 As String, ByRef sDscMotivo As String)
        Try
            ' Removing ':' before trimming makes a mask that shows only its separator, such as "
            ' :  ", count as empty, so NULL is sent. A filled time such as "08:30" is passed with
            ' its colon.
            If EntradaMaskedTextBox.Text.Replace(":", "").Trim <> String.Empty Then
                sEntrada1 = EntradaMaskedTextBox.Text
            Else
                sEntrada1 = "NULL"
            End If

            If SaidaMaskedTextBox.Text.Replace(":", "").Trim <> String.Empty Then
                sSaida1 = SaidaMaskedTextBox.Text
            Else
                sSaida1 = "NULL"
            End If

            If Entrada2MaskedTextBox.Text.Replace(":", "").Trim <> String.Empty Then
                sEntrada2 = Entrada2MaskedTextBox.Text
            Else
                sEntrada2 = "NULL"
            End If

            If Saida2MaskedTextBox.Text.Replace(":", "").Trim <> String.Empty Then
                sSaida2 = Saida2MaskedTextBox.Text
            Else
                sSaida2 = "NULL"
            End If

            If Entrada3MaskedTextBox.Text.Replace(":", "").Trim <> String.Empty Then
                sEntrada3 = Entrada3MaskedTextBox.Text
            Else
                sEntrada3 = "NULL"
            End If

            If Saida3MaskedTextBox.Text.Replace(":", "").Trim <> String.Empty Then
                sSaida3 = Saida3MaskedTextBox.Text
            Else
                sSaida3 = "NULL"
            End If

            If Entrada4MaskedTextBox.Text.Replace(":", "").Trim <> String.Empty Then
                sEntrada4 = Entrada4MaskedTextBox.Text
            Else
                sEntrada4 = "NULL"
            End If

            If Saida4MaskedTextBox.Text.Replace(":", "").Trim <> String.Empty Then
                sSaida4 = Saida4MaskedTextBox.Text
            Else
                sSaida4 = "NULL"
            End If

            ' The reason is trimmed before being passed, unlike the time fields, which keep their
            ' masked text as typed.
            If MotivoTextBox.Text.Trim <> String.Empty Then
                sDscMotivo = MotivoTextBox.Text.Trim
            Else
                sDscMotivo = "NULL"
            End If

        Catch ex As Exception

            Throw New Exception("Erro Inserir" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus through Entrada 1, Saída 1 and on to Saída 4, then to the reason, the user
    ''' and the date. Enter on the user runs the user search, Enter on the date runs the record
    ''' lookup, and Enter on a button runs its action.
    ''' </summary>
    Private Sub Campos_KeyDown(sender As Object, e As KeyEventArgs) Handles DataMaskedTextBox.KeyDown, EntradaMaskedTextBox.KeyDown, MotivoTextBox.KeyDown, SaidaMaskedTextBox.KeyDown, UsuarioTextBox.KeyDown, F9Button.KeyDown, Saida2MaskedTextBox.KeyDown, f12Button.KeyDown, Entrada2MaskedTextBox.KeyDown, Saida3MaskedTextBox.KeyDown, Entrada3MaskedTextBox.KeyDown, Saida4MaskedTextBox.KeyDown, Entrada4MaskedTextBox.KeyDown
        Dim dt As New DataTable
        Dim dtPonto As New DataTable
        Try
            If e.KeyValue = Keys.Enter Then
                ' Late-bound lookup of the control's Name, so the cases must match the designer
                ' names exactly, including the lowercase f12Button.
                Select Case sender.name
                    Case "DataMaskedTextBox"
                        ' Removing '/' treats a date mask that shows only its separators as empty.
                        If DataMaskedTextBox.Text.Replace("/", "").Trim = String.Empty Then
                            MessageBox.Show(Me, "Selecione Uma Data!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            DataMaskedTextBox.Select()
                            DataMaskedTextBox.SelectAll()
                        Else

                            ' The record lookup needs the user code, so a user must be chosen
                            ' before the date.
                            If _drUsuario IsNot Nothing Then
                                _oComando.CommandText = ClassComando.SelectPonto(ProPublicas.sCodLoja, _oData.CToS(DataMaskedTextBox.Text), CStr(_drUsuario("COD_USUARIO_SISTEMA")))
                                dtPonto = New DataTable
                                ' Only the first returned row is loaded. When the read fails or
                                ' returns no rows, the operator is asked whether to create a
                                ' record.
                                If _oAdo.GenericReadSql(dtPonto, _oComando, "Ponto", Nothing, True) AndAlso dtPonto.Rows.Count > 0 Then
                                    _bNovo = False
                                    CarregaTela(dtPonto.Rows(0))

                                    EntradaMaskedTextBox.Select()
                                    EntradaMaskedTextBox.SelectAll()
                                Else
                                    If MessageBox.Show(Me, "Não Existe Registro de Ponto! Deseja Incluir?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                                        _bNovo = True
                                        EntradaMaskedTextBox.Select()
                                        EntradaMaskedTextBox.SelectAll()
                                    Else
                                        ' Declining leaves _bNovo False and returns focus to the
                                        ' date, so another date can be tried.
                                        _bNovo = False
                                        DataMaskedTextBox.Select()
                                        DataMaskedTextBox.SelectAll()
                                    End If

                                End If
                            Else
                                MessageBox.Show(Me, "Digite Um Usuário!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                UsuarioTextBox.Select()
                                UsuarioTextBox.SelectAll()
                            End If

                        End If

                    Case "EntradaMaskedTextBox"
                        SaidaMaskedTextBox.Select()
                        SaidaMaskedTextBox.SelectAll()
                    Case "Entrada2MaskedTextBox"
                        Saida2MaskedTextBox.Select()
                        Saida2MaskedTextBox.SelectAll()
                    Case "Entrada3MaskedTextBox"
                        Saida3MaskedTextBox.Select()
                        Saida3MaskedTextBox.SelectAll()
                    Case "Entrada4MaskedTextBox"
                        Saida4MaskedTextBox.Select()
                        Saida4MaskedTextBox.SelectAll()
                    Case "F9Button"
                        F9Button_Click(sender, New EventArgs)
                    Case "f12Button"
                        f12Button_Click(sender, New EventArgs)
                    Case "MotivoTextBox"
                        UsuarioTextBox.Select()
                        UsuarioTextBox.SelectAll()
                    Case "SaidaMaskedTextBox"
                        Entrada2MaskedTextBox.Select()
                        Entrada2MaskedTextBox.SelectAll()
                    Case "Saida2MaskedTextBox"
                        Entrada3MaskedTextBox.Select()
                        Entrada3MaskedTextBox.SelectAll()
                    Case "Saida3MaskedTextBox"
                        Entrada4MaskedTextBox.Select()
                        Entrada4MaskedTextBox.SelectAll()
                    Case "Saida4MaskedTextBox"
                        MotivoTextBox.Select()
                        MotivoTextBox.SelectAll()
                    Case "UsuarioTextBox"
                        If UsuarioTextBox.Text.Trim = String.Empty Then
                            MessageBox.Show(Me, "Digite Um Usuário!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            UsuarioTextBox.Select()
                            UsuarioTextBox.SelectAll()
                        Else
                            ' Cleared before searching, so a failed search or a cancelled browser
                            ' leaves no user selected.
                            _drUsuario = Nothing
                            ' The search uses the text as typed, so after a selection it is the
                            ' "code - description" text written below.
                            _oComando.CommandText = ClassComando.SelectUsuario(UsuarioTextBox.Text, "A")
                            If _oAdo.GenericReadSql(dt, _oComando, "Usuario", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                                ' The browser returns the picked row, or Nothing when the operator
                                ' picks none, which leaves the field text untouched.
                                _drUsuario = _oBrowser.BrowseTable(dt, "Usuários", "U1", False, False, False, True, True, False, False)
                                If _drUsuario IsNot Nothing Then
                                    ' Replaces the typed text with the code and description joined
                                    ' by " - ", then moves on to the date.
                                    UsuarioTextBox.Text = _drUsuario("COD_USUARIO_SISTEMA") & " - " & _drUsuario("DSC_USUARIO_SISTEMA")

                                    DataMaskedTextBox.Select()
                                    DataMaskedTextBox.SelectAll()
                                End If
                            End If
                        End If
                End Select


            End If
        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Campos_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    ''' <summary>
    ''' F9 and F12 pressed anywhere the form receives them call the button handlers directly, where
    ''' the Enabled guards still apply.
    ''' </summary>
    Private Sub FormManutencao_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F9
                    F9Button_Click(sender, New EventArgs)
                Case Keys.F12
                    f12Button_Click(sender, New EventArgs)
            End Select

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "FormManutencao_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    ''' <summary>
    ''' Letters typed are turned to upper case before reaching the control, for example 'a' becomes
    ''' 'A'. Digits and separators pass through unchanged.
    ''' </summary>
    Private Sub FormManutencao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            If Char.IsLetter(e.KeyChar) Then
                e.KeyChar = Char.ToUpper(e.KeyChar)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "FormManutencao_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
