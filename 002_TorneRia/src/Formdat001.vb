''' <summary>
''' A date-range dialog: the caller shows it, then reads sDtInicio and sDtFinal (empty means that
''' bound was left blank) and bF9 after it closes. Both boxes start with today's date. Enter in the
''' start box moves to the end box, and Enter in the end box validates both through
''' oData.ValidaData, stores them and closes. F9, by key or button, clears everything and sets bF9,
''' while Esc closes without writing either date field. bFechando marks a close in progress so that
''' the start box's lost-focus check does not show a message while the form is shutting down.
''' </summary>
Public Class Formdat001
    ''' <summary>
    ''' True only after the dialog was left through F9, letting the caller tell a deliberate clear
    ''' from an Esc or Enter close.
    ''' </summary>
    Public bF9 As Boolean = False
    Public bRel As Boolean = False
    Public bBranco As Boolean = False
    Public sDtInicio As String = String.Empty
    Public sDtFinal As String = String.Empty
    Private oData As New Auxiliares.Data
    ''' <summary>
    ''' Set just before a programmatic close and read by the start box's LostFocus handler to
    ''' suppress its blank-date warning.
    ''' </summary>
    Private bFechando As Boolean = False
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            InicioMaskedTextBox.Text = String.Empty
            FinalMaskedTextBox.Text = String.Empty
            sDtInicio = String.Empty
            sDtFinal = String.Empty
            bF9 = True
            ' Must be set before Close, because closing takes focus from the start box and would
            ' otherwise fire its blank-date message on the fields just cleared.
            bFechando = True
            Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub AutoComp(ByRef cDtMasked As MaskedTextBox)
        Try


            ' Decides by digit count with slashes removed: two digits (a day only) get the current
            ' month and year appended, and four digits (day and month) get the current year.
            Select Case cDtMasked.Text.Replace("/", "").Length
                Case 2
                    cDtMasked.Text = cDtMasked.Text.Substring(0, 2) & "/" & DateTime.Now.Month & "/" & DateTime.Now.Year
                    cDtMasked.SelectedText = cDtMasked.Text.Substring(2, cDtMasked.Text.Length - 2)
                Case 4
                    cDtMasked.Text = cDtMasked.Text & "/" & DateTime.Now.Year
                    cDtMasked.SelectedText = cDtMasked.Text.Substring(4, cDtMasked.Text.Length - 4)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AutoComp", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub Formdat001_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' Both flags are reset on every load, so a reused instance does not start with a stale
            ' F9 result or a suppressed focus check.
            bF9 = False
            bFechando = False
            FinalMaskedTextBox.Text() = oData.DToC(DateTime.Now)
            InicioMaskedTextBox.Text() = oData.DToC(DateTime.Now)
            ' Focusing and selecting the default date lets the first keystroke replace it; the
            ' Shown handler selects again once the form is visible.
            InicioMaskedTextBox.Select()
            InicioMaskedTextBox.SelectAll()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub Formdat001_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        InicioMaskedTextBox.SelectAll()
    End Sub
    Private Sub iniciomaskedtextbox_keydown(sender As Object, e As KeyEventArgs) Handles InicioMaskedTextBox.KeyDown
        Try
            'Filtra as teclas para validação
            Select Case e.KeyValue
                Case 13 ' ENTER
                    ' Only a full ten-character text such as dd/mm/yyyy moves on; a partial date
                    ' keeps focus in the start box.
                    If InicioMaskedTextBox.Text.Length = 10 Then
                        FinalMaskedTextBox.Focus()
                    End If


            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub iniciomaskedtextbox_keypress(sender As Object, e As KeyPressEventArgs) Handles InicioMaskedTextBox.KeyPress
        Try

            ' With nine characters present, a typed digit is the last one of the date, so focus
            ' jumps to the end box without needing Enter.
            If InicioMaskedTextBox.Text.Length = 9 AndAlso Char.IsDigit(e.KeyChar) Then FinalMaskedTextBox.Focus()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub
    Private Sub FinalMaskedTextBox_GotFocus(sender As Object, e As EventArgs) Handles FinalMaskedTextBox.GotFocus
        Try
            FinalMaskedTextBox.SelectAll()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub Finalmaskedtextbox_keydown(sender As Object, e As KeyEventArgs) Handles FinalMaskedTextBox.KeyDown
        Try

            'Filtra as teclas para validação
            Select Case e.KeyValue

                Case 13 ' ENTER
                    ' "  /  /" is the text an empty date mask shows, so this branch handles a
                    ' start box that holds something.
                    If InicioMaskedTextBox.Text <> "  /  /" Then
                        If oData.ValidaData(InicioMaskedTextBox.Text) Then

                            If FinalMaskedTextBox.Text <> "  /  /" Then
                                ' A valid start with a valid end is the normal path: both texts
                                ' are stored and the dialog closes.
                                If oData.ValidaData(FinalMaskedTextBox.Text) Then
                                    sDtInicio = InicioMaskedTextBox.Text
                                    sDtFinal = FinalMaskedTextBox.Text
                                    Close()
                                    Exit Sub
                                End If
                            End If

                            ' A valid start with a blank end is accepted as an open-ended range,
                            ' so sDtFinal is left empty.
                            If FinalMaskedTextBox.Text = "  /  /" Then
                                sDtFinal = String.Empty
                                If InicioMaskedTextBox.Text = "  /  /" Then
                                    sDtInicio = String.Empty
                                Else
                                    sDtInicio = InicioMaskedTextBox.Text
                                End If
                                Close()
                                Exit Sub
                            Else
                                MessageBox.Show(Me, "Data Final Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                FinalMaskedTextBox.Focus()
                                Exit Sub
                            End If

                        End If
                    End If

                    ' Reached when the start is blank or when a non-blank start failed validation;
                    ' only the blank case can still succeed below.
                    If InicioMaskedTextBox.Text = "  /  /" Then
                        If FinalMaskedTextBox.Text <> "  /  /" Then
                            ' A blank start with a valid end stores only the end date.
                            If oData.ValidaData(FinalMaskedTextBox.Text) Then
                                sDtInicio = String.Empty
                                sDtFinal = FinalMaskedTextBox.Text
                                Close()
                                Exit Sub
                            End If
                        End If
                        ' Both blank closes with both fields empty, meaning no range was given.
                        If FinalMaskedTextBox.Text = "  /  /" Then
                            sDtFinal = String.Empty
                            sDtInicio = String.Empty
                            Close()
                        Else
                            MessageBox.Show(Me, "Data Final Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            FinalMaskedTextBox.Focus()
                            Exit Sub
                        End If

                    Else
                        ' A non-blank start that failed validation is reported and focus goes back
                        ' to the start box.
                        MessageBox.Show(Me, "Data de Inicio Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        InicioMaskedTextBox.Focus()
                        Exit Sub

                    End If

            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Finalmaskedtextbox_keydown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub Formdat001_keydown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            'Filtra as teclas para validação
            Dim e2 As New EventArgs
            Select Case e.KeyValue

                ' Esc closes without assigning sDtInicio or sDtFinal, so they keep whatever they
                ' held before.
                Case 27 'ESC 

                    bFechando = True
                    Close()

                Case 120 ' F9

                    ' Delegates to the button handler with a fresh EventArgs so the key and the
                    ' button clear the dialog the same way.
                    F9Button_Click(F9Button, e2)


            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Formdat001_keydown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub Iniciomaskedtextbox_Lostfocus(sender As Object, e As EventArgs) Handles InicioMaskedTextBox.LostFocus
        Try
            ' Skipped when focus is moving to the F9 button or a close is in progress, since both
            ' paths clear the dates on purpose.
            If F9Button.Focused = False AndAlso Not bFechando Then
                ' Checks both the space and the underscore forms of an empty mask.
                If InicioMaskedTextBox.Text = "  /  /" Or InicioMaskedTextBox.Text = "__/__/" Then
                    MessageBox.Show(Me, "Data de Inicio Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    ' Refills with the current date, then puts focus back with the caret after the
                    ' last character.
                    InicioMaskedTextBox.Text = Date.Now
                    InicioMaskedTextBox.Focus()
                    InicioMaskedTextBox.SelectionStart = 10
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Iniciomaskedtextbox_Lostfocus", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
