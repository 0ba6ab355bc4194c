Imports Tests.P043
Imports Xunit

Namespace P060

    ''' <summary>Cadastro's sub-menu: each button opens its screen, clicked as the user does behind the licence check.</summary>
    Public Class CadastroMenuTests
        Inherits Programa

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            MyBase.New(oFixture, True)
        End Sub

        ''' <summary>Fabricante: the search, then the manufacturers' register (045).</summary>
        <Fact>
        Public Sub FabricanteAbre()
            AbreItem(Of EvteVik.FormCadastro)("CadastroButton", "FabricanteButtonRedim",
                 Fechada(Of Almevik.Formsl001)(),
                 Fechada(Of FormFabricante.FormFor001)(Sub(f) Assert.False(f._bPessoas)))
        End Sub

        ''' <summary>Pessoas: the same register turned into the people's one.</summary>
        <Fact>
        Public Sub PessoasAbre()
            AbreItem(Of EvteVik.FormCadastro)("CadastroButton", "PessoasButtonRedim",
                 Fechada(Of Almevik.Formsl001)(),
                 Fechada(Of FormFabricante.FormFor001)(Sub(f) Assert.True(f._bPessoas)))
        End Sub

        ''' <summary>Curva: the ABC curve settings (043).</summary>
        <Fact>
        Public Sub CurvaAbre()
            AbreItem(Of EvteVik.FormCadastro)("CadastroButton", "CurvaButtonRedim",
                 Fechada(Of FormCur001.FormCur001)())
        End Sub

        ''' <summary>Tabelas Auxiliares: the auxiliary tables (054).</summary>
        <Fact>
        Public Sub TabelasAbre()
            AbreItem(Of EvteVik.FormCadastro)("CadastroButton", "TabelaButtonRedim",
                 Fechada(Of FormTab001.FormTab001)())
        End Sub

    End Class

End Namespace
