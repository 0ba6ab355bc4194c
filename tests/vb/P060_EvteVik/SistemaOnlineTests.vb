Imports Tests.P074.Roteiro
Imports Xunit

Namespace P060

    ''' <summary>Manutenção → Sistema opened again on its tab Online to see what it saved.</summary>
    Friend NotInheritable Class SistemaOnline

        ''' <summary>What the named boxes show once the screen has opened; F9 closes it.</summary>
        Public Shared Function Mostra(ParamArray aNomes As String()) As String()
            Dim aTextos As String() = Nothing
            Durante(Function() New EvteVik.FormSistema().ShowDialog(),
                    New Passo With {.Quando = Function(f) TypeOf f Is EvteVik.FormSistema AndAlso Mostrada(f),
                                    .Faz = Sub(f)
                                               Dim oAba As TabPage = Controle(Of TabPage)(f, "Online")
                                               CType(oAba.Parent, TabControl).SelectedTab = oAba
                                               aTextos = aNomes.Select(Function(s) Controle(Of TextBox)(f, s).Text).ToArray()
                                           End Sub},
                    New Passo With {.Quando = Function(f) TypeOf f Is EvteVik.FormSistema AndAlso Controle(Of Button)(f, "F12Button").Enabled,
                                    .Faz = Sub(f) Teclado.Tecla(f, "F9")})
            Return aTextos
        End Function

    End Class

    ''' <summary>The Sistema screen (its tab Online, and saving twice in one opening) against the SQL Server stand-in, opened as the menu opens it.</summary>
    Public Class SistemaOnlineTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        Private ReadOnly oLoja As P042.Loja

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oLoja = New P042.Loja(oFixture)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            oLoja.Dispose()
        End Sub

        ''' <summary>The customer's and the product's starting codes and the XML folder typed and saved: the screen reopened shows them.</summary>
        <Fact>
        Public Sub CodigosIniciaisGravadosVoltamAoReabrir()
            P004.AtendimentoTests.NoSistema({"CodIniCliTextBox", "4500"}, {"CodIniProdTextBox", "7800"}, {"CaminhoxmlTextBox", "NOTAS"})
            Assert.Equal({"4500", "7800", "NOTAS"}, SistemaOnline.Mostra("CodIniCliTextBox", "CodIniProdTextBox", "CaminhoxmlTextBox"))
        End Sub

        ''' <summary>The default folder (tab Cobrança) typed and saved: the screen reopened shows it.</summary>
        <Fact>
        Public Sub DiretorioDefaultGravadoVoltaAoReabrir()
            P004.AtendimentoTests.NoSistema({"DiretorioDefaultTextBox", "PADRAO"})
            Assert.Equal({"PADRAO"}, SistemaOnline.Mostra("DiretorioDefaultTextBox"))
        End Sub

        ''' <summary>
        ''' Produto x Quantidade (tab Empresa 2) saved as N, then in one opening typed S and saved, typed N and saved again:
        ''' the second save, back to the value the screen opened with, is written, and the screen reopened shows it.
        ''' </summary>
        <Fact>
        Public Sub SegundaGravacaoNaMesmaAberturaVoltaAoValorDeAntes()
            P004.AtendimentoTests.NoSistema({"ProdutoQuantidadeTextBox", "N"})
            P004.AtendimentoTests.NoSistemaGrava({New String() {"ProdutoQuantidadeTextBox", "S"}}, {New String() {"ProdutoQuantidadeTextBox", "N"}})
            With oLoja.Ler("SELECT DSC_VALOR FROM TB_CONFIGURACAO WHERE DSC_SECAO = 'COMISSAO' AND DSC_CHAVE = 'PRODUTO x QUANTIDADE'")
                Assert.Equal({"N"}, .Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString).ToArray)
            End With
            Assert.Equal({"N"}, SistemaOnline.Mostra("ProdutoQuantidadeTextBox"))
        End Sub

        ''' <summary>The orders folder (tab Empresa 4) clicked where it is drawn, typed and saved: the orders folder holds it, not the stock folder.</summary>
        <Fact>
        Public Sub DiretorioPedidosClicadoEGravado()
            oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO = 'IMSHEALTH'")
            Durante(Function() New EvteVik.FormSistema().ShowDialog(),
                    New Passo With {.Quando = Function(f) TypeOf f Is EvteVik.FormSistema AndAlso Mostrada(f) AndAlso Controle(Of Button)(f, "F12Button").Enabled,
                                    .Faz = Sub(f)
                                               Dim oAba As TabPage = Controle(Of TabPage)(f, "Apotheke3")
                                               CType(oAba.Parent, TabControl).SelectedTab = oAba
                                               Teclado.Clica(Controle(Of TextBox)(f, "DiretorioPedTextBox"), Controle(Of TextBox)(f, "DiretorioPedTextBox").ClientRectangle)
                                               Teclado.Digita(f, "PEDIDOS")
                                               Teclado.Tecla(f, "F12")
                                           End Sub},
                    Aviso("Deseja Gravar as Alterações?", "Yes"),
                    New Passo With {.Quando = Function(f) TypeOf f Is EvteVik.FormSistema AndAlso Controle(Of Button)(f, "F12Button").Enabled,
                                    .Faz = Sub(f) Teclado.Tecla(f, "F9")})
            With oLoja.Ler("SELECT DSC_CHAVE, DSC_VALOR FROM TB_CONFIGURACAO WHERE DSC_SECAO = 'IMSHEALTH'")
                Assert.Equal({"Diretorio Arquivo Pedido PEDIDOS"}, .Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString & " " & r(1).ToString).ToArray)
            End With
        End Sub

    End Class

End Namespace
