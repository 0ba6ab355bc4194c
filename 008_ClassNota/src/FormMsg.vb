''' <summary>
''' Message window that closes itself on Escape and whose text box starts empty and left-aligned.
''' </summary>
Public Class FormMsg
    Private Sub FormMsg_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyValue = CInt(Keys.Escape) Then
                Me.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormMsg_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' KeyPreview is turned on so the form's KeyDown handler still sees Escape while the text box
    ''' has focus.
    ''' </summary>
    Public Sub New()

        ' Esta chamada é necessária pelo designer.
        InitializeComponent()

        ' Adicione qualquer inicialização após a chamada InitializeComponent().
        Me.KeyPreview = True
        Me.rtMensagem.Clear()
        Me.rtMensagem.SelectionAlignment = HorizontalAlignment.Left
    End Sub


End Class
