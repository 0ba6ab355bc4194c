Imports System.IO

''' <summary>
''' Reads and writes the settings files (Dados.cfg, online.ini): [Section] lines followed by
''' Key=Value lines. Sections and keys are matched without regard to case.
''' </summary>
Public Class ClassINI

    ''' <summary>
    ''' sModo "R" reads the key into sValor, which keeps its value when the key is absent; "W" writes
    ''' sValor; "RW" reads, and writes sValor when the key is absent, so the file gets the default.
    ''' </summary>
    Public Sub VarIni(ByVal sSecao As String, ByVal sChave As String, ByRef sValor As String, ByVal sArquivo As String, Optional ByVal sModo As String = "R")
        Dim lLinhas As New List(Of String)
        Dim iSecao As Integer = -1
        Dim iChave As Integer = -1
        Dim iFim As Integer
        Dim sLinha As String

        If File.Exists(sArquivo) Then lLinhas.AddRange(File.ReadAllLines(sArquivo))

        For i As Integer = 0 To lLinhas.Count - 1
            sLinha = lLinhas(i).Trim
            If sLinha.StartsWith("[") AndAlso sLinha.EndsWith("]") Then
                If iSecao >= 0 Then Exit For
                If String.Equals(sLinha.Substring(1, sLinha.Length - 2).Trim, sSecao, StringComparison.OrdinalIgnoreCase) Then iSecao = i
            ElseIf iSecao >= 0 AndAlso sLinha.Contains("=") Then
                If String.Equals(sLinha.Substring(0, sLinha.IndexOf("=")).Trim, sChave, StringComparison.OrdinalIgnoreCase) Then
                    iChave = i
                    Exit For
                End If
            End If
        Next

        sModo = ("" & sModo).ToUpper
        If sModo.Contains("R") AndAlso iChave >= 0 Then
            sLinha = lLinhas(iChave)
            sValor = sLinha.Substring(sLinha.IndexOf("=") + 1).Trim
            Return
        End If
        If Not sModo.Contains("W") Then Return

        If iChave >= 0 Then
            lLinhas(iChave) = sChave & "=" & sValor
        ElseIf iSecao >= 0 Then
            iFim = iSecao + 1
            While iFim < lLinhas.Count AndAlso Not lLinhas(iFim).Trim.StartsWith("[")
                iFim += 1
            End While
            While iFim > iSecao + 1 AndAlso lLinhas(iFim - 1).Trim = String.Empty
                iFim -= 1
            End While
            lLinhas.Insert(iFim, sChave & "=" & sValor)
        Else
            lLinhas.Add("[" & sSecao & "]")
            lLinhas.Add(sChave & "=" & sValor)
        End If
        File.WriteAllLines(sArquivo, lLinhas)
    End Sub

End Class
