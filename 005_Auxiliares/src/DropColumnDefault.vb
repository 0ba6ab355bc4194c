''' <summary>
''' One column to drop from a table. StringSQL drops each listed column that still exists, first
''' dropping the default constraint bound to it, which SQL Server would not let the column go
''' with. The constraint's name is read from the catalog into @SQL, which the batch that runs this
''' text must declare (Script.Alteracao does).
''' </summary>
Public Class DropColumnDefault

    Public Property Coluna As String

    Public Sub New(ByVal sColuna As String)
        Coluna = sColuna
    End Sub

    Public Shared Function StringSQL(ByVal sTabela As String, ByVal lColunas As List(Of DropColumnDefault)) As String
        Dim sTab As String = sTabela.ToUpper
        Dim sRet As String = String.Empty
        Dim sColuna As String

        For Each c As DropColumnDefault In lColunas
            sColuna = "SELECT DEFAULT_OBJECT_ID FROM SYS.COLUMNS WHERE NAME = '" & c.Coluna & "' AND " & vbCrLf &
                      "                  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = '" & sTab & "')"
            sRet &= " IF EXISTS (" & sColuna & ") " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    "     SELECT @SQL = '' " & vbCrLf &
                    "     SELECT @SQL = 'ALTER TABLE " & sTab & " DROP CONSTRAINT ' + NAME FROM SYS.OBJECTS WHERE OBJECT_ID = (" & sColuna & ") " & vbCrLf &
                    "     IF @SQL <> '' EXEC (@SQL) " & vbCrLf &
                    "     ALTER TABLE " & sTab & " DROP COLUMN " & c.Coluna & vbCrLf &
                    " END " & vbCrLf
        Next

        Return sRet
    End Function

End Class
