' Collects a month and year in a masked box, filled at load with the month/year part of the
' current date, and hands it back through public fields once the form closes. Enter, or F12,
' prefixes "01/" to the text, checks it with ValidaData and, if it passes, stores the CToS
' conversion in _sDtData and closes. Esc or F9 closes with _bF9 True and _sDtData empty. Load
' resets _bF9 to False, so callers must read both fields only after the form has closed.
Imports Auxiliares

Public Class FormDat003

    ''' <summary>
    ''' Set to True only by the F9 path; callers use it to tell a cancel from a confirmed date.
    ''' </summary>
    Public _bF9 As Boolean = Nothing
    Public _sDtData As String = String.Empty
    Private _oData As New Auxiliares.Data

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            ' Clears any earlier result so a cancelled form never returns a stale date.
            _sDtData = String.Empty
            _bF9 = True
            Close()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub AutoComp(ByRef cDtMasked As MaskedTextBox)

        Try

            ' Counts only the typed characters, so "03/" gives 2 and triggers the completion
            ' below.
            Dim _iCont As Integer = cDtMasked.Text.Replace("/", "").Length

            If _iCont = 2 Then

                ' For example, "03" becomes "03/" followed by the current four-digit year.
                cDtMasked.Text = cDtMasked.Text.Substring(0, 2) & "/" & DateTime.Now.Year
                cDtMasked.SelectedText = cDtMasked.Text.Substring(2, cDtMasked.Text.Length - 2)

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro AutoComp", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    Private Sub Formdat001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            _bF9 = False
            ' Takes seven characters from index 3; for a "dd/MM/yyyy" string this leaves
            ' "MM/yyyy", the part the mask edits.
            DataMaskedTextBox.Text = _oData.DToC(Conexao.Util.PegaData).Substring(3, 7)

            DataMaskedTextBox.Select()
            DataMaskedTextBox.SelectAll()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Formdat001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    Private Sub FormDat002_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        DataMaskedTextBox.SelectAll()
    End Sub

    Private Sub DataMaskedTextBox_keydown(sender As Object, e As KeyEventArgs) Handles DataMaskedTextBox.KeyDown
        Try

            Select Case e.KeyValue
                Case 13

                    ' Adds day "01" because the box holds only month and year, so validation and
                    ' conversion see a full date.
                    If Trim(DataMaskedTextBox.Text.Replace("/", "")) <> String.Empty AndAlso _
                            _oData.ValidaData("01/" & DataMaskedTextBox.Text) Then

                        _sDtData = _oData.CToS("01/" & DataMaskedTextBox.Text)
                        Close()

                    Else
                        MessageBox.Show("Data de Inicio Inválida !", "Atenção", MessageBoxButtons.OK,
                                    MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

                        DataMaskedTextBox.Focus()
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Finalmaskedtextbox_keydown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FinalMaskedTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles DataMaskedTextBox.KeyPress

        Try

            ' Blocks any key that is not a digit or a control key, so only digits can be typed
            ' into the mask.
            If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsDigit(e.KeyChar) AndAlso e.KeyChar <> Chr(13) Then
                e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FinalMaskedTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub Formdat001_keydown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown

        Dim e_ As New EventArgs

        Try

            Select Case e.KeyValue
                ' Key code 27 is Esc and 120 is F9; both cancel the form.
                Case 27, 120
                    Call F9Button_Click(F9Button, e_)
                Case 123
                    ' F12 (123) sends a synthetic Enter so it confirms exactly like pressing Enter
                    ' in the box.
                    Call DataMaskedTextBox_keydown(sender, New KeyEventArgs(Keys.Enter))
            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Formdat001_keydown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub DataMaskedTextBox_Validated(sender As Object, e As EventArgs) Handles DataMaskedTextBox.Validated
        Try

            If Trim(DataMaskedTextBox.Text.Replace("/", "")) = String.Empty Then

                MessageBox.Show("Data Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                ' Refills an emptied box from the record's DTA_FATURAMENTO value, cut to
                ' month/year the same way as at load.
                DataMaskedTextBox.Text = _oData.DToC(CDate(Publicas.drEmpresa.Item("DTA_FATURAMENTO"))).Substring(3, 7)
                ' Deferred with BeginInvoke so the box is reselected only after the validation
                ' event has finished.
                BeginInvoke(New MethodInvoker(AddressOf DataMaskedTextBox.Select))
                DataMaskedTextBox.SelectionStart = 10

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro DataMaskedTextBox_Lostfocus", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

End Class
