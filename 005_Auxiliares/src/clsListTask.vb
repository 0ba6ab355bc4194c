' Runs named actions on the thread pool and keeps one Task per name in a dictionary, so a name can
' be reused only after its earlier action has finished. AddTask first calls RemoveTask, which
' drops the entry only if its task is completed. It then uses ContainsTask to decide whether to
' start oAction.
Imports System.Threading

Public Class clsListTask

    ''' <summary>
    ''' Keyed by task name; an entry stays until RemoveTask finds its task completed.
    ''' </summary>
    Private ReadOnly dicTasks As New Dictionary(Of String, Threading.Tasks.Task)

    Public Function AddTask(ByVal sNameTask As String, ByVal oAction As Action) As Boolean
        AddTask = False
        Try
            ' Any task that has not completed blocks a new one, and then AddTask returns False
            ' without starting oAction. Only completed tasks are dropped from the dictionary.
            RemoveTask(sNameTask)
            If ContainsTask(sNameTask) Is Nothing Then
                ' StartNew starts oAction at once; an exception thrown inside oAction is stored in
                ' the Task and is not raised here.
                dicTasks.Add(sNameTask, Task.Factory.StartNew(oAction))
                AddTask = True
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns the stored Task as Object, or Nothing if the name is absent or the scan fails; the
    ''' scan runs over a ToList copy.
    ''' </summary>
    Public Function ContainsTask(ByVal sNameTask As String) As Object
        Dim oRet As Object = Nothing
        Try
            For Each Msg In dicTasks.ToList
                If sNameTask = Msg.Key Then
                    oRet = Msg.Value
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
        Return oRet
    End Function

    ''' <summary>
    ''' An unknown name or a still-running task leaves the dictionary unchanged.
    ''' </summary>
    Public Sub RemoveTask(ByVal sNameTask As String)
        Try
            For Each Msg In dicTasks.ToList
                If sNameTask = Msg.Key Then
                    If Msg.Value.IsCompleted Then
                        dicTasks.Remove(Msg.Key)
                    End If
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

End Class
