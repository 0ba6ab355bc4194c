' A small dialog collects a positive start value and a positive end value. Both text boxes accept
' only numeric and control keys, and Enter moves focus from the start box to the end box, then
' confirms. F12 (key or button) checks that both values are positive integers, stores them trimmed
' in _sInicio and _sFinal, and closes with _bF9 False. F9 closes with _bF9 True and stores
' nothing, so after closing the caller reads _bF9 to know whether the two fields hold confirmed
' values.
Option Explicit On
Imports Auxiliares.Utilitario
Imports System.Windows.Forms


Public Class FormMfr001

    ''' <summary>
    ''' Set only through sair: True after F9, False after a validated F12.
    ''' </summary>
    Public _bF9 As Boolean = False
    Public _sInicio As String = CType(String.Empty, Char())
    Public _sFinal As String = CType(String.Empty, Char())

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If Not F9Button.Enabled Then Exit Sub
            ' Disabling the button first stops a repeated key press or click from running the
            ' close again while it is in progress.
            F9Button.Enabled = False
            Call sair(True)
            F9Button.Enabled = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            Dim bOk As Boolean = False
            If Not F12Button.Enabled Then Exit Sub
            F12Button.Enabled = False

            ' AndAlso skips conversion when the box is empty; "0" fails the > 0 test, and text
            ' beyond Int32 range such as "9999999999" makes Convert throw, which lands in the
            ' Catch that re-enables the button.
            bOk = InicioTextBox.Text.Trim <> String.Empty AndAlso Convert.ToInt32(InicioTextBox.Text.Trim) > 0
            If Not bOk Then MessageBox.Show(Me, "Por Favor Informe um Valor Inicial!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)

            If bOk Then
                ' Checked only after the start value passes, so at most one warning appears per
                ' attempt.
                bOk = FinalTextBox.Text.Trim <> String.Empty AndAlso Convert.ToInt32(FinalTextBox.Text.Trim) > 0
                If Not bOk Then MessageBox.Show(Me, "Por Favor Informe um Valor Final!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            If bOk Then
                ' Kept as trimmed text, not as converted numbers.
                _sInicio = InicioTextBox.Text.Trim
                _sFinal = FinalTextBox.Text.Trim

                Call sair(False)
            End If
            F12Button.Enabled = True
        Catch ex As Exception
            F12Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub FormMfr001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            InicioTextBox.Select()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormMfr001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub sair(ByVal bF9 As Boolean)
        Try
            ' The flag is set before Close so it already holds the right value when the caller
            ' resumes.
            _bF9 = bF9
            Me.Close()
        Catch ex As Exception
            Throw New Exception("Erro Sair" & vbNewLine & ex.Message)
        End Try

    End Sub

    Private Sub Enter_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FinalTextBox.KeyDown, InicioTextBox.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                Select Case sender.name
                    ' Enter in the start box moves focus to the end box and selects its text so
                    ' typing replaces it; Enter in the end box confirms like F12.
                    Case "InicioTextBox"
                        FinalTextBox.Select()
                        FinalTextBox.SelectAll()
                    Case "FinalTextBox"
                        F12Button_Click(sender, New System.EventArgs)
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Enter_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormMfr001_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F9
                    F9Button_Click(sender, New System.EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormMfr001_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub InicioTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles InicioTextBox.KeyPress, FinalTextBox.KeyPress
        Try
            ' Setting Handled discards any typed character that is neither numeric nor a control
            ' key such as Backspace.
            If Not Char.IsNumber(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then e.Handled = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro InicioTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
End Class
