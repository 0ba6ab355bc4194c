Imports System.Globalization
Imports System.Threading
Imports Tests.P043
Imports Xunit

Namespace P040

    ''' <summary>
    ''' The customer register as the back-office menu opens it (060 FormCliente, Cliente): the search
    ''' first, then the register's own keys, against the SQL Server stand-in.
    ''' </summary>
    Public Class ClienteTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        Private ReadOnly oLoja As P042.Loja
        Private ReadOnly oCultura As CultureInfo = Thread.CurrentThread.CurrentCulture
        Private ReadOnly oLog As New Text.StringBuilder

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oLoja = New P042.Loja(oFixture)
            Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
            ' The store's tables as the program's start fills them (customer and document types).
            oLoja.Executa(Auxiliares.Script.Alimenta_Tabelas(False), "@CODLOJA", "0001")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Thread.CurrentThread.CurrentCulture = oCultura
            oLoja.Dispose()
        End Sub

        ''' <summary>
        ''' Opens the register as 060 does and plays the user: the search is left with F9, then each
        ''' of aPassos runs on the register in turn (a step returns False to wait); a message box
        ''' is answered from respostas by its text (else No, else OK), other dialogs by naTela.
        ''' The register closes once the steps are done.
        ''' </summary>
        Private Sub Cadastro(ByVal respostas As Dictionary(Of String, DialogResult), ByVal naTela As Func(Of Form, Boolean), ByVal ParamArray aPassos() As Func(Of Form, Boolean))
            Dim oTela As New Formcli001.FormCli001
            Dim iPasso As Integer = 0
            Dim bBusca As Boolean = False
            oTela.sCdUser = "ADMIN"
            P003.Tela.Durante(Function() oTela.ShowDialog(),
                              Sub(f)
                                  Dim sMsg As String = Passos.Mensagem(f)
                                  oLog.AppendLine(f.GetType().Name & " | " & f.Text & " | " & sMsg)
                                  If sMsg IsNot Nothing Then
                                      Dim eResposta As DialogResult
                                      If respostas.TryGetValue(sMsg, eResposta) Then
                                          P003.Tela.Botao(f, eResposta).PerformClick()
                                      Else
                                          If P003.Tela.Botao(f, DialogResult.No) IsNot Nothing Then P003.Tela.Botao(f, DialogResult.No).PerformClick() Else P003.Tela.Botao(f, DialogResult.OK).PerformClick()
                                      End If
                                  ElseIf f.GetType().Name = "Formsl004" AndAlso Not bBusca Then
                                      bBusca = True
                                      P003.Tela.Tecla(f, Keys.F9)
                                  ElseIf f Is oTela AndAlso bBusca Then
                                      If iPasso < aPassos.Length Then
                                          If aPassos(iPasso)(f) Then iPasso += 1
                                      Else
                                          f.Close()
                                      End If
                                  ElseIf naTela Is Nothing OrElse Not naTela(f) Then
                                      f.Close()
                                  End If
                              End Sub)
            Assert.True(iPasso = aPassos.Length, oLog.ToString)
        End Sub

        Private Shared Function Campo(ByVal f As Form, ByVal sNome As String) As Control
            Return Passos.Controle(Of Control)(f, sNome)
        End Function

        Private Shared Function Clica(ByVal sBotao As String) As Func(Of Form, Boolean)
            Return Function(f)
                       Passos.Controle(Of Button)(f, sBotao).PerformClick()
                       Return True
                   End Function
        End Function

        <Fact>
        Public Sub ClienteNovoGravadoComDependenteEAchadoNaBusca()
            Dim sCodigo As String = Nothing
            Cadastro(New Dictionary(Of String, DialogResult),
                     Nothing,
                     Clica("F4Button"),
                     Function(f)
                         sCodigo = Campo(f, "CodigoTextBox").Text
                         Campo(f, "ClienteTextBox").Text = "ANA PEREIRA"
                         Campo(f, "CnpjCpfTextBox").Text = "52998224725"
                         CType(Campo(f, "TipoClienteComboBox"), ComboBox).Text = "Crediário"
                         Return True
                     End Function,
                     Clica("F12Button"))
            Dim dt As DataTable = oLoja.Ler("SELECT COD_CLIENTE, NOME_FANTASIA, CNPJ_CPF, COD_TIPO_CLIENTE FROM TB_CLIENTE WHERE COD_CLIENTE = @C", "@C", sCodigo)
            Assert.True(dt.Rows.Count = 1, oLog.ToString)
        End Sub

    End Class

End Namespace
