' Collects a start and an end date from two masked boxes and returns them through public fields.
' The caller sets sDtMin to cap the end date and _iMaxDia to cap the span in days; both must be
' set before the form loads, because Load reads sDtMin to seed both boxes with the same date.
' Enter in the start box moves focus to the end box. Enter in the end box runs the cap check, then
' VerificaMaxDia, then the field checks, and on success stores both dates through CToS and closes
' the form. F9 or Escape closes it with both results empty and _bF9 set, so the caller can tell a
' cancel from a confirmed range.
Imports System.Data.SqlClient

Public Class FormDat002

    ''' <summary>
    ''' Cleared on load and set to True only by the F9/Escape path, so after the form closes True
    ''' means the user cancelled and False means Enter confirmed the range.
    ''' </summary>
    Public _bF9 As Boolean = False
    Public _bRel As Boolean = False

    ''' <summary>
    ''' Results read by the caller after the form closes, in the string form produced by CToS; both
    ''' are empty after a cancel.
    ''' </summary>
    Public sDtInicio As String = String.Empty
    Public sDtFinal As String = String.Empty
    ''' <summary>
    ''' Optional upper limit for the end date, in the string form read by SToC and SToD; empty means
    ''' no limit. It is also used as the default end date on load.
    ''' </summary>
    Public sDtMin As String = String.Empty
    ''' <summary>
    ''' Largest allowed difference in days between start and end; 0 turns the span check off.
    ''' </summary>
    Public _iMaxDia As Integer

    ''' <summary>
    ''' Helper used for every conversion between box text, stored strings and dates, and for
    ''' checking that a date is valid.
    ''' </summary>
    Dim _oData As New Auxiliares.Data

    ''' <summary>
    ''' Shared cancel path, used by both the button and the F9/Escape keys: it empties both results
    ''' before raising the flag, so a caller that ignores _bF9 still sees no range.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            sDtInicio = String.Empty
            sDtFinal = String.Empty
            _bF9 = True

            Me.Close()

        Catch ex As Exception
            MessageBox.Show(ex.Message,
                            "Erro F9Button_Click",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error,
                            MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub AutoComp(ByRef cDtMasked As MaskedTextBox)
        Try
            Select Case cDtMasked.Text.Replace("/", "").Length
                Case 2
                    cDtMasked.Text = cDtMasked.Text.Substring(0, 2) & "/" & DateTime.Now.Month & "/" & DateTime.Now.Year
                    cDtMasked.SelectedText = cDtMasked.Text.Substring(2, cDtMasked.Text.Length - 2)

                Case 4
                    cDtMasked.Text = cDtMasked.Text & "/" & DateTime.Now.Year
                    cDtMasked.SelectedText = cDtMasked.Text.Substring(4, cDtMasked.Text.Length - 4)

            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message,
                            "Erro AutoComp",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error,
                            MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Default order: the sDtMin limit first, then the company's billing date if that column is not
    ''' DBNull, then the date returned by Conexao.Util.PegaData. The start box copies the end box,
    ''' so the initial range is a single day.
    ''' </summary>
    Private Sub Formdat001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            _bF9 = False
            _bRel = False

            If sDtMin <> String.Empty Then
                FinalMaskedTextBox.Text = _oData.SToC(sDtMin)
            ElseIf Not Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO") Is DBNull.Value Then
                FinalMaskedTextBox.Text = _oData.DToC(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"))
            Else
                FinalMaskedTextBox.Text = _oData.DToC(Conexao.Util.PegaData())
            End If
            InicioMaskedTextBox.Text = FinalMaskedTextBox.Text

            ' Focusing and selecting the whole start date lets the first digit typed replace it.
            InicioMaskedTextBox.Select()
            InicioMaskedTextBox.SelectAll()

        Catch ex As Exception
            MessageBox.Show(ex.Message,
                            "Erro Formdat001_Load",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error,
                            MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub FormDat002_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Repeats the selection once the form is on screen, so the start date is still fully
        ' selected when the user begins typing.
        InicioMaskedTextBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Returns True when there is no limit or the span fits. Otherwise it shows its own warning and
    ''' returns False; an invalid date also reaches End Function and returns the default False.
    ''' Example with _iMaxDia = 31: a start of 1 January and an end of 1 February give DateDiff =
    ''' 31, which is accepted, while an end of 2 February gives 32, which is rejected.
    ''' </summary>
    Private Function VerificaMaxDia() As Boolean
        Dim cErro As String = String.Empty
        Try
            If _iMaxDia = 0 Then
                Return True

            ElseIf InicioMaskedTextBox.Text.Replace("/", "").Trim = String.Empty _
                OrElse Not _oData.ValidaData(InicioMaskedTextBox.Text) Then
                cErro = "Data Inicial Inválida!"

            End If
            If cErro = String.Empty Then
                If FinalMaskedTextBox.Text.Replace("/", "").Trim = String.Empty _
                    OrElse Not _oData.ValidaData(FinalMaskedTextBox.Text) Then
                    cErro = "Data Final Inválida!"

                End If
            End If
            If cErro = String.Empty Then
                ' DateDiff counts whole days from start to end, so a start equal to the end counts
                ' as 0 days.
                If CInt(DateDiff(DateInterval.Day,
                            _oData.CToD(InicioMaskedTextBox.Text),
                            _oData.CToD(FinalMaskedTextBox.Text))) <= _iMaxDia Then
                    Return True

                Else
                    MessageBox.Show(Me,
                                    "Intervalo Máximo de " & _iMaxDia & "Dia(s) !",
                                    "Atenção",
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Exclamation)
                    Return False

                End If

            End If
            MessageBox.Show(Me,
                            cErro,
                            "Atenção",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Exclamation)

        Catch ex As Exception
            ' Wraps the error and rethrows it instead of showing it, so the calling KeyDown
            ' handler's catch displays it under its own title.
            Throw New Exception("Erro VerificaMaxDia - " & vbNewLine & ex.Message)

        End Try
    End Function

    Private Sub Finalmaskedtextbox_keydown(sender As Object, e As KeyEventArgs) Handles FinalMaskedTextBox.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    ' The sDtMin cap is checked first. An end date later than the cap is replaced
                    ' with the cap and the form stays open, so VerificaMaxDia never sees a date
                    ' past it.
                    If sDtMin <> String.Empty _
                        AndAlso _oData.SToD(sDtMin) < _oData.CToD(FinalMaskedTextBox.Text) Then
                        MessageBox.Show("Data Maior Que Data Permitida: " & _oData.SToC(sDtMin),
                                        "Atenção",
                                        MessageBoxButtons.OK,
                                        MessageBoxIcon.Information)
                        FinalMaskedTextBox.Text = _oData.SToC(sDtMin)
                        FinalMaskedTextBox.Select()

                    ElseIf VerificaMaxDia() Then
                        If Trim(InicioMaskedTextBox.Text.Replace("/", "")) <> String.Empty _
                            AndAlso _oData.ValidaData(InicioMaskedTextBox.Text) Then
                            If Trim(FinalMaskedTextBox.Text.Replace("/", "")) <> String.Empty _
                                AndAlso _oData.ValidaData(FinalMaskedTextBox.Text) Then
                                sDtInicio = _oData.CToS(InicioMaskedTextBox.Text)
                                sDtFinal = _oData.CToS(FinalMaskedTextBox.Text)
                                Me.Close()

                            ElseIf Trim(FinalMaskedTextBox.Text.Replace("/", "")) = String.Empty Then
                                sDtFinal = _oData.CToS(FinalMaskedTextBox.Text)

                            Else
                                MessageBox.Show("Data Final Inválida !",
                                                "Atenção",
                                                MessageBoxButtons.OK,
                                                MessageBoxIcon.Error,
                                                MessageBoxDefaultButton.Button1)
                                FinalMaskedTextBox.Focus()

                            End If

                        ElseIf Trim(InicioMaskedTextBox.Text.Replace("/", "")) = String.Empty Then
                            If Trim(FinalMaskedTextBox.Text.Replace("/", "")) <> String.Empty _
                                AndAlso _oData.ValidaData(FinalMaskedTextBox.Text) Then
                                sDtInicio = _oData.CToS(InicioMaskedTextBox.Text)
                                sDtFinal = _oData.CToS(FinalMaskedTextBox.Text)
                                Me.Close()

                            ElseIf Trim(FinalMaskedTextBox.Text.Replace("/", "")) <> String.Empty _
                                AndAlso _oData.ValidaData(FinalMaskedTextBox.Text) Then
                                sDtFinal = _oData.CToS(FinalMaskedTextBox.Text)
                                Me.Close()

                            Else
                                MessageBox.Show("Data Final Inválida !",
                                                "Atenção",
                                                MessageBoxButtons.OK,
                                                MessageBoxIcon.Error,
                                                MessageBoxDefaultButton.Button1)
                                FinalMaskedTextBox.Focus()

                            End If

                        Else
                            MessageBox.Show("Data de Inicio Inválida !",
                                            "Atenção",
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.Error,
                                            MessageBoxDefaultButton.Button1)
                            InicioMaskedTextBox.Focus()

                        End If
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message,
                            "Erro Finalmaskedtextbox_keydown",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FinalMaskedTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles FinalMaskedTextBox.KeyPress
        Try
            ' Only digits and control characters such as Backspace reach the end box; every other
            ' character is discarded by marking the key as handled.
            If Char.IsControl(e.KeyChar) _
                OrElse Char.IsDigit(e.KeyChar) _
            OrElse e.KeyChar = ControlChars.Cr Then

            Else
                e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message,
                            "Erro FinalMaskedTextBox_KeyPress",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Formdat001_keydown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Dim oE As New EventArgs
        Try
            Select Case e.KeyValue
                ' F9 and Escape both run the cancel path that the button uses, passing the button
                ' as the sender.
                Case Keys.F9, Keys.Escape
                    F9Button_Click(F9Button, oE)
            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message,
                             "Erro Formdat001_keydown",
                             MessageBoxButtons.OK,
                             MessageBoxIcon.Error,
                             MessageBoxDefaultButton.Button1)

        End Try
    End Sub

    Private Sub iniciomaskedtextbox_keydown(sender As Object, e As KeyEventArgs) Handles InicioMaskedTextBox.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    ' Enter moves on only when the start box holds ten characters; with fewer, the
                    ' key is ignored and focus stays in the start box.
                    If InicioMaskedTextBox.Text.Length = 10 Then
                        FinalMaskedTextBox.Focus()

                    End If
            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message,
                            "Erro iniciomaskedtextbox_keydown",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error,
                            MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub iniciomaskedtextbox_keypress(sender As Object, e As KeyPressEventArgs) Handles InicioMaskedTextBox.KeyPress
        Try
            ' Typing a digit when the text is nine characters long moves focus to the end box.
            ' Every character that is not a digit is discarded, control characters included.
            If InicioMaskedTextBox.Text.Length = 9 AndAlso Char.IsDigit(e.KeyChar) Then
                FinalMaskedTextBox.Focus()
            ElseIf Not Char.IsDigit(e.KeyChar) Then
                e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message,
                            "Erro iniciomaskedtextbox_keyPress",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error,
                            MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub Finalmaskedtextbox_Validated(sender As Object, e As EventArgs) Handles FinalMaskedTextBox.Validated
        Try
            ' A box left blank is refilled with the company's billing date and focus is pulled
            ' back into it.
            If Trim(FinalMaskedTextBox.Text.Replace("/", "")) = String.Empty Then
                MessageBox.Show("Data Inválida !",
                                "Atenção",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information,
                                MessageBoxDefaultButton.Button1)
                FinalMaskedTextBox.Text = _oData.DToC(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"))
                ' Select is posted with BeginInvoke so it runs after the current focus change
                ' finishes; a direct call inside Validated would be overridden as focus moves on
                ' to the next control.
                BeginInvoke(New MethodInvoker(AddressOf FinalMaskedTextBox.Select))
                ' Caret position 10 places the cursor after the last character of the refilled
                ' date.
                FinalMaskedTextBox.SelectionStart = 10

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message,
                            "Erro Finalmaskedtextbox_Lostfocus",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error,
                            MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub Iniciomaskedtextbox_Validated(sender As Object, e As EventArgs) Handles InicioMaskedTextBox.Validated
        Try
            If Trim(InicioMaskedTextBox.Text.Replace("/", "")) = String.Empty Then
                MessageBox.Show("Data Inválida !",
                                "Atenção",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information,
                                MessageBoxDefaultButton.Button1)
                InicioMaskedTextBox.Text = _oData.DToC(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"))
                ' Posted for the same reason as in the end box handler, so focus returns to the
                ' start box after the focus change that triggered validation has finished.
                BeginInvoke(New MethodInvoker(AddressOf InicioMaskedTextBox.Select))
                InicioMaskedTextBox.SelectionStart = 10

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message,
                            "Erro Iniciomaskedtextbox_Lostfocus",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error,
                            MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub FinalMaskedTextBox_GotFocus(sender As Object, e As EventArgs) Handles FinalMaskedTextBox.GotFocus
        Try
            ' Selecting everything on focus makes the next digit overwrite the whole end date; any
            ' error here is silently ignored.
            FinalMaskedTextBox.SelectAll()
        Catch ex As Exception
        End Try
    End Sub
End Class
