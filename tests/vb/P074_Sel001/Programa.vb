Imports System.Data.SqlClient
Imports System.IO
Imports Almevik
Imports Auxiliares
Imports Conexao
Imports Tests.P021Banco
Imports Xunit

Namespace P074

    ''' <summary>
    ''' The program as the menu leaves it before it opens a screen: a working folder whose Dados.cfg
    ''' points at the stand-in's LOJA database (ciphered as the program writes it), the store code and
    ''' company row loaded, and the shared connection open. Dispose puts the folder back.
    ''' </summary>
    Friend NotInheritable Class Programa
        Implements IDisposable

        Private ReadOnly sAnterior As String = CurDir()
        Private ReadOnly oCultura As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Public ReadOnly Conexao As SqlConnection

        Public Sub New(ByVal oBanco As StandIn, ByVal sLoja As String)
            Assert.True(oBanco.Estruturar())
            Dim sPasta As String = Path.Combine(Path.GetTempPath(), "programa_" & Guid.NewGuid.ToString("N"))
            Directory.CreateDirectory(sPasta)
            Dim aDados = {"IP=" & Cifra("127.0.0.1," & oBanco.Porta), "Porta=" & Cifra(CStr(oBanco.Porta)), "Banco=" & Cifra(StandIn.Loja),
                          "User=" & Cifra("sa"), "Senha=" & Cifra("senha")}
            File.WriteAllLines(Path.Combine(sPasta, "Dados.cfg"), {"[IXROVEL]"}.Concat(aDados).Concat({"[Online]"}).Concat(aDados).Concat({"[Contrato]", "Loja=" & sLoja}))
            File.WriteAllLines(Path.Combine(sPasta, "online.ini"), {"[PING]", "Verifica=N"})
            ChDir(sPasta)
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
            Conexao = oBanco.Conectar(StandIn.Loja)
            GenericCommand.GenericConnection = Conexao
            ProPublicas.sCodLoja = sLoja
            ' The store's two places for values, as the start reads them from its row (a test that met no store left 0).
            ProPublicas.iCasasVlr = 2
            Dim dt As New DataTable
            dt.Columns.Add("DTA_FATURAMENTO", GetType(Date))
            dt.Columns.Add("UF")
            dt.Columns.Add("FLG_FISCAL")
            Publicas.drEmpresa = dt.Rows.Add(New Date(2024, 3, 20), "SP", "")
        End Sub

        Private Shared Function Cifra(ByVal sTexto As String) As String
            Return Publicas.objAUX.Cript(sTexto, "X"c)
        End Function

        ''' <summary>Runs a statement on the LOJA database with its parameters given as name, value pairs.</summary>
        Public Function Executar(ByVal sTexto As String, ParamArray aParametros() As Object) As DataTable
            Dim dt As New DataTable
            Using oCmd As New SqlCommand(sTexto, Conexao)
                For i As Integer = 0 To aParametros.Length - 1 Step 2
                    oCmd.Parameters.AddWithValue(CStr(aParametros(i)), aParametros(i + 1))
                Next
                Using oLeitor = oCmd.ExecuteReader()
                    dt.Load(oLeitor)
                End Using
            End Using
            Return dt
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            ChDir(sAnterior)
            Threading.Thread.CurrentThread.CurrentCulture = oCultura
            GenericCommand.GenericConnection = Nothing
            Conexao.Dispose()
        End Sub

    End Class

End Namespace

