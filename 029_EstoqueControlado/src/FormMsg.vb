Public Class FormMsg

    Private Sub FormMsg_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' 27 is the Escape key, and the KeyPreview set below lets it work while the text box
            ' has focus.
            If e.KeyValue = 27 Then
                Me.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormMsg_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Me.KeyPreview = True
        Me.rtMensagem.Clear()
        Me.rtMensagem.SelectionAlignment = HorizontalAlignment.Left

    End Sub

End Class
