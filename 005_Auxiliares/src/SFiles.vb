Imports System.IO

''' <summary>
''' Text files the program hands to other programs: created for writing, waiting while another
''' program still holds the file.
''' </summary>
Public Class SFiles

    ''' <summary>
    ''' Creates sArquivo (emptying an old one) and opens it for writing in oArquivo, trying again for
    ''' up to iEspera milliseconds while the file is in use. False when it cannot be opened.
    ''' </summary>
    Public Function CriarArquivo(ByVal sArquivo As String, ByRef oArquivo As FileStream, Optional ByVal iEspera As Integer = 5000) As Boolean
        Dim dLimite As Date = Date.Now.AddMilliseconds(iEspera)
        Do
            Try
                oArquivo = New FileStream(sArquivo, FileMode.Create, FileAccess.ReadWrite, FileShare.Read)
                Return True
            Catch ex As IOException When Date.Now < dLimite
                Threading.Thread.Sleep(100)
            Catch ex As Exception
                oArquivo = Nothing
                Return False
            End Try
        Loop
    End Function

    ''' <summary>Writes sTexto at the stream's position in the program's text encoding.</summary>
    Public Sub AddText(ByVal oArquivo As FileStream, ByVal sTexto As String)
        Dim aBytes() As Byte = System.Text.Encoding.Default.GetBytes("" & sTexto)
        oArquivo.Write(aBytes, 0, aBytes.Length)
        oArquivo.Flush()
    End Sub

End Class
