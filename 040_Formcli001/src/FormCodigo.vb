''' <summary>
''' Collects a numeric code from a single text box and hands it back through _sCodigo and _bClose
''' once the form closes. KeyPress keeps the box to digits and control keys. KeyDown ends the
''' dialog: Enter copies the text, while Escape or F9 clears the code and sets _bFecha. FormClosing
''' refuses any close, including the window's close button, while the box is empty unless _bFecha
''' was set first, so an empty code comes back only with _bClose True.
''' </summary>
Public Class FormCodigo

    Public _sCodigo As String = String.Empty
    Private _bFecha As Boolean = False
    ' The kind of code the caller asks for (004's prescription screen sets "F").
    Public _sTipo As String = String.Empty

    ''' <summary>
    ''' Whether Escape or F9 closed the dialog, under the name 004's screens read.
    ''' </summary>
    Public ReadOnly Property _bClose As Boolean
        Get
            Return _bFecha
        End Get
    End Property

    Private Sub TextBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles CodigoTextBox.KeyDown

        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    _sCodigo = CodigoTextBox.Text
                    ' Suppressing the key press keeps Enter from going on to KeyPress and the text
                    ' box once the code has been taken.
                    e.SuppressKeyPress = True
                    Me.Close()
                Case Keys.Escape, Keys.F9
                    _sCodigo = String.Empty
                    ' The flag has to be set before Close, because FormClosing reads it to allow
                    ' closing with an empty box.
                    _bFecha = True
                    Me.Close()
            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, "TextBox1_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub FormCodigo_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        Try

            ' Example: Enter on an empty box stores an empty _sCodigo and calls Close, but this
            ' cancels the close and the dialog stays open.
            If _bFecha = False Then
                If CodigoTextBox.Text = String.Empty Then
                    e.Cancel = True
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "FormCodigo_FormClosing", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub FormCodigo_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        Try
            ' Focus goes to the box once the form is visible, so typing starts at once.
            CodigoTextBox.Select()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "FormCodigo_Shown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    Private Sub CodigoTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles CodigoTextBox.KeyPress

        Try
            ' Control characters such as Backspace stay allowed so the user can edit; letters and
            ' punctuation are dropped.
            If Not Char.IsDigit(e.KeyChar) _
            AndAlso Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "CodigoTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
End Class