Namespace P074

    ''' <summary>
    ''' Plays the user on the screens a call opens: each step waits until its form is on top, then
    ''' acts on it; a dialog that the step opens is on top for the next one. A message box that no
    ''' step expects, or 90 s without the call ending, closes every form and fails the test.
    ''' </summary>
    Public NotInheritable Class Roteiro

        Public Class Passo
            Public Quando As Func(Of Form, Boolean)
            Public Faz As Action(Of Form)
        End Class

        ''' <summary>A step for this form.</summary>
        Public Shared Function Na(ByVal oForm As Form, ByVal acao As Action(Of Form)) As Passo
            Return New Passo With {.Quando = Function(f) f Is oForm, .Faz = acao}
        End Function

        ''' <summary>A step for the first form of that type on top.</summary>
        Public Shared Function Na(Of TForm As Form)(ByVal acao As Action(Of Form)) As Passo
            Return New Passo With {.Quando = Function(f) TypeOf f Is TForm, .Faz = acao}
        End Function

        ''' <summary>A step for the message box whose text holds sTexto: clicks the button captioned sBotao.</summary>
        Public Shared Function Aviso(ByVal sTexto As String, Optional ByVal sBotao As String = "OK") As Passo
            Return New Passo With {.Quando = Function(f) EhAviso(f) AndAlso TextoDe(f).Contains(sTexto),
                                   .Faz = Sub(f) Controles(f).OfType(Of Button).First(Function(b) b.Text = sBotao OrElse b.DialogResult.ToString = sBotao).PerformClick()}
        End Function

        Private Shared Function EhAviso(ByVal oForm As Form) As Boolean
            Return oForm.GetType.FullName.Contains("MessageBox") OrElse TypeOf oForm Is Auxiliares.FormMessage OrElse (oForm.GetType Is GetType(Form) AndAlso Controles(oForm).OfType(Of Button).Any)
        End Function

        ''' <summary>The text of a message box (Mono draws it, so it sits in a field) or of the labels of the program's own box.</summary>
        Public Shared Function TextoDe(ByVal oForm As Form) As String
            Dim oCampo = oForm.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            If oCampo IsNot Nothing Then Return CStr(oCampo.GetValue(oForm))
            Return String.Join(" ", Controles(oForm).OfType(Of Label).Select(Function(l) l.Text))
        End Function

        ''' <summary>
        ''' The form is on the display: its Load has ended and Shown was raised (Mono's flag). A form whose Load pumps
        ''' messages is on top before then, with its window not yet mapped, so keys typed there are lost.
        ''' </summary>
        Public Shared Function Mostrada(ByVal oForm As Form) As Boolean
            Return CBool(GetType(Form).GetField("shown_raised", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(oForm))
        End Function

        Public Shared Function Controles(ByVal oPai As Control) As IEnumerable(Of Control)
            Return oPai.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(Controles(c)))
        End Function

        Public Shared Function Controle(Of T As Control)(ByVal oForm As Form, ByVal sNome As String) As T
            Return CType(oForm.Controls.Find(sNome, True)(0), T)
        End Function

        ''' <summary>The key pressed on the control, as its KeyDown handlers (and the form's, with KeyPreview) see it.</summary>
        Public Shared Sub Tecla(ByVal oControle As Control, ByVal eTecla As Keys)
            Dim oArgs As New KeyEventArgs(eTecla)
            Dim oForm As Form = oControle.FindForm
            Dim oOnKeyDown = GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            If oForm IsNot Nothing AndAlso oForm IsNot oControle AndAlso oForm.KeyPreview Then oOnKeyDown.Invoke(oForm, {oArgs})
            If Not oArgs.Handled AndAlso Not oArgs.SuppressKeyPress Then oOnKeyDown.Invoke(oControle, {oArgs})
        End Sub

        Public Shared Function Durante(Of T)(ByVal chamada As Func(Of T), ParamArray aPassos() As Passo) As T
            Dim iPasso As Integer = 0
            Dim iTiques As Integer = 0
            Dim sFalha As String = Nothing
            Dim oEmUso As New List(Of Form)
            Dim oAvisos As New HashSet(Of Form)
            Dim oFechando As New HashSet(Of Form)
            Dim oVistas As New List(Of Form)
            Dim oRet As T
            Using oTimer As New Timer With {.Interval = 100}
                AddHandler oTimer.Tick,
                    Sub()
                        iTiques += 1
                        Dim oTopo As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible)
                        If iTiques > 900 AndAlso sFalha Is Nothing Then sFalha = "tempo esgotado no passo " & iPasso
                        If oTopo IsNot Nothing AndAlso EhAviso(oTopo) Then oAvisos.Add(oTopo)
                        If sFalha IsNot Nothing Then
                            ' Failing: the forms close from the top, one a tick, so each nested dialog ends first;
                            ' from the message loop, since a box that a closing form asks for would stop the ticks.
                            ' A modal one through DialogResult: Mono refuses its Close while another modal form is active.
                            If oTopo IsNot Nothing AndAlso oFechando.Add(oTopo) Then
                                oTopo.BeginInvoke(Sub()
                                                      Try
                                                          If oTopo.Modal Then oTopo.DialogResult = DialogResult.Cancel Else oTopo.Close()
                                                      Finally
                                                          oFechando.Remove(oTopo)
                                                      End Try
                                                  End Sub)
                            End If
                            Return
                        End If
                        If oTopo Is Nothing OrElse oEmUso.Contains(oTopo) Then Return
                        oVistas.AddRange(Application.OpenForms.Cast(Of Form).Where(Function(f) Not oVistas.Contains(f)).ToList)
                        ' A dialog closed over this form is hidden before its modal loop ends (Mono): the step waits until
                        ' that loop has ended and the code after its ShowDialog has run, as a user's next key comes after that code.
                        If oVistas.Skip(oVistas.IndexOf(oTopo) + 1).Any(Function(f) f.Modal AndAlso Not f.Visible) Then Return
                        If iPasso < aPassos.Length AndAlso aPassos(iPasso).Quando(oTopo) Then
                            Dim oPasso As Passo = aPassos(iPasso)
                            iPasso += 1
                            oEmUso.Add(oTopo)
                            ' Run after the tick returns: Mono fires no tick while one runs, so a dialog the
                            ' step opens could not be answered from inside it.
                            oTopo.BeginInvoke(Sub()
                                                  Try
                                                      oPasso.Faz(oTopo)
                                                  Finally
                                                      oEmUso.Remove(oTopo)
                                                  End Try
                                              End Sub)
                        ElseIf EhAviso(oTopo) Then
                            sFalha = "aviso inesperado: " & oTopo.Text & ": " & TextoDe(oTopo)
                        End If
                    End Sub
                oTimer.Start()
                oRet = chamada()
            End Using
            ' Mono leaves each message box to the finalizer, which fails once its owner is gone:
            ' they are disposed here, while their owners still stand.
            For Each oAviso As Form In oAvisos
                oAviso.Dispose()
            Next
            Assert.True(sFalha Is Nothing, sFalha)
            Assert.Equal(aPassos.Length, iPasso)
            Return oRet
        End Function

    End Class

End Namespace
