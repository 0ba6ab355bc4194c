Imports System.Diagnostics
Imports System.Windows.Forms

''' <summary>
''' The keyboard and mouse as a user works them: keys go through the display (xdotool) to the window that holds the
''' input focus, and from there to the control that holds the form's focus, modifiers held as typed; a click lands
''' where the control is drawn.
''' </summary>
Public NotInheritable Class Teclado

    ''' <summary>Types sTexto on oForm's window.</summary>
    Public Shared Sub Digita(ByVal oForm As Form, ByVal sTexto As String)
        Executa(oForm, "type", "--delay", "40", sTexto)
    End Sub

    ''' <summary>Presses each key of aTeclas in turn on oForm's window, in xdotool's names: "Return", "F12", "alt+e".</summary>
    Public Shared Sub Tecla(ByVal oForm As Form, ByVal ParamArray aTeclas() As String)
        Executa(oForm, {"key", "--delay", "40"}.Concat(aTeclas).ToArray())
    End Sub

    ''' <summary>
    ''' As Tecla, but returns at once: the keys wait in the display's queue for the screen's own message loop, which
    ''' hands a control's dialog keys to its container (Enter in a grid cell's editing box reaches the grid), as Tecla's
    ''' DoEvents does not.
    ''' </summary>
    Public Shared Sub Envia(ByVal oForm As Form, ByVal ParamArray aTeclas() As String)
        Process.Start("xdotool", "windowfocus --sync " & oForm.Handle.ToInt64() & " key --delay 40 " & String.Join(" ", aTeclas)).Dispose()
    End Sub

    ''' <summary>Clicks, through the display, the middle of oArea (in oControle's client coordinates: a grid's cell rectangle, or its ClientRectangle).</summary>
    Public Shared Sub Clica(ByVal oControle As Control, ByVal oArea As Drawing.Rectangle)
        Dim oPonto As Drawing.Point = oControle.PointToScreen(New Drawing.Point(oArea.X + oArea.Width \ 2, oArea.Y + oArea.Height \ 2))
        ' The click itself gives the window the focus, as the user's does: no window focus first.
        Executa(Nothing, "mousemove", "--sync", CStr(oPonto.X), CStr(oPonto.Y), "click", "1")
    End Sub

    Private Shared Sub Executa(ByVal oForm As Form, ByVal ParamArray aArgumentos() As String)
        If oForm IsNot Nothing Then Espera(Process.Start("xdotool", "windowfocus --sync " & oForm.Handle.ToInt64()))
        Espera(Process.Start("xdotool", String.Join(" ", aArgumentos.Select(Function(s) """" & s.Replace("""", "\""") & """"))))
        ' The keys are in the display's queue: the screen handles them before the test goes on.
        Dim oFim As Date = Now.AddMilliseconds(300)
        While Now < oFim
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    Private Shared Sub Espera(ByVal oProcesso As Process)
        Using oProcesso
            While Not oProcesso.WaitForExit(10)
                Application.DoEvents()
            End While
            If oProcesso.ExitCode <> 0 Then Throw New InvalidOperationException("xdotool " & oProcesso.StartInfo.Arguments & ": " & oProcesso.ExitCode)
        End Using
    End Sub

End Class
