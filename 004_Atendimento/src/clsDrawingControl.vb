Imports System.Runtime.InteropServices


Public Module clsDrawingControl
#Region "API Declarations"
    ''' <summary>
    ''' The Boolean wParam is sent as 1 or 0, the on/off flag WM_SETREDRAW expects.
    ''' </summary>
    Private Declare Function SendMessage Lib "user32.dll" Alias "SendMessageA" (ByVal hWnd As IntPtr, ByVal Msg As Int32, _
                                                                        ByVal wParam As Boolean, ByVal lParam As IntPtr) As Int32
    Private Const WM_SETREDRAW As Int32 = 11
#End Region

#Region "Procedures"
    ''' <summary>
    ''' Resumes drawing for a specified control.
    ''' </summary>
    ''' <param name="Target">The control for which to resume drawing.</param>
    ''' <param name="Redraw">True to redraw the control after drawing is resumed; otherwise, false.</param>
    Public Sub ResumeDrawing(ByVal Target As System.Windows.Forms.Control, ByVal Redraw As Boolean)
        ' Resume drawing:
        SendMessage(Target.Handle, WM_SETREDRAW, True, 0)

        ' Erase anything drawn:
        If Redraw = True Then Target.Refresh()
    End Sub
    ''' <summary>
    ''' Suspends drawing for a specified control.
    ''' </summary>
    ''' <param name="Target">The control for which to suspend drawing.</param>
    Public Sub SuspendDrawing(ByVal Target As System.Windows.Forms.Control)
        ' The flag is not counted, so one ResumeDrawing undoes any number of suspends. Reading
        ' Handle creates the window if it does not exist yet.
        SendMessage(Target.Handle, WM_SETREDRAW, False, 0)
    End Sub
    ''' <summary>
    ''' Resumes drawing for a specified control.
    ''' </summary>
    ''' <param name="Target">The control for which to resume drawing.</param>
    Public Sub ResumeDrawing(ByVal Target As System.Windows.Forms.Control)
        ' Redraws by default, because changes made while suspended stay off screen until the
        ' control repaints.
        ResumeDrawing(Target, True)
    End Sub
#End Region

End Module
