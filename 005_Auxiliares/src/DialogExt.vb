Imports System.Runtime.CompilerServices

Module DialogExt

    <Extension> _
    Public Async Function ShowDialogAsync(ByVal this As Form) As Task(Of DialogResult)
        ' Yield hands control back to the caller before ShowDialog blocks. A form that is already
        ' disposed returns OK. The screen that had the keyboard gets it back when the dialog closes,
        ' as Windows gives it back to the active window: Mono with no window manager has none, and
        ' left the keyboard with the closed dialog.
        Await Task.Yield()
        If this.IsDisposed Then
            Return DialogResult.OK
        Else
            Dim oTela As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.ContainsFocus)
            Dim drResult As DialogResult = this.ShowDialog()
            If oTela IsNot Nothing AndAlso Not oTela.ContainsFocus Then oTela.Focus()
            Return drResult
        End If
    End Function

End Module
