' Shows a date prompt that opens with the date from PegaData, passed through DToC, already
' selected. Enter stores ValidaData-approved text, converted by CToS, in _sDtData and closes the
' form. Escape or F9 go through F9Button_Click, which clears _sDtData and sets _bF9. Callers read
' these two public fields after the form closes, and Load resets _bF9 to False each time.
Imports Auxiliares.Publicas
Imports Conexao.Util

Public Class FormData
    ''' <summary>
    ''' Nothing for a Boolean is False; only the cancel path sets it True.
    ''' </summary>
    Public _bF9 As Boolean = Nothing
    Public _sDtData As String = String.Empty
    Private _oData As Auxiliares.Data = New Auxiliares.Data()

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            ' Cleared so a cancelled prompt never hands the caller a date.
            _sDtData = String.Empty
            _bF9 = True
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Counts digits without slashes: two digits such as "15" get the current month and year
    ''' appended, four digits get only the current year.
    ''' </summary>
    Private Sub AutoComp(ByRef cDtMasked As MaskedTextBox)
        Try
            Select Case cDtMasked.Text.Replace("/", "").Length
                Case 2
                    cDtMasked.Text = cDtMasked.Text.Substring(0, 2) & "/" & CStr(Date.Now.Month) & "/" & CStr(Date.Now.Year)
                    cDtMasked.SelectedText = cDtMasked.Text.Substring(2, cDtMasked.Text.Length - 2)
                Case 4
                    cDtMasked.Text = cDtMasked.Text & "/" & CStr(Date.Now.Year)
                    cDtMasked.SelectedText = cDtMasked.Text.Substring(4, cDtMasked.Text.Length - 4)
            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro AutoComp", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub


    Private Sub Formdat001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me._bF9 = False
            DataMaskedTextBox.Text = _oData.DToC(PegaData())
            ' Focus plus full selection lets the first typed digit replace the pre-filled date.
            DataMaskedTextBox.Select()
            DataMaskedTextBox.SelectAll()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Formdat001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub FormDat002_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Selecting again once the form is visible keeps the whole date highlighted.
        Me.DataMaskedTextBox.SelectAll()
    End Sub

    Private Sub DataMaskedTextBox_keydown(sender As Object, e As Windows.Forms.KeyEventArgs) Handles DataMaskedTextBox.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    ' Stripping slashes and spaces detects an untouched mask; AndAlso skips
                    ' ValidaData for empty text.
                    If Not Trim(DataMaskedTextBox.Text.Replace("/", "")) = String.Empty _
                    AndAlso _oData.ValidaData(DataMaskedTextBox.Text) Then
                        _sDtData = _oData.CToS(DataMaskedTextBox.Text)
                        Me.Close()
                    Else
                        MessageBox.Show("Data de Inicio Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        DataMaskedTextBox.Focus()
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Finalmaskedtextbox_keydown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FinalMaskedTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles DataMaskedTextBox.KeyPress
        Try
            ' Digits and control keys such as Backspace and Enter pass through; any other key is
            ' swallowed by setting Handled.
            If Not Char.IsControl(e.KeyChar) And Not Char.IsDigit(e.KeyChar) Then
                If Not e.KeyChar = ChrW(13) Then
                    e.Handled = True
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FinalMaskedTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Formdat001_keydown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Dim evArgs As New EventArgs()
        Try
            Select Case e.KeyValue
                Case Keys.Escape, Keys.F9
                    ' Escape and F9 reuse the button handler so both set the same cancel state.
                    F9Button_Click(F9Button, evArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Formdat001_keydown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub DataMaskedTextBox_Validated(sender As Object, e As EventArgs) Handles DataMaskedTextBox.Validated
        Try
            ' A blank box is refilled with the DTA_FATURAMENTO value of drEmpresa rather than left
            ' empty.
            If Trim(DataMaskedTextBox.Text.Replace("/", "")) = String.Empty Then
                MessageBox.Show("Data Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                DataMaskedTextBox.Text = _oData.DToC(CDate(drEmpresa("DTA_FATURAMENTO")))
                ' BeginInvoke runs Select after the current focus change finishes, returning focus
                ' to the box.
                BeginInvoke(New MethodInvoker(AddressOf DataMaskedTextBox.Select))
                ' 10 is the length of a two-digit day and month, four-digit year and two slashes,
                ' placing the caret at the end.
                DataMaskedTextBox.SelectionStart = 10
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro DataMaskedTextBox_Lostfocus", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
End Class
