''' <summary>
''' A contract input form that focuses its text box on load and closes on Enter, Escape, F9 or F12,
''' all through sair. Before each call the handler sets bF9, and sair empties the text box when bF9
''' is True: Escape and F9 close with it empty, while Enter and F12 keep the typed text.
''' </summary>
Public Class FormContratoWeb
    Public bF9 As Boolean = False
    Public Sub New()
        InitializeComponent()
    End Sub
    Private Sub FormContrato_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ContratoTextBox.Select()
        ContratoTextBox.Focus()
    End Sub

    Private Sub sair()
        Try
            ' bF9 must be set before this call, and being public it keeps its last value after
            ' Close.
            If bF9 Then ContratoTextBox.Text = String.Empty
            Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ContratoTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles ContratoTextBox.KeyDown
        Try
            ' Key value 13 is Enter.
            If e.KeyValue = 13 Then
                bF9 = False
                Call sair()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ContratoTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormContrato_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' 27 is Escape, 120 is F9 and 123 is F12.
            Select Case e.KeyValue
                Case 27
                    bF9 = True
                    Call sair()
                Case 120
                    bF9 = True
                    Call sair()
                Case 123
                    bF9 = False
                    Call sair()
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormContrato_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
