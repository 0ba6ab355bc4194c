Imports Almevik
Imports Xunit

Namespace P003

    ''' <summary>
    ''' The part's calculations as the sale and the commission screens use them: item discounts
    ''' (Desconto) under the store's rules, the salesperson's commission, and the tax substitution
    ''' of an entry (CalcImposto).
    ''' </summary>
    Public Class CalculosTests
        Implements IDisposable

        Public Sub Dispose() Implements IDisposable.Dispose
            Auxiliares.Publicas.drEmpresa = Nothing
        End Sub

        ''' <summary>A store row with the two discount flags the calculation reads.</summary>
        Private Shared Sub Loja(ByVal sSobreDesconto As String, Optional ByVal sArredonda As String = "N")
            Dim dt As New DataTable
            dt.Columns.Add("FLG_SOBRE_DESCONTO")
            dt.Columns.Add("FLG_ARREDONDAMENTO")
            Auxiliares.Publicas.drEmpresa = dt.Rows.Add(sSobreDesconto, sArredonda)
            ProPublicas.iCasasVlr = 2
        End Sub

        Private Shared Function Calcula(ByVal dDesc1 As Decimal, ByVal dDesc2 As Decimal, ByVal dDesc3 As Decimal, ByVal dPreco As Decimal,
                                        ByVal dQtd As Decimal, Optional ByVal dCaixa As Decimal = 0, Optional ByVal dFlag As Decimal = 0) As Desconto.strRetorno
            Dim oRet As New Desconto.strRetorno
            Assert.True(Desconto.Rtdsc002(dDesc1, dDesc2, dDesc3, dCaixa, dFlag, dPreco, CStr(Desconto.TipoDesconto.SobreTodos), dQtd, 0, oRet))
            Return oRet
        End Function

        <Fact>
        Public Sub DescontoDoItemSaiDoTotalDaQuantidade()
            Loja("N")
            Dim oRet = Calcula(10, 0, 0, 10D, 3)
            Assert.Equal(1D, oRet.dVlDesc1)
            Assert.Equal(3D, oRet.dVlDescTotal)
            Assert.Equal(27D, oRet.dVlLiq)
        End Sub

        ''' <summary>Two discounts: simple, each on the price; "sobre desconto", the second on what the first left.</summary>
        <Theory>
        <InlineData("N", 80)>
        <InlineData("S", 81)>
        Public Sub SegundoDescontoSobreOPrecoOuSobreOPrimeiro(ByVal sSobreDesconto As String, ByVal dLiquido As Decimal)
            Loja(sSobreDesconto)
            Assert.Equal(dLiquido, Calcula(10, 10, 0, 100D, 1).dVlLiq)
        End Sub

        <Fact>
        Public Sub TerceiroDescontoTiraOPrimeiroEFicaComOSegundo()
            Loja("N")
            Dim oRet = Calcula(10, 5, 20, 100D, 1)
            Assert.Equal(0D, oRet.dVlDesc1)
            Assert.Equal(5D, oRet.dVlDesc2)
            Assert.Equal(20D, oRet.dVlDesc3)
            Assert.Equal(75D, oRet.dVlLiq)
        End Sub

        ''' <summary>"Sobre zeros" with a third discount keeps the second: on the price, or on what the third left.</summary>
        <Theory>
        <InlineData("N", 5, 75)>
        <InlineData("S", 4, 76)>
        Public Sub SobreZerosComTerceiroDescontoFicaComOSegundo(ByVal sSobreDesconto As String, ByVal dDesc2 As Decimal, ByVal dLiquido As Decimal)
            Loja(sSobreDesconto)
            Dim oRet As New Desconto.strRetorno
            Assert.True(Desconto.Rtdsc002(0, 5, 20, 0, 0, 100D, CStr(Desconto.TipoDesconto.SobreZeros), 1, 0, oRet))
            Assert.Equal(dDesc2, oRet.dVlDesc2)
            Assert.Equal(dLiquido, oRet.dVlLiq)
        End Sub

        <Fact>
        Public Sub DescontoDeCaixaComTrocaViraTrocoNegativo()
            Loja("N")
            Dim oNormal = Calcula(0, 0, 0, 100D, 1, 500)
            Assert.Equal(0.5D, oNormal.dVlDesccx)
            Dim oTroca = Calcula(0, 0, 0, 100D, 1, 500, 9999)
            Assert.Equal(0D, oTroca.dVlDesccx)
            Assert.Equal(-0.5D, oTroca.dVlTroca)
            Assert.Equal(99.5D, oTroca.dVlLiq)
        End Sub

        <Fact>
        Public Sub SubstituicaoTributariaDaEntrada()
            ' Unit 100 with 10% IPI and 40% MVA: base 154, ICMS at 18% on the added part 9.72.
            Dim dBase As Decimal = CalcImposto.BaseCalculo(100, 10, 40)
            Assert.Equal(154D, dBase)
            Dim dIcms As Decimal = CalcImposto.ValorIcms(dBase, 18, 100)
            Assert.Equal(9.72D, dIcms)
            ' "D" takes the ICMS off, "S" adds it, "N" leaves it out; freight follows the unit's share of the total.
            Assert.Equal(154D + 100D + 3D - 9.72D, CalcImposto.ValorLiquido(dIcms, "D", dBase, 100, 30, 0, 1000))
            Assert.Equal(154D + 100D + 3D + 9.72D, CalcImposto.ValorLiquido(dIcms, "S", dBase, 100, 30, 0, 1000))
            Assert.Equal(254D, CalcImposto.ValorLiquido(dIcms, "N", dBase, 100, 0, 0, 1000))
        End Sub

        <Fact>
        Public Sub ComissaoDoAtendenteTiraODescontoDaComissao()
            ' 200 for 4 units at 5%, with 10% of the commission taken off for the discount.
            Assert.Equal(9D, ProPublicas.CalculaComissao(200, 4, 5, 0, "N", 0, "S", 0, 0, 10))
            ' The quantity flag pays the rate on the whole value and skips every other rule.
            Assert.Equal(10D, ProPublicas.CalculaComissao(200, 4, 5, 0, "S", 0, "S", 0, 0, 10))
            ' A non-promotional item with a third discount pays nothing.
            Assert.Equal(0D, ProPublicas.CalculaComissao(200, 4, 5, 3, "N", 0, "N", 0, 0, 10))
        End Sub

        <Fact>
        Public Sub ComissaoSemQuantidadeFalhaComONomeDaRotina()
            Dim ex = Assert.ThrowsAny(Of Exception)(Function() ProPublicas.CalculaComissao(200, 0, 5, 0, "N", 0, "S", 0, 0, 0))
            Assert.StartsWith("CalculaComissao", ex.Message)
        End Sub

        ''' <summary>
        ''' A supplier file read by its layout: the header's number, model, time and customer's CNPJ each land in their own
        ''' column, and an item's discount percentage in its own.
        ''' </summary>
        <Fact>
        Public Sub ArquivoDoFornecedorLidoPeloLeiaute()
            Dim dtLeiaute As New DataTable
            For Each sColuna As String In {"DSC_CAMPO", "NUM_INICIO", "NUM_TAMANHO", "FLAG_DECIMAL", "QTA_CASAS"}
                dtLeiaute.Columns.Add(sColuna)
            Next
            dtLeiaute.Rows.Add("NÚMERO DA NOTA", 0, 6, "S", 0)
            dtLeiaute.Rows.Add("MODELO DA NOTA", 6, 2, "S", 0)
            dtLeiaute.Rows.Add("HORA EMISSÃO", 8, 5, "S", 0)
            dtLeiaute.Rows.Add("CNPJ CLIENTE", 13, 14, "S", 0)
            Dim dtCabecalho As New DataTable
            Dim sErro As String = Nothing
            Dim Fecha As Action(Of Windows.Forms.Form) = Sub(f)
                                                             sErro = f.Text
                                                             f.Close()
                                                         End Sub
            Assert.True(Tela.Durante(Function() ProPublicas.AlimentaCabecalho("00012355" & "10:30" & "11222333000181", dtLeiaute, dtCabecalho), Fecha), sErro)
            Dim drNota As DataRow = dtCabecalho.Rows(0)
            Assert.Equal(New Object() {"000123", "55", "10:30", "11222333000181"}, New Object() {drNota("NRO_NOTA"), drNota("NRO_MODELO"), drNota("HRA_EMISSAO"), drNota("CNPJ_CPF")})
            dtLeiaute.Rows.Clear()
            dtLeiaute.Rows.Add("PERCENTAGEM DE DESCONTO", 0, 5, "S", 0)
            Dim dtCorpo As New DataTable
            Assert.True(Tela.Durante(Function() ProPublicas.AlimentaCorpo("10,50", dtLeiaute, dtCorpo), Fecha), sErro)
            Assert.Equal("10,50", dtCorpo.Rows(0)("PER_DESCONTO"))
        End Sub

    End Class

End Namespace
