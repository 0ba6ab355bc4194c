Imports Tests.P043
Imports Xunit

Namespace P060

    ''' <summary>Fiscal's sub-menu: each button opens its screen, clicked as the user does behind the licence check.</summary>
    Public Class FiscalMenuTests
        Inherits Programa

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            MyBase.New(oFixture, True)
        End Sub

        ''' <summary>Dados Terminais: the terminals' fiscal readings (037), on the previous billing date.</summary>
        <Fact>
        Public Sub DadosTerminaisAbre()
            AbreItem(Of EvteVik.FormFiscal)("FiscalButton", "DadosTerminaisButtonRedim",
                 Fechada(Of DadosEcf.FormEcf)(Sub(f) Assert.Equal(Date.Today.AddDays(-1).ToString("dd/MM/yyyy"), Passos.Controle(Of MaskedTextBox)(f, "ReducaoMaskedTextBox").Text)))
        End Sub

        ''' <summary>EFD-PIS/COFINS: the file's period (079).</summary>
        <Fact>
        Public Sub EfdPisCofinsAbre()
            AbreItem(Of EvteVik.FormFiscal)("FiscalButton", "btn_ContribuicaoRedim",
                 Fechada(Of Sped.FormData001)())
        End Sub

        ''' <summary>EFD-ICMS/IPI: the file's period (079).</summary>
        <Fact>
        Public Sub EfdIcmsIpiAbre()
            AbreItem(Of EvteVik.FormFiscal)("FiscalButton", "btn_ICMS_IPIRedim",
                 Fechada(Of Sped.FormData001)())
        End Sub

        ''' <summary>SINTEGRA: the file's period (079).</summary>
        <Fact>
        Public Sub SintegraAbre()
            AbreItem(Of EvteVik.FormFiscal)("FiscalButton", "btn_SintegraRedim",
                 Fechada(Of Sped.FormData001)())
        End Sub

    End Class

End Namespace
