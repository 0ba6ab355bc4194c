Imports System.IO
Imports PBM
Imports Xunit

Namespace P069

    ''' <summary>
    ''' The Farmácia Popular authorisation as the items screen (FormPbmItens) builds it: quantities
    ''' per box from the product's detail, the station's DNA before any call to the authoriser, and
    ''' the item codes of the answer.
    ''' </summary>
    Public Class FarmaciaPopularTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        Private Const Gotas As String = "7896000000011"
        Private Const Comprimido As String = "7896000000028"
        Private ReadOnly oLoja As P042.Loja

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oLoja = New P042.Loja(oFixture)
            oLoja.Executa("DELETE FROM TB_PRODUTO_RELACIONA WHERE COD_PRODUTO IN (@G, @C) " &
                          "INSERT INTO TB_PRODUTO_RELACIONA (COD_PRODUTO, FLAG_DETALHE, QTA_DETALHE) VALUES (@G, 'G', 20)",
                          "@G", Gotas, "@C", Comprimido)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            oLoja.Dispose()
        End Sub

        ''' <summary>Drops are asked for by the drop count of the bottle; a product with no detail counts one per box.</summary>
        <Fact>
        Public Sub QuantidadePorCaixaVemDoDetalheDoProduto()
            Dim dQtd As Decimal = 0
            Dim bGotas As Boolean = False
            ClassPBM.VerificaQtdCaixa(Gotas, dQtd, bGotas)
            Assert.Equal(20D, dQtd)
            Assert.True(bGotas)

            ClassPBM.VerificaQtdCaixa(Comprimido, dQtd, bGotas)
            Assert.Equal(1D, dQtd)
            Assert.False(bGotas)
        End Sub

        Private Shared Function Pedido(ByVal sCpf As String) As ClassPBM.Solicitacao
            Dim oPedido As New ClassPBM.Solicitacao With {.sCodTerminal = "1", .strItem = New List(Of ClassPBM.Medicamento)}
            With oPedido.strPopular
                .sFCodigoFar = "1" : .sFCnpj = "12345678000195" : .sFCpf = sCpf : .sFCrm = "123456" : .sFUFCrm = "SP"
                .sFDtEmis = "20240428" : .sFLoginFar = "farmacia" : .sFSenhaFar = "senha" : .sFLoginVen = "vendedor" : .sFSenhaVen = "senha"
            End With
            Dim oItem As New ClassPBM.Medicamento With {.sCodPrd = Comprimido, .dVlrPrecoVendaLiq = 10D}
            oItem.strItemPopular.dFqtPrescrita = 1 : oItem.strItemPopular.dFqtSolicitada = 30
            oPedido.strItem.Add(oItem)
            Return oPedido
        End Function

        ''' <summary>
        ''' Without the station's DNA library nothing is sent: the authorisation fails with the
        ''' library's own message, logged with the request's identifiers; a request without the
        ''' patient's CPF is refused before the library is looked for.
        ''' </summary>
        <Fact>
        Public Sub AutorizacaoExigeDadosEDnaDaEstacao()
            Dim oRetorno As New ClassPBM.ConfirmacaoAutorizacao
            Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Function() FPopular.PreAutorizacao(Pedido("12345678909"), oRetorno))
            Assert.Contains("DLL Não Instalada (gbasmsb_library.dll)", ex.Message)
            Assert.False(oRetorno.bTrnOk)
            Dim sLog As String = File.ReadAllText(Directory.GetFiles(Path.Combine(oLoja.Pasta, "LOGPBM"), "F_*").Single)
            Assert.Contains("[CPF=12345678909]", sLog)

            ex = Assert.ThrowsAny(Of Exception)(Function() FPopular.PreAutorizacao(Pedido(""), oRetorno))
            Assert.Contains("Campo CPF esta Vazio", ex.Message)
        End Sub

        ''' <summary>Only code 00 authorises an item, also when the service adds its text after a dash.</summary>
        <Fact>
        Public Sub SoCodigo00AutorizaOItem()
            Assert.True(FPopular.RetornoOkProduto("00 - Autorizado"))
            Assert.False(FPopular.RetornoOkProduto("01 - Autorizado Parcialmente"))
            Assert.False(FPopular.RetornoOkProduto(""))
        End Sub

    End Class

End Namespace
