''' <summary>
''' One column of a table script: its name and its SQL definition. StringCreate builds the whole
''' script of a table from a list of them: the table is created when it is absent, else each
''' missing column is added, and the primary key is added when no key of that name exists.
''' </summary>
Public Class CreateTableDefault

    Public Property Coluna As String
    Public Property Definicao As String

    Public Sub New(ByVal sColuna As String, ByVal sDefinicao As String)
        Coluna = sColuna
        Definicao = sDefinicao
    End Sub

    Public Shared Function StringCreate(ByVal sTabela As String, ByVal sChave As String, ByVal lColunas As List(Of CreateTableDefault)) As String
        Dim sTab As String = sTabela.ToUpper
        Dim sRet As String

        sRet = " IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = '" & sTab & "') " & vbCrLf &
               " BEGIN " & vbCrLf &
               "     CREATE TABLE " & sTab & " ( " & vbCrLf &
               String.Join(", " & vbCrLf, lColunas.Select(Function(c) vbTab & c.Coluna & " " & c.Definicao)) & ") " & vbCrLf &
               " END " & vbCrLf &
               " ELSE " & vbCrLf &
               " BEGIN " & vbCrLf

        For Each c As CreateTableDefault In lColunas
            sRet &= "     IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE NAME = '" & c.Coluna & "' AND " & vbCrLf &
                    "                    OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = '" & sTab & "')) " & vbCrLf &
                    "         ALTER TABLE " & sTab & " ADD " & c.Coluna & " " & c.Definicao & vbCrLf
        Next

        sRet &= " END " & vbCrLf

        If Not String.IsNullOrWhiteSpace(sChave) Then
            sRet &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = '" & sTab & "_PK') " & vbCrLf &
                    "     ALTER TABLE " & sTab & " ADD CONSTRAINT " & sTab & "_PK PRIMARY KEY (" & sChave & ") " & vbCrLf
        End If

        Return sRet
    End Function

End Class
