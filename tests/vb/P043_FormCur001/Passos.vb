Imports System.Reflection
Imports Xunit

Namespace P043

    ''' <summary>
    ''' Plays a user through a screen the program opens with ShowDialog: every 100 ms the form on top
    ''' goes to the current step, which returns True once it has acted. A step that fails, or a run
    ''' still open after 90 s, ends every dialog through its DialogResult (so no validation runs on
    ''' the way out) and fails the test.
    ''' </summary>
    Friend NotInheritable Class Passos

        ''' <summary>
        ''' Forms whose click or key, posted by Clica or Tecla, has not returned yet. The screen's handler
        ''' may pump messages while it works (THGenericExecSqlNonQuery waits with DoEvents), and the next
        ''' step must not act on that form before it returns, as a user waits for the screen; a dialog the
        ''' handler opens is on top and goes to the next step.
        ''' </summary>
        Private Shared ReadOnly lsOcupados As New HashSet(Of Form)

        Public Shared Sub Executar(ByVal chamada As Action, ByVal ParamArray aPassos() As Func(Of Form, Boolean))
            Dim iPasso As Integer = 0
            Dim iTiques As Integer = 0
            Dim bOcupado As Boolean = False
            Dim oErro As Exception = Nothing
            Using oTimer As New Timer With {.Interval = 100}
                AddHandler oTimer.Tick,
                    Sub()
                        iTiques += 1
                        Dim lsAbertos As List(Of Form) = Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible).ToList
                        If lsAbertos.Count = 0 Then Return
                        If oErro IsNot Nothing OrElse iTiques > 900 Then
                            For Each oForm As Form In Enumerable.Reverse(lsAbertos)
                                If oForm.Modal Then oForm.DialogResult = DialogResult.Cancel
                            Next
                        ElseIf Not bOcupado AndAlso iPasso < aPassos.Length AndAlso Not Ocupada(lsAbertos.Last) AndAlso Not P003.Tela.Carregando(lsAbertos.Last) Then
                            bOcupado = True
                            Try
                                If aPassos(iPasso)(lsAbertos.Last) Then iPasso += 1
                            Catch ex As Exception
                                oErro = ex
                            Finally
                                bOcupado = False
                            End Try
                        End If
                    End Sub
                oTimer.Start()
                Try
                    chamada()
                Finally
                    lsOcupados.Clear()
                End Try
            End Using
            If oErro IsNot Nothing Then Throw New Exception("Passo " & (iPasso + 1) & ": " & oErro.Message, oErro)
            Assert.Equal(aPassos.Length, iPasso)
        End Sub

        ''' <summary>A step for a form of type T.</summary>
        Public Shared Function Em(Of T As Form)(ByVal acao As Action(Of T)) As Func(Of Form, Boolean)
            Return Function(oTopo)
                       If Not TypeOf oTopo Is T Then Return False
                       acao(CType(oTopo, T))
                       Return True
                   End Function
        End Function

        ''' <summary>A step that answers the message box showing sTexto with the button captioned sBotao.</summary>
        Public Shared Function Responde(ByVal sTexto As String, ByVal sBotao As String) As Func(Of Form, Boolean)
            Return Function(oTopo)
                       If Mensagem(oTopo) Is Nothing Then Return False
                       Assert.Equal(sTexto, Mensagem(oTopo))
                       oTopo.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = sBotao).PerformClick()
                       Return True
                   End Function
        End Function

        ''' <summary>The text of a message box (Mono keeps it in the box's own field); Nothing for any other form.</summary>
        Public Shared Function Mensagem(ByVal oTopo As Form) As String
            Dim oCampo As FieldInfo = oTopo.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Return If(oCampo Is Nothing, Nothing, CStr(oCampo.GetValue(oTopo)))
        End Function

        ''' <summary>The control of that name on the form.</summary>
        Public Shared Function Controle(Of T As Control)(ByVal oForm As Form, ByVal sNome As String) As T
            Return CType(oForm.Controls.Find(sNome, True)(0), T)
        End Function

        ''' <summary>Clicks the button once the step has returned, so a dialog it opens goes to the next step.</summary>
        Public Shared Sub Clica(ByVal oForm As Form, ByVal sBotao As String)
            Ocupado(oForm, Sub() Controle(Of Button)(oForm, sBotao).PerformClick())
        End Sub

        ''' <summary>The key pressed on the control, through its own key handling, once the step has returned.</summary>
        Public Shared Sub Tecla(ByVal oControle As Control, ByVal eTecla As Keys)
            Ocupado(oControle, Sub() GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oControle, {New KeyEventArgs(eTecla)}))
        End Sub

        ''' <summary>True while a click or key posted to the form by Clica or Tecla has not returned.</summary>
        Public Shared Function Ocupada(ByVal oForm As Form) As Boolean
            Return lsOcupados.Contains(oForm)
        End Function

        ''' <summary>Posts the action to the control's form, which counts as busy until the action returns.</summary>
        Private Shared Sub Ocupado(ByVal oControle As Control, ByVal acao As Action)
            Dim oForm As Form = oControle.FindForm()
            lsOcupados.Add(oForm)
            oControle.BeginInvoke(New Action(Sub()
                                                 Try
                                                     acao()
                                                 Finally
                                                     lsOcupados.Remove(oForm)
                                                 End Try
                                             End Sub))
        End Sub

    End Class

End Namespace
