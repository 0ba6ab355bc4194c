Imports System.Reflection
Imports System.Windows.Forms

Namespace P003

    ''' <summary>
    ''' Plays the user on the program's dialogs: while a call that opens them runs, the dialog on top
    ''' is handed to the test's answer, and keys reach a control through its own key handling.
    ''' </summary>
    Friend NotInheritable Class Tela

        ''' <summary>
        ''' Runs chamada; every 100 ms the newest visible form that is not already being answered, nor busy
        ''' with a click or key that P043.Passos posted, is handed to responder. Whatever is still open
        ''' after 90 s is closed, from the top, so a dialog nobody answers fails the test instead of hanging it.
        ''' </summary>
        Public Shared Function Durante(Of T)(ByVal chamada As Func(Of T), ByVal responder As Action(Of Form)) As T
            Dim iTiques As Integer = 0
            Dim lRespondendo As New HashSet(Of Form)
            Dim lFechando As New HashSet(Of Form)
            Using oTimer As New Timer With {.Interval = 100}
                AddHandler oTimer.Tick,
                    Sub()
                        iTiques += 1
                        Dim oTopo As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible)
                        If iTiques > 900 Then
                            ' One form a tick from the top, from the message loop: a box that a closing form asks for would stop the ticks.
                            If oTopo IsNot Nothing AndAlso lFechando.Add(oTopo) Then oTopo.BeginInvoke(New Action(Sub()
                                                                                                                    oTopo.Close()
                                                                                                                    lFechando.Remove(oTopo)
                                                                                                                End Sub))
                            Return
                        End If
                        ' A form whose posted click or key (P043.Passos) is still running waits for it, as a user waits for the screen.
                        If oTopo Is Nothing OrElse P043.Passos.Ocupada(oTopo) OrElse Not lRespondendo.Add(oTopo) Then Return
                        ' Answered from the message loop, not from the tick, so a dialog the answer
                        ' opens is answered in turn while the timer keeps running.
                        oTopo.BeginInvoke(New Action(Sub()
                                                         Try
                                                             If Not oTopo.IsDisposed AndAlso Not Carregando(oTopo) Then responder(oTopo)
                                                         Finally
                                                             lRespondendo.Remove(oTopo)
                                                         End Try
                                                     End Sub))
                    End Sub
                oTimer.Start()
                Return chamada()
            End Using
        End Function

        ''' <summary>
        ''' True while the form's own Load handler runs beneath this call: a screen is visible during its
        ''' Load, and its settings reads pump messages (ProPublicas.VerDadosInicial), so a tick can reach it
        ''' before Load has filled it. Durante and P043.Passos leave it for a later tick.
        ''' </summary>
        Public Shared Function Carregando(ByVal oForm As Form) As Boolean
            Return New Diagnostics.StackTrace().GetFrames().Any(Function(q) String.Equals(q.GetMethod().Name, oForm.GetType().Name & "_Load", StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>The control of that name on the form.</summary>
        Public Shared Function Controle(Of T As Control)(ByVal oForm As Form, ByVal sNome As String) As T
            Return CType(oForm.Controls.Find(sNome, True)(0), T)
        End Function

        ''' <summary>The button on the form (a message box's too) that gives that answer, or Nothing.</summary>
        Public Shared Function Botao(ByVal oControle As Control, ByVal eResposta As DialogResult) As Button
            For Each oFilho As Control In oControle.Controls
                If TypeOf oFilho Is Button AndAlso (CType(oFilho, Button).DialogResult = eResposta OrElse oFilho.Text.Replace("&", "") = eResposta.ToString) Then Return CType(oFilho, Button)
                Dim oAchado As Button = Botao(oFilho, eResposta)
                If oAchado IsNot Nothing Then Return oAchado
            Next
            Return Nothing
        End Function

        ''' <summary>The key pressed on the control, as its KeyDown handlers see it.</summary>
        Public Shared Sub Tecla(ByVal oControle As Control, ByVal eTecla As Keys)
            GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oControle, {New KeyEventArgs(eTecla)})
        End Sub

    End Class

End Namespace
