Imports System.Diagnostics
Imports System.Windows.Forms

''' <summary>
''' The keyboard as a user works it: keys go through the display (xdotool) to the form's window, and from there
''' to the control that holds the form's focus, modifiers held as typed. They are sent to the window rather than
''' through the display's input focus: with no window manager, a window given that focus stays Mono's active form,
''' and Mono then refuses to close any other form (a save's notice) while a modal one is active.
''' </summary>
Public NotInheritable Class Teclado

    ''' <summary>Types sTexto on oForm's window.</summary>
    Public Shared Sub Digita(ByVal oForm As Form, ByVal sTexto As String)
        Executa("type", "--window", oForm.Handle.ToInt64().ToString, "--delay", "40", sTexto)
    End Sub

    ''' <summary>Presses each key of aTeclas in turn on oForm's window, in xdotool's names: "Return", "F12", "alt+e".</summary>
    Public Shared Sub Tecla(ByVal oForm As Form, ByVal ParamArray aTeclas() As String)
        Executa({"key", "--window", oForm.Handle.ToInt64().ToString, "--delay", "40"}.Concat(aTeclas).ToArray())
    End Sub

    Private Shared Sub Executa(ByVal ParamArray aArgumentos() As String)
        Dim oInicio As New ProcessStartInfo("xdotool", String.Join(" ", aArgumentos.Select(Function(s) """" & s.Replace("""", "\""") & """"))) With {
            .UseShellExecute = False, .RedirectStandardError = True}
        Using oProcesso As Process = Process.Start(oInicio)
            While Not oProcesso.WaitForExit(10)
                Application.DoEvents()
            End While
            If oProcesso.ExitCode <> 0 Then Throw New InvalidOperationException("xdotool " & oInicio.Arguments & ": " & oProcesso.StandardError.ReadToEnd)
        End Using
        ' The keys are in the display's queue: the screen handles them before the test goes on.
        Dim oFim As Date = Now.AddMilliseconds(300)
        While Now < oFim
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

End Class
