Imports Auxiliares.Publicas
Imports Tests.P043
Imports Xunit

Namespace P060

    ''' <summary>The README's first start: an empty working folder, and an empty database on the stand-in.</summary>
    Public Class PastaVaziaTests
        Inherits Programa

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            MyBase.New(oFixture, False, True)
        End Sub

        ''' <summary>
        ''' A module asks for the database (038 FormOnline); its first connection builds the structure, the next
        ''' asks for the store's code, which 021 saves in "dados.cfg", the file FormOnline wrote as "Dados.cfg". The
        ''' next start reads that code and connects, the new store's licence is refused, and FormOnline, opened
        ''' with Ctrl+Alt+M from the keyboard, shows the saved settings.
        ''' </summary>
        <Fact>
        Public Sub PrimeiraPartidaGuardaOBancoEALoja()
            Abrir(Botao("ProdutoButton"),
                  Passos.Responde("Não Existem Dados Para o Banco Configurado !", "OK"),
                  Passos.Em(Of EvteVik.FormContratoWeb)(Sub(oContrato) Passos.Tecla(oContrato, Keys.F9)),
                  Online(""),
                  Passos.Responde("Código de Loja Não Configurado !", "OK"),
                  Passos.Responde("Sistema Não Conectado ao Banco de Dados !", "OK"),
                  Botao("ProdutoButton"),
                  Passos.Responde("Código da Loja não Configurado !" & vbCrLf & "Para Atualização das Tabelas é Necessário Informar o Código da Loja.", "OK"),
                  Passos.Em(Of Conexao.FormContrato)(Sub(oContrato)
                                                         Teclado.Digita(oContrato, "0001")
                                                         Teclado.Tecla(oContrato, "Return")
                                                     End Sub),
                  Passos.Responde("Código da Loja Selecionado [0001]" & vbCrLf & "Confirma ?", "Yes"),
                  Passos.Responde("Falha ao Conectar Com o Banco de Dados !" & vbNewLine & vbNewLine & "IP: 127.0.0.1," & oBanco.Porta &
                                  vbNewLine & "BANCO: " & P021Banco.StandIn.Loja & vbNewLine & "USUÁRIO: sa", "OK"),
                  Passos.Responde("Sistema Não Conectado ao Banco de Dados !", "OK"),
                  Sair())
            Assert.Equal({"Dados.cfg", "online.ini"}, IO.Directory.GetFiles(Arquivo("")).Select(Function(s) IO.Path.GetFileName(s)).OrderBy(Function(s) s))
            Abrir(Passos.Responde("Sistema Com Acesso Bloqueado!" & vbNewLine & "Deseja Fazer a Comunicação Agora?", "No"),
                  Menu(Sub(oMenu)
                           Assert.True(Campo(Of Boolean)(oMenu, "_bBloqueado"))
                           Assert.Equal("0001", drEmpresa("COD_LOJA"))
                       End Sub),
                  Teclas("ctrl+alt+m"),
                  Pronta(Of OnDados.FormOnline)(Sub(oOnline)
                                                    Assert.Equal("127.0.0.1," & oBanco.Porta, Passos.Controle(Of TextBox)(oOnline, "IpTextBox").Text)
                                                    Assert.Equal(P021Banco.StandIn.Loja, Passos.Controle(Of TextBox)(oOnline, "BancoTextBox").Text)
                                                    Assert.Equal("0001", Passos.Controle(Of TextBox)(oOnline, "ContratoTextBox").Text)
                                                    Passos.Clica(oOnline, "F9Button")
                                                End Sub),
                  SairSob())
        End Sub

    End Class

End Namespace
