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

    ''' <summary>Writes sTexto at the stream's position in the program's text encoding; True once written.</summary>
    Public Function AddText(ByVal oArquivo As FileStream, ByVal sTexto As String) As Boolean
        Dim aBytes() As Byte = System.Text.Encoding.Default.GetBytes("" & sTexto)
        oArquivo.Write(aBytes, 0, aBytes.Length)
        oArquivo.Flush()
        Return True
    End Function

    ''' <summary>
    ''' Reads the next line from the stream's position into sLinha, without its line break, in the
    ''' program's text encoding; bFim turns True once the end of the file is reached.
    ''' </summary>
    Public Sub FGets(ByVal oArquivo As FileStream, ByRef sLinha As String, ByRef bFim As Boolean)
        Dim lBytes As New List(Of Byte)
        Dim iByte As Integer = oArquivo.ReadByte()
        While iByte >= 0 AndAlso iByte <> 10
            If iByte <> 13 Then lBytes.Add(CByte(iByte))
            iByte = oArquivo.ReadByte()
        End While
        sLinha = System.Text.Encoding.Default.GetString(lBytes.ToArray)
        bFim = (oArquivo.Position >= oArquivo.Length)
    End Sub

    ''' <summary>
    ''' Opens the existing sArquivo for reading and writing in oArquivo, trying again for up to
    ''' iEspera milliseconds while the file is in use; bFim tells whether it is empty. False when
    ''' it cannot be opened.
    ''' </summary>
    Public Function AbrirArquivo(ByVal sArquivo As String, ByRef oArquivo As FileStream, ByVal iEspera As Integer, ByRef bFim As Boolean) As Boolean
        Dim dLimite As Date = Date.Now.AddMilliseconds(iEspera)
        Do
            Try
                oArquivo = New FileStream(sArquivo, FileMode.Open, FileAccess.ReadWrite, FileShare.Read)
                bFim = (oArquivo.Length = 0)
                Return True
            Catch ex As IOException When Date.Now < dLimite AndAlso File.Exists(sArquivo)
                Threading.Thread.Sleep(100)
            Catch ex As Exception
                oArquivo = Nothing
                Return False
            End Try
        Loop
    End Function

    ''' <summary>
    ''' Deletes the files of sMascara (folder and pattern) written more than iDias days before
    ''' sData (yyyyMMdd; empty is today); cTipo "1" compares their creation date instead.
    ''' </summary>
    Public Sub EliminaLogs(ByVal sMascara As String, ByVal cTipo As Char, ByVal sData As String, ByVal iDias As Integer)
        Dim sPasta As String = Path.GetDirectoryName(sMascara)
        Dim dLimite As Date = If(String.IsNullOrEmpty(sData), Date.Today, New Data().SToD(sData)).AddDays(-iDias)
        If sPasta = String.Empty Then sPasta = "."
        If Not Directory.Exists(sPasta) Then Return
        For Each sArquivo As String In Directory.GetFiles(sPasta, Path.GetFileName(sMascara))
            If If(cTipo = "1"c, File.GetCreationTime(sArquivo), File.GetLastWriteTime(sArquivo)) < dLimite Then File.Delete(sArquivo)
        Next
    End Sub

End Class
