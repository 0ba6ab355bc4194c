' Shows a small dialog that asks for a number of days, either a delivery term or a payment term,
' and hands the answer back through its public fields. The caller sets _sTipo and optionally
' _iRetorno before showing it, then reads _bF9, _sRetorno and _iRetorno after it closes. F9 and
' F12, as buttons or keys, both route through Sair to close the form. Only F12 fills the results
' from DiaTextBox.
Imports Auxiliares
Public Class FormPrazo
    ''' <summary>
    ''' Set only by F9, so the caller can tell that path from an F12 confirmation.
    ''' </summary>
    Public _bF9 As Boolean
    Public _sRetorno As String = String.Empty
    Public _sTipo As String = String.Empty
    Public _iRetorno As Integer
    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Try
            ' The Enabled check and disabling block a second click or key press from re-entering
            ' while the handler runs.
            If F9Button.Enabled = True Then
                F9Button.Enabled = False
                _bF9 = True
                Call Sair()
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            F9Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled = True Then
                F12Button.Enabled = False

                ' Example: "30" gives "30 Dias" and 30; "1" or "0" gives "A Vista". Empty or
                ' non-numeric text throws here, so the catch shows the error and the form stays
                ' open.
                If Convert.ToInt32(DiaTextBox.Text.Trim) <= 1 Then
                    _sRetorno = "A Vista"
                Else
                    _sRetorno = DiaTextBox.Text & " Dias"
                End If
                ' The text is converted implicitly to Integer.
                _iRetorno = DiaTextBox.Text
                Call Sair()

                F12Button.Enabled = True
            End If
        Catch ex As Exception
            F12Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormFpagto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' An empty type defaults to payment. Any value other than E or P keeps the designer
            ' captions.
            If _sTipo = String.Empty Then _sTipo = "P"
            Select Case _sTipo.ToUpper
                Case "E"
                    Me.Text = "Prazo de Entrega"
                    PrazoLabel.Text = "Prazo Entrega"
                Case "P"
                    Me.Text = "Prazo de Pagamento"
                    PrazoLabel.Text = "Prazo Pagamento"
            End Select

            ' Only a positive previous value is shown, so zero leaves the box as designed.
            If _iRetorno > 0 Then DiaTextBox.Text = _iRetorno
            DiaTextBox.Select()
            DiaTextBox.SelectAll()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormFpagto_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    ''' <summary>
    ''' A close error is rethrown with a prefix, so the calling handler's catch shows it.
    ''' </summary>
    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            Throw New Exception("Erro Sair" & vbNewLine & ex.Message)
        End Try
    End Sub

    Private Sub FormFpagto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Lets F9 and F12 act like clicks on their buttons.
            Select Case e.KeyValue
                Case Keys.F9
                    Call F9Button_Click(sender, New System.EventArgs)
                Case Keys.F12
                    Call F12Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormFpagto_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub DiaTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DiaTextBox.KeyPress
        Try
            ' Each keystroke goes through FormatVal.Valor with False. The Validated handler calls
            ' the same routine with True.
            Call FormatVal.Valor(e, sender, False, 0)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DiaTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub DiaTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles DiaTextBox.Validated
        Try
            Call FormatVal.Valor(Nothing, sender, True, 0)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DiaTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
