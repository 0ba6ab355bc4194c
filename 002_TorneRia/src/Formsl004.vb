''' <summary>
''' Runs a client search dialog. Three mutually exclusive radio buttons pick a mode, and Enter in
''' pesquisaTextBox runs oAuxApo.Conferencia, which receives dtTable, drdrpesquisar, the Formrelcli
''' filter fields and, when oRel is True, oDataRow. A successful lookup closes the form with bfecha
''' False. Closing with Escape, Alt+F4 or F9 leaves a code in sControle, which FormClosing turns
''' into bfecha True plus an extra Conferencia call. Once the form is shown, a timer calls WinTop000
''' with the window handle.
''' </summary>
Public Class Formsl004
    Private oPublica As New publica
    Private oAux As New Auxiliares.Auxiliar
    Public oRel As Boolean = False
    Public oDataRow As DataRow = Nothing
    Public drdrpesquisar As DataRow = Nothing
    Private objTabela As DataRow = Nothing
    ''' <summary>
    ''' Holds either "27" from Escape, or the decimal key values of recent key presses joined by the
    ''' form's KeyDown handler. FormClosing compares it against "27" and "18115".
    ''' </summary>
    Private sControle As String = String.Empty
    ''' <summary>
    ''' Counts the key values currently joined in sControle, so at most two presses are kept.
    ''' </summary>
    Private iCont As Integer = 0
    Private oAuxApo As New SFuncoes
    Public bfecha As Boolean = False

    ''' <summary>
    ''' Shared by every instance of the form. PreencheForm writes the client code here first and
    ''' then overwrites it with the client type.
    ''' </summary>
    Private Shared codClienteString As String = String.Empty

    Dim dtTable As New DataTable
    Dim oFuncao As New SFuncoes

    Public Shared ObjAlert As New Auxiliares.FrmShowAlert

    ''' <summary>
    ''' Each mode handler clears the other two buttons and sends focus back to the search box with
    ''' its text selected, so the next keystroke replaces the old query.
    ''' </summary>
    Private Sub CepRadioButton_mouseClick(sender As Object, e As MouseEventArgs) Handles CepRadioButton.MouseClick
        CepRadioButton.Checked = True
        PadraoRadioButton.Checked = False
        RuaRadioButton.Checked = False
        pesquisaTextBox.Focus()
        pesquisaTextBox.SelectAll()
    End Sub

    Private Sub CepRadioButton_KeyDown(sender As Object, e As KeyEventArgs) Handles CepRadioButton.KeyDown
        ' Enter (13) and Space (32) both select the CEP mode the same way a mouse click does.
        Select Case e.KeyValue
            Case 13
                CepRadioButton.Checked = True
                PadraoRadioButton.Checked = False
                RuaRadioButton.Checked = False
                pesquisaTextBox.Focus()
                pesquisaTextBox.SelectAll()
            Case 32
                CepRadioButton.Checked = True
                PadraoRadioButton.Checked = False
                RuaRadioButton.Checked = False
                pesquisaTextBox.Focus()
                pesquisaTextBox.SelectAll()
        End Select
    End Sub
    Public Sub FormSl004_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Dim obj As New System.EventArgs
        Select Case e.KeyValue
            Case Keys.Escape
                ' Assigning the Keys value to the string stores its number, "27", which
                ' FormClosing treats as a cancel.
                sControle = Keys.Escape
                Me.Close()
            Case Keys.F9
                F9Button_Click(F9Button, obj)
        End Select

        ' Builds a two-key code. For Alt then F4: Alt (18) with iCont 0 takes the last branch,
        ' giving iCont 1 and "18". F4 (115) then gives iCont 2 and "18115". A third key restarts
        ' the code with that key alone, and a repeated Alt restarts it at "18".
        If iCont >= 2 Then
            iCont = 1
            sControle = e.KeyValue
        Else
            If e.KeyValue = 18 AndAlso iCont >= 1 Then
                iCont = 1
                sControle = e.KeyValue
            Else
                iCont += 1
                sControle &= e.KeyValue
            End If
        End If
        iCont = iCont
    End Sub

    Private Sub Formsl004_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        ' Uppercases each character that reaches the form's KeyPress handler.
        e.KeyChar = Char.ToUpper(e.KeyChar)
    End Sub

    Public Sub Formsl004_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Resets every piece of state, so a reused instance opens in default mode with an
            ' empty query and no close code.
            bfecha = False
            sControle = String.Empty
            iCont = 0
            Me.Visible = True
            pesquisaTextBox.Text = String.Empty
            pesquisaTextBox.Enabled = True
            CepRadioButton.Checked = False
            RuaRadioButton.Checked = False
            PadraoRadioButton.Checked = True

            pesquisaTextBox.Select()
            pesquisaTextBox.Focus()
            pesquisaTextBox.SelectAll()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Formsl004_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        ' Stores the same code that Alt+F4 produces, so FormClosing handles F9 as a cancel.
        sControle = "18115"
        Me.Close()
    End Sub

    Private Sub padraoRadioButton_mouseClick(sender As Object, e As MouseEventArgs) Handles PadraoRadioButton.MouseClick
        CepRadioButton.Checked = False
        PadraoRadioButton.Checked = True
        RuaRadioButton.Checked = False
        pesquisaTextBox.Focus()
        pesquisaTextBox.SelectAll()
    End Sub

    Private Sub PadraoRadioButton_KeyDown(sender As Object, e As KeyEventArgs) Handles PadraoRadioButton.KeyDown
        Select Case e.KeyValue
            Case 13
                CepRadioButton.Checked = False
                PadraoRadioButton.Checked = True
                RuaRadioButton.Checked = False
                pesquisaTextBox.Focus()
                pesquisaTextBox.SelectAll()
            Case 32
                CepRadioButton.Checked = False
                PadraoRadioButton.Checked = True
                RuaRadioButton.Checked = False
                pesquisaTextBox.Focus()
                pesquisaTextBox.SelectAll()
        End Select
    End Sub

    Sub pesquisaTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles pesquisaTextBox.KeyPress
        Try
            ' Builds a fresh alert on each key press, because a form shown with Show is disposed
            ' when it closes, and a Finally block closes it.
            ObjAlert = New Auxiliares.FrmShowAlert
            ' Searches only while the shared generic connection is open. Otherwise it reports the
            ' failure and closes the dialog.
            If Conexao.GenericCommand.GenericConnection.State = ConnectionState.Open Then
                If e.KeyChar = Chr(13) Then
                    Dim opcao As String = String.Empty.ToCharArray
                    ' An empty query in default or street mode asks for confirmation first. CEP
                    ' mode skips this prompt.
                    If pesquisaTextBox.Text = "" OrElse pesquisaTextBox.Text = String.Empty Then
                        If Not CepRadioButton.Checked Then
                            If MessageBox.Show("Sem Informações a Pesquisa Pode Demorar, Continua Mesmo Assim ?", "Informação",
                            MessageBoxButtons.YesNo,
                            MessageBoxIcon.Information,
                            MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                                Exit Sub
                            End If
                        End If
                    End If
                    ObjAlert.lblMSG.Text = "Consultando a Base..."
                    ObjAlert.Show()
                    ObjAlert.Refresh()
                    ' Default mode searches by "codigo" when oAux.TestNumero accepts the text, and
                    ' by "cliente" otherwise.
                    If PadraoRadioButton.Checked Then
                        If oAux.TestNumero(pesquisaTextBox.Text) Then
                            opcao = "codigo"
                        Else
                            opcao = "cliente"
                        End If
                    ElseIf CepRadioButton.Checked Then
                        ' Hyphens are removed before the numeric test, so "12345-678" is tested as
                        ' "12345678". A rejected CEP warns the user, closes the alert and stops.
                        If oAux.TestNumero(pesquisaTextBox.Text.Replace("-", "")) Then
                            opcao = "cep"
                        Else
                            MessageBox.Show("Digite um Número Válido ! ", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            ObjAlert.Close()
                            Exit Sub
                        End If
                    ElseIf RuaRadioButton.Checked Then
                        opcao = "rua"
                    End If
                    ' If no mode button is checked, opcao is still empty and takes the non-"cep"
                    ' branch of SelecionaCliente.
                    SelecionaCliente(opcao)
                End If
            Else
                MessageBox.Show("Falha ao Conectar !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Me.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Closes the alert whether the search succeeded, failed or threw.
            If ObjAlert.Visible Then
                ObjAlert.Close()
            End If
        End Try
    End Sub
    Private Sub PreencheForm(ByVal objDataRow As DataRow, ByVal tipoChar As Char)
        Dim CodigoString As String = String.Empty
        With objDataRow
            ' Shows the row in the search box as code and trade name, for example code 15 and name
            ' "ABC" become "15 - ABC".
            codClienteString = .Item("COD_CLIENTE")
            pesquisaTextBox.Text = codClienteString & " - " & .Item("NOME_FANTASIA")
            Dim pCGC As String = .Item("CNPJ_CPF").ToString
            ' Replaces the client code in the shared field with the client type code.
            codClienteString = .Item("COD_TIPO_CLIENTE").ToString
        End With
    End Sub

    Private Sub ruaRadioButton_mouseClick(sender As Object, e As MouseEventArgs) Handles RuaRadioButton.MouseClick
        CepRadioButton.Checked = False
        PadraoRadioButton.Checked = False
        RuaRadioButton.Checked = True
        pesquisaTextBox.Focus()
        pesquisaTextBox.SelectAll()
    End Sub

    Private Sub RuaRadioButton_KeyDown(sender As Object, e As KeyEventArgs) Handles RuaRadioButton.KeyDown
        Select Case e.KeyValue
            Case 13
                CepRadioButton.Checked = False
                PadraoRadioButton.Checked = False
                RuaRadioButton.Checked = True
                pesquisaTextBox.Focus()
                pesquisaTextBox.SelectAll()
            Case 32
                CepRadioButton.Checked = False
                PadraoRadioButton.Checked = False
                RuaRadioButton.Checked = True
                pesquisaTextBox.Focus()
                pesquisaTextBox.SelectAll()
        End Select
    End Sub
    Private Sub SelecionaCliente(ByVal selecao As String)
        Dim bOK As Boolean = False
        Try
            Select Case selecao
                ' Matches every value except "cep", including the empty string. These modes pass
                ' the query text unchanged.
                Case Is <> "cep"
                    If oRel Then
                        ' With oRel set, the overload that also receives oDataRow is used. Both
                        ' branches close the form only when Conferencia returns True.
                        If oAuxApo.Conferencia(dtTable, drdrpesquisar, pesquisaTextBox.Text, selecao, Formrelcli.sGrupo, Formrelcli.sSetor, Formrelcli.sTipo, Formrelcli.sSexo, oDataRow) Then
                            bOK = True
                            bfecha = False
                            Me.Close()
                        End If

                    Else
                        If oAuxApo.Conferencia(dtTable, drdrpesquisar, pesquisaTextBox.Text, selecao, Formrelcli.sGrupo, Formrelcli.sSetor, Formrelcli.sTipo, Formrelcli.sSexo) Then
                            bOK = True
                            bfecha = False
                            Me.Close()
                        End If
                    End If
                Case "cep"
                    If oRel Then
                        ' CEP searches pass the text with hyphens removed, the same form that
                        ' passed the numeric test.
                        If oAuxApo.Conferencia(dtTable, drdrpesquisar, pesquisaTextBox.Text.Replace("-", ""), "cep", Formrelcli.sGrupo, Formrelcli.sSetor, Formrelcli.sTipo, Formrelcli.sSexo, oDataRow) Then
                            bOK = True
                            bfecha = False
                            Me.Close()
                        End If

                    Else
                        If oAuxApo.Conferencia(dtTable, drdrpesquisar, pesquisaTextBox.Text.Replace("-", ""), "cep", Formrelcli.sGrupo, Formrelcli.sSetor, Formrelcli.sTipo, Formrelcli.sSexo) Then
                            bOK = True
                            bfecha = False
                            Me.Close()
                        End If
                    End If
            End Select
        Catch ex As Exception
            ' Wraps the error with this method's name. The key-press handler catches it and shows
            ' it in a message box.
            Throw New Exception("Erro SelecionaCliente - " & vbNewLine & ex.Message)

        Finally
            ' When no match closed the form, or an exception was raised, focus returns to the
            ' search box with the text selected for another try.
            If Not bOK Then
                pesquisaTextBox.Focus()
                pesquisaTextBox.Select()
                pesquisaTextBox.SelectAll()
            End If
        End Try
    End Sub

    Private Sub Formsl004_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Alt+F4, F9 ("18115") and Escape ("27") mark the dialog as cancelled. They also call
            ' Conferencia with "A" and an empty mode, and its result is ignored. Every other close
            ' leaves bfecha False.
            If sControle = "18115" Or sControle = "27" Then
                bfecha = True
                oAuxApo.Conferencia(dtTable, drdrpesquisar, "A", "", Formrelcli.sGrupo, Formrelcli.sSetor, Formrelcli.sTipo, Formrelcli.sSexo)
            Else
                bfecha = False
            End If


        Catch ex As Exception
        Finally
            If ObjAlert.Visible Then
                ObjAlert.Close()
            End If
        End Try
    End Sub

    Private Sub Formsl004_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Runs the timer only after the window is displayed, so WinTop000 gets a handle to a
        ' visible window.
        Me.Timer1.Enabled = True
    End Sub
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Disabling the timer first makes the call run once. On an exception the timer is turned
        ' back on, so the call is retried on the next tick.
        Timer1.Enabled = False
        Try
            Auxiliares.Publicas.objAUX.WinTop000(Me.Handle)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Timer1.Enabled = True
        End Try
    End Sub
End Class
