Imports System.Reflection

''' <summary>
''' Window messages the forms send to their own controls. SendMessage hands the message to the
''' control's own message handling, as Windows hands it to the window's procedure, and returns the
''' result the control sets.
''' </summary>
Public Class clsWin32

    Private Shared ReadOnly _oWndProc As MethodInfo = GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance)

    ''' <summary>Sends Msg with its two parameters to the control of hWnd; zero when no control of the program has that handle.</summary>
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As IntPtr
        Dim oControle As Control = Control.FromHandle(hWnd)
        If oControle Is Nothing Then Return IntPtr.Zero
        Dim aArgumentos() As Object = {Message.Create(hWnd, Msg, New IntPtr(wParam), New IntPtr(lParam))}
        _oWndProc.Invoke(oControle, aArgumentos)
        Return CType(aArgumentos(0), Message).Result
    End Function

    ''' <summary>iBaixo in the low word and iAlto in the high word of one parameter, as MAKELPARAM packs them.</summary>
    Public Shared Function MakeParam(ByVal iBaixo As Integer, ByVal iAlto As Integer) As Integer
        Return (iAlto << 16) Or (iBaixo And &HFFFF)
    End Function

    ''' <summary>SendMessage with the message number unsigned, as the C# screens write it.</summary>
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As UInteger, ByVal wParam As Integer, ByVal lParam As Integer) As IntPtr
        Return SendMessage(hWnd, CInt(Msg), wParam, lParam)
    End Function

End Class
