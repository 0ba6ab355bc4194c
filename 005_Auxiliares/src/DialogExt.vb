Imports System.Runtime.CompilerServices

Module DialogExt

    <Extension> _
    Public Async Function ShowDialogAsync(ByVal this As Form) As Task(Of DialogResult)
        ' Yield hands control back to the caller before ShowDialog blocks. A form that is already
        ' disposed returns OK.
        Await Task.Yield()
        If this.IsDisposed Then
            Return DialogResult.OK
        Else
            Return this.ShowDialog()
        End If
    End Function

End Module
