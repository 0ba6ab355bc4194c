''' <summary>
''' One row of a seed script: its columns with their values as SQL text (text carries its own
''' quotes, GETDATE() and @CODLOJA go bare) and the condition that finds the row. StringInsert
''' inserts each row that its condition, joined to the list's condition, does not find. With
''' bSomenteInsere a row already there is kept as it is; without it, it is updated to the values.
''' </summary>
Public Class UpdateInsertDefault

    Private ReadOnly _lColunas As New List(Of KeyValuePair(Of String, String))
    Private ReadOnly _lCondicao As New List(Of String)

    Public Sub AddRegistro(ByVal sColuna As String, ByVal sValor As String, Optional ByVal sCondicao As String = "")
        _lColunas.Add(New KeyValuePair(Of String, String)(sColuna, sValor))
        If sCondicao <> String.Empty Then _lCondicao.Add("(" & sCondicao & ")")
    End Sub

    Public Shared Function StringInsert(ByVal sTabela As String, ByVal sCondicao As String, ByVal bSomenteInsere As Boolean, ByVal lRegistros As List(Of UpdateInsertDefault)) As String
        Dim sRet As String = String.Empty
        Dim lWhere As List(Of String)
        Dim sWhere As String

        For Each r As UpdateInsertDefault In lRegistros
            lWhere = New List(Of String)
            If sCondicao <> String.Empty Then lWhere.Add("(" & sCondicao & ")")
            lWhere.AddRange(r._lCondicao)
            sWhere = String.Join(" AND ", lWhere)

            If sWhere <> String.Empty Then
                sRet &= " IF NOT EXISTS (SELECT * FROM " & sTabela & " WHERE " & sWhere & ") " & vbCrLf
            End If
            sRet &= " BEGIN " & vbCrLf &
                    "     INSERT INTO " & sTabela & " (" & String.Join(", ", r._lColunas.Select(Function(c) c.Key)) & ") " & vbCrLf &
                    "     VALUES (" & String.Join(", ", r._lColunas.Select(Function(c) c.Value)) & ") " & vbCrLf &
                    " END " & vbCrLf
            If Not bSomenteInsere AndAlso sWhere <> String.Empty Then
                sRet &= " ELSE " & vbCrLf &
                        " BEGIN " & vbCrLf &
                        "     UPDATE " & sTabela & " SET " & String.Join(", ", r._lColunas.Select(Function(c) c.Key & " = " & c.Value)) & vbCrLf &
                        "     WHERE " & sWhere & vbCrLf &
                        " END " & vbCrLf
            End If
        Next

        Return sRet
    End Function

End Class
