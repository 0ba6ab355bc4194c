''' <summary>
''' Message window whose constructor empties rtMensagem and left-aligns its text; KeyPreview lets
''' the form catch Escape before the focused control does, and Escape closes it.
''' </summary>
Public Class FormMsg
    Private Sub FormMsg_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            If (e.KeyValue = Keys.Escape) Then Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormMsg_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Public Sub New()
        InitializeComponent()                '-> esta sub é inicializa as variaveis
        Me.KeyPreview = True                 '-> Habilita teclas de atalho
        rtMensagem.Clear()
        rtMensagem.SelectionAlignment = HorizontalAlignment.Left
    End Sub
End Class
