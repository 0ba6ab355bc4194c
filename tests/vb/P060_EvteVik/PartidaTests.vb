Imports System.IO
Imports Auxiliares.Publicas
Imports Tests.P043
Imports Xunit

Namespace P060

    ''' <summary>The first start: no settings in the working folder, so a module asks for them.</summary>
    Public Class PrimeiraPartidaTests
        Inherits Programa

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            MyBase.New(oFixture, False)
        End Sub

        ''' <summary>
        ''' Produto with no Dados.cfg: the contract screen, F9 to the database settings, the stand-in's
        ''' address typed there and saved; the module then connects, and the logged-in user reaches its screen.
        ''' </summary>
        <Fact>
        Public Sub SemDadosOModuloPedeOBancoNaTelaOnline()
            Abrir(Botao("ProdutoButton"),
                  Passos.Responde("Não Existem Dados Para o Banco Configurado !", "OK"),
                  Passos.Em(Of EvteVik.FormContratoWeb)(Sub(oContrato) Passos.Tecla(oContrato, Keys.F9)),
                  Passos.Em(Of OnDados.FormOnline)(
                      Sub(oOnline)
                          For Each sSufixo As String In {"", "off"}
                              Passos.Controle(Of TextBox)(oOnline, "Ip" & sSufixo & "TextBox").Text = "127.0.0.1," & oBanco.Porta
                              Passos.Controle(Of TextBox)(oOnline, "Porta" & sSufixo & "TextBox").Text = CStr(oBanco.Porta)
                              Passos.Controle(Of TextBox)(oOnline, "Banco" & sSufixo & "TextBox").Text = P021Banco.StandIn.Loja
                              Passos.Controle(Of TextBox)(oOnline, "Usuario" & sSufixo & "TextBox").Text = "sa"
                              Passos.Controle(Of TextBox)(oOnline, "Senha" & sSufixo & "TextBox").Text = "senha"
                          Next
                          Passos.Controle(Of TextBox)(oOnline, "TimeTextBox").Text = "30"
                          Passos.Controle(Of TextBox)(oOnline, "TimeConexaoTextBox").Text = "30"
                          Passos.Controle(Of TextBox)(oOnline, "ContratoTextBox").Text = "0001"
                          Passos.Clica(oOnline, "F12Button")
                      End Sub),
                  Fecha(Of EvteVik.FormProduto)(),
                  Sair())
            Dim sLido As String = Nothing
            objINI.VarIni("Online", "IP", sLido, Arquivo("Dados.cfg"), "R")
            Assert.Equal("127.0.0.1," & oBanco.Porta, objAUX.Cript(sLido, "X"c))
            objINI.VarIni("Contrato", "Loja", sLido, Arquivo("Dados.cfg"), "R")
            Assert.Equal("0001", sLido)
        End Sub

    End Class

End Namespace
