''' <summary>
''' Collects a contract entry in one text box and closes the form, either keeping or discarding what
''' was typed. Each key handler sets bF9 and then calls sair, which reads the flag to decide whether
''' to clear the text before closing.
''' </summary>
Public Class FormContrato
#Region " ATRIBUTOS "

    ''' <summary>
    ''' True tells sair to empty the text box before closing.
    ''' </summary>
    Public bF9 As Boolean = False

#End Region
    Private Sub FormContrato_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Puts the cursor in the box on load so typing can start at once.
        Me.ContratoTextBox.Select()
        Me.ContratoTextBox.Focus()
    End Sub

    Private Sub sair()
        Try
            If (bF9) Then
                Me.ContratoTextBox.Text = String.Empty
            End If
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ContratoTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles ContratoTextBox.KeyDown
        Try
            If (e.KeyValue = Keys.Enter) Then
                bF9 = False
                Me.sair()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ContratoTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormContrato_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' Escape and F9 both discard the entry; F12 closes keeping it, as Enter does in the
            ' text box.
            Select Case e.KeyValue
                Case Keys.Escape
                    bF9 = True
                    Me.sair()
                Case Keys.F9
                    bF9 = True
                    Me.sair()
                Case Keys.F12
                    bF9 = False
                    Me.sair()
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormContrato_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
