Imports System.Diagnostics
Imports System.Windows.Forms

''' <summary>
''' The keyboard as a user works it: keys go through the display (xdotool) to the window that holds the
''' input focus, and from there to the control that holds the form's focus, modifiers held as typed.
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

    Private Shared Sub Executa(ByVal oForm As Form, ByVal ParamArray aArgumentos() As String)
        Espera(Process.Start("xdotool", "windowfocus --sync " & oForm.Handle.ToInt64()))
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
