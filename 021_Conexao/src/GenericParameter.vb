''' <summary>
''' Holds named query parameters as two parallel lists, where position i in the names always pairs
''' with position i in the values. Every add and remove touches both lists, so they stay the same
''' length. Names may repeat, and a read past the end returns an empty string instead of failing.
''' </summary>
Public Class GenericParameter

    Public Sub New() : End Sub

    Private ListOfParameters As New List(Of String)

    Private ListOfValues As New List(Of Object)

    Public Sub AddWithValue(ByVal ParamName As String, ByVal ParamValue As Object)

        ListOfParameters.Add(ParamName)
        ' A value never set (Nothing) goes to the database as NULL, as SqlClient does not send Nothing.
        ListOfValues.Add(If(ParamValue, DBNull.Value))


    End Sub

    Public Sub Remove()
        ' Removes only the last pair added, and does nothing when the list is empty.
        If ListOfParameters.Count - 1 > -1 Then

            ListOfParameters.RemoveAt(ListOfParameters.Count - 1)
            ListOfValues.RemoveAt(ListOfValues.Count - 1)


        End If
    End Sub

    Public Sub RemoveAll()

        ListOfParameters.Clear()
        ListOfValues.Clear()


    End Sub

    Public Sub RemoveAt(ByVal ParamName As String)
        Try
            If ListOfParameters.IndexOf(ParamName) > -1 Then

                ' The value goes first because both indexes come from the names list, and removing
                ' the name first would shift that lookup. Only the first matching name is removed.
                ListOfValues.RemoveAt(ListOfParameters.IndexOf(ParamName))
                ListOfParameters.RemoveAt(ListOfParameters.IndexOf(ParamName))

            End If

        Catch ex As Exception

            Throw ex

        End Try
    End Sub

    Public Sub RemoveAt(ByVal ParamIndex As Integer)
        ' Only the upper bound is checked, so a negative index reaches List.RemoveAt, which throws
        ' ArgumentOutOfRangeException.
        If ListOfParameters.Count - 1 >= ParamIndex Then
            ListOfParameters.RemoveAt(ParamIndex)
            ListOfValues.RemoveAt(ParamIndex)
        End If
    End Sub

    Public Sub Clear()

        Me.RemoveAll()
    End Sub

    Default Public ReadOnly Property ItemValue(ByVal Index As Integer) As Object
        Get
            If ListOfValues.Count - 1 >= Index Then
                Return ListOfValues.Item(Index)
            Else
                Return ""
            End If

        End Get
    End Property

    Public ReadOnly Property ItemName(ByVal index As Integer) As String
        Get
            If ListOfParameters.Count - 1 >= index Then
                Return ListOfParameters(index)
            Else
                Return ""
            End If


        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return ListOfParameters.Count
        End Get
    End Property

End Class
