Imports System.IO

''' <summary>
''' Reads and writes the settings files (Dados.cfg, online.ini): [Section] lines followed by
''' Key=Value lines. Sections and keys are matched without regard to case, and so is the file's name,
''' as the Windows profile functions find it: the code names one file in several cases.
''' </summary>
Public Class ClassINI

    ''' <summary>
    ''' One call at a time, as the Windows profile functions serialise theirs: the program's threads read and write
    ''' online.ini together, and Mono refuses a file that another thread has open (sharing violation).
    ''' </summary>
    Private Shared ReadOnly oTrava As New Object

    ''' <summary>
    ''' sModo "R" reads the key into sValor, which keeps its value when the key is absent; "W" writes
    ''' sValor; "RW" reads, and writes sValor when the key is absent, so the file gets the default.
    ''' Read with no key, sValor gets the names of the section's keys, each ended by a null character.
    ''' </summary>
    Public Sub VarIni(ByVal sSecao As String, ByVal sChave As String, ByRef sValor As String, ByVal sArquivo As String, Optional ByVal sModo As String = "R")
        Dim lLinhas As New List(Of String)
        Dim iSecao As Integer = -1
        Dim iChave As Integer = -1
        Dim iFim As Integer
        Dim sLinha As String
        Dim sChaves As String = String.Empty

        SyncLock oTrava
            sArquivo = Existente(sArquivo)
            If File.Exists(sArquivo) Then lLinhas.AddRange(File.ReadAllLines(sArquivo))

            For i As Integer = 0 To lLinhas.Count - 1
                sLinha = lLinhas(i).Trim
                If sLinha.StartsWith("[") AndAlso sLinha.EndsWith("]") Then
                    If iSecao >= 0 Then Exit For
                    If String.Equals(sLinha.Substring(1, sLinha.Length - 2).Trim, sSecao, StringComparison.OrdinalIgnoreCase) Then iSecao = i
                ElseIf iSecao >= 0 AndAlso sLinha.Contains("=") Then
                    If sChave Is Nothing Then sChaves &= sLinha.Substring(0, sLinha.IndexOf("=")).Trim & vbNullChar
                    If String.Equals(sLinha.Substring(0, sLinha.IndexOf("=")).Trim, sChave, StringComparison.OrdinalIgnoreCase) Then
                        iChave = i
                        Exit For
                    End If
                End If
            Next

            sModo = ("" & sModo).ToUpper
            If sModo.Contains("R") AndAlso sChave Is Nothing AndAlso iSecao >= 0 Then
                sValor = sChaves
                Return
            End If
            If sModo.Contains("R") AndAlso iChave >= 0 Then
                sLinha = lLinhas(iChave)
                sValor = sLinha.Substring(sLinha.IndexOf("=") + 1).Trim
                ' As the Windows profile functions read it, a value written between quotes (the database
                ' settings screen writes them so) comes back without them.
                If sValor.Length >= 2 AndAlso (sValor(0) = """"c OrElse sValor(0) = "'"c) AndAlso sValor(sValor.Length - 1) = sValor(0) Then sValor = sValor.Substring(1, sValor.Length - 2)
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
        End SyncLock
    End Sub

    ''' <summary>VarIni, telling whether the key stands in the file or was written.</summary>
    Public Function VarInis(ByVal INIsecao As String, ByVal INIchave As String, ByRef INIvalor As String, ByVal FileName As String, Optional ByVal Acao As String = "R") As Boolean
        If INIchave Is Nothing Then
            ' No key reads the names of the section's keys, each ended by a null character.
            Dim sLista As String = String.Empty
            Dim bSecao As Boolean = False
            SyncLock oTrava
                FileName = Existente(FileName)
                If File.Exists(FileName) Then
                    For Each sLinha As String In File.ReadAllLines(FileName)
                        sLinha = sLinha.Trim
                        If sLinha.StartsWith("[") AndAlso sLinha.EndsWith("]") Then
                            bSecao = String.Equals(sLinha.Substring(1, sLinha.Length - 2).Trim, INIsecao, StringComparison.OrdinalIgnoreCase)
                        ElseIf bSecao AndAlso sLinha.Contains("=") Then
                            sLista &= sLinha.Substring(0, sLinha.IndexOf("=")).Trim & vbNullChar
                        End If
                    Next
                End If
            End SyncLock
            INIvalor = sLista
            Return sLista <> String.Empty
        End If
        Dim sLido As String = Nothing
        VarIni(INIsecao, INIchave, sLido, FileName, "R")
        VarIni(INIsecao, INIchave, INIvalor, FileName, Acao)
        Return sLido IsNot Nothing OrElse ("" & Acao).ToUpper.Contains("W")
    End Function

    ''' <summary>The older name of DelChave, under which the start clears the Online keys.</summary>
    Public Sub oldDelChave(ByVal sSecao As String, ByVal sChave As String, ByVal sArquivo As String)
        DelChave(sSecao, sChave, sArquivo)
    End Sub

    ''' <summary>Takes the key out of its section; the rest of the file stays as it was.</summary>
    Public Sub DelChave(ByVal sSecao As String, ByVal sChave As String, ByVal sArquivo As String)
        SyncLock oTrava
            sArquivo = Existente(sArquivo)
            If Not File.Exists(sArquivo) Then Return
            Dim lLinhas As New List(Of String)(File.ReadAllLines(sArquivo))
            Dim bSecao As Boolean = False
            Dim sLinha As String
            For i As Integer = 0 To lLinhas.Count - 1
                sLinha = lLinhas(i).Trim
                If sLinha.StartsWith("[") AndAlso sLinha.EndsWith("]") Then
                    If bSecao Then Return
                    bSecao = String.Equals(sLinha.Substring(1, sLinha.Length - 2).Trim, sSecao, StringComparison.OrdinalIgnoreCase)
                ElseIf bSecao AndAlso sLinha.Contains("=") AndAlso String.Equals(sLinha.Substring(0, sLinha.IndexOf("=")).Trim, sChave, StringComparison.OrdinalIgnoreCase) Then
                    lLinhas.RemoveAt(i)
                    File.WriteAllLines(sArquivo, lLinhas)
                    Return
                End If
            Next
        End SyncLock
    End Sub

    ''' <summary>Takes the section out with all its keys; the rest of the file stays as it was.</summary>
    Public Sub DelSecao(ByVal sSecao As String, ByVal sArquivo As String)
        SyncLock oTrava
            sArquivo = Existente(sArquivo)
            If Not File.Exists(sArquivo) Then Return
            Dim lLinhas As New List(Of String)
            Dim bSecao As Boolean = False
            Dim sLinha As String
            For Each sOriginal As String In File.ReadAllLines(sArquivo)
                sLinha = sOriginal.Trim
                If sLinha.StartsWith("[") AndAlso sLinha.EndsWith("]") Then bSecao = String.Equals(sLinha.Substring(1, sLinha.Length - 2).Trim, sSecao, StringComparison.OrdinalIgnoreCase)
                If Not bSecao Then lLinhas.Add(sOriginal)
            Next
            File.WriteAllLines(sArquivo, lLinhas)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Puts the lines of the section ("Key=Value", as they stand, comments and blank lines left out)
    ''' into aLinhas, after clearing it when bLimpar is set. True when the section stands in the file.
    ''' </summary>
    Public Function oldLerSecao(ByVal sSecao As String, ByRef aLinhas As ArrayList, ByVal sArquivo As String, ByVal bLimpar As Boolean) As Boolean
        Dim bSecao As Boolean = False
        Dim bAchou As Boolean = False
        Dim sLinha As String
        If bLimpar Then aLinhas.Clear()
        SyncLock oTrava
            sArquivo = Existente(sArquivo)
            If Not File.Exists(sArquivo) Then Return False
            For Each sOriginal As String In File.ReadAllLines(sArquivo)
                sLinha = sOriginal.Trim
                If sLinha.StartsWith("[") AndAlso sLinha.EndsWith("]") Then
                    If bSecao Then Exit For
                    bSecao = String.Equals(sLinha.Substring(1, sLinha.Length - 2).Trim, sSecao, StringComparison.OrdinalIgnoreCase)
                    bAchou = bAchou OrElse bSecao
                ElseIf bSecao AndAlso sLinha <> String.Empty AndAlso Not sLinha.StartsWith(";") Then
                    aLinhas.Add(sLinha)
                End If
            Next
        End SyncLock
        Return bAchou
    End Function

    ''' <summary>sArquivo, or where it doesn't stand, the file of its folder whose name differs from it only in case.</summary>
    Private Shared Function Existente(ByVal sArquivo As String) As String
        If String.IsNullOrEmpty(sArquivo) OrElse File.Exists(sArquivo) Then Return sArquivo
        Dim sPasta As String = Path.GetDirectoryName(Path.GetFullPath(sArquivo))
        If Not Directory.Exists(sPasta) Then Return sArquivo
        Return If(Directory.GetFiles(sPasta).FirstOrDefault(Function(s) String.Equals(Path.GetFileName(s), Path.GetFileName(sArquivo), StringComparison.OrdinalIgnoreCase)), sArquivo)
    End Function

    ''' <summary>DelSecao under the name the layout screens call.</summary>
    Public Sub oldDelSecao(ByVal sSecao As String, ByVal sArquivo As String)
        DelSecao(sSecao, sArquivo)
    End Sub

End Class

''' <summary>The settings file class under the name the customer screens declare it.</summary>
Public Class VarInis
    Inherits ClassINI
End Class
