''' <summary>
''' One table to drop. With bExiste the drop is guarded by a catalog check, so the script can run
''' again once the table is gone.
''' </summary>
Public Class DropTable

    Public Property Tabela As String
    Public Property Existe As Boolean

    Public Sub New(ByVal sTabela As String, ByVal bExiste As Boolean)
        Tabela = sTabela
        Existe = bExiste
    End Sub

    Public Shared Function StringSQL(ByVal lTabelas As List(Of DropTable)) As String
        Dim sRet As String = String.Empty

        For Each t As DropTable In lTabelas
            If t.Existe Then sRet &= " IF EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = '" & t.Tabela.ToUpper & "') " & vbCrLf
            sRet &= " BEGIN " & vbCrLf &
                    "     DROP TABLE " & t.Tabela.ToUpper & vbCrLf &
                    " END " & vbCrLf
        Next

        Return sRet
    End Function

End Class
