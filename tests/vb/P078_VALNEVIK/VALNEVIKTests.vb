Imports Xunit

Namespace P078

    ''' <summary>The upload program's demand step, run by the send cycle after the day's first sale.</summary>
    Partial Public Class EnvioTests

        ''' <summary>
        ''' A demand run cut off after a saved batch left that batch's last product in DEMANDA PRODUTO: the next run goes on
        ''' after it, so the product after it gets its demand on the online database (6 sold in the 60 days), the run's
        ''' date is kept and the mark cleared.
        ''' </summary>
        <Fact>
        Public Sub DemandaRetomadaAposOProdutoGravado()
            DiaNosDoisBancos()
            Executa(Web, "DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO IN ('7890000000701', '7890000000702') " &
                         "DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO IN ('7890000000701', '7890000000702') " &
                         "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO) VALUES ('7890000000701', 'AAA DEMANDA GRAVADA'), ('7890000000702', 'AAA DEMANDA SEGUINTE') " &
                         "INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, QTA_ESTOQUE, QTA_EMBALAGEM, VALOR_COMPRA, STATUS_PRODUTO, QTA_DEMANDA_CALCULADA, DTA_ULTIMA_VENDA) VALUES " &
                         "('0001', '7890000000701', 10, 1, 1, 'A', 0, '20240420'), ('0001', '7890000000702', 10, 1, 1, 'A', 0, '20240420') " &
                         "INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, VLR_VENDA, COD_CAIXA, COD_TERMINAL, PER_FATURA, PER_DSC_CAIXA) VALUES ('000701', '20240420 10:00:00', '0001', 'A', 60, '01', '01', 0, 0) " &
                         "INSERT INTO TB_ITENS_MOVIMENTACAO (NRO_MOVIMENTACAO, DTA_MOVIMENTACAO, COD_LOJA, COD_PRODUTO, IDE_SEQFIS, QTD_PEDIDO, VLR_ITEM, STS_ITEM_MOVIMENTACAO, FLG_MOVIMENTACAO, QTD_EMBALAGEM, DIA_DURACAO) VALUES " &
                         "('000701', '20240420 10:00:00', '0001', '7890000000702', 1, 6, 10, 'A', 'V', 1, 0)")
            Executa(P021Banco.StandIn.Loja,
                    "DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO = 'DEMANDA' " &
                    "INSERT INTO TB_CONFIGURACAO (COD_LOJA, DSC_SECAO, FLG_TIPO, COD_TERMINAL, DSC_CHAVE, DSC_VALOR) VALUES ('0001', 'DEMANDA', '5', '', 'PRODUTO', '7890000000701') " &
                    "INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, VLR_VENDA, COD_CAIXA, COD_TERMINAL, PER_FATURA, PER_DSC_CAIXA) VALUES ('000702', '20240429 09:00:00', '0001', 'A', 10, '01', '01', 0, 0)")
            Try
                Dim sMensagens As String = Rodar("127.0.0.1," & oBanco.Porta, Web, Function(s) s.Contains("Envio de Venda Finalizado."))
                Assert.True(CDec(Ler(Web, "SELECT QTA_DEMANDA_CALCULADA FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '7890000000702' AND COD_LOJA = '0001'").Rows(0)(0)) > 0, sMensagens)
                With Ler(P021Banco.StandIn.Loja, "SELECT DSC_CHAVE, DSC_VALOR FROM TB_CONFIGURACAO WHERE DSC_SECAO = 'DEMANDA' AND DSC_CHAVE IN ('DATA', 'PRODUTO') ORDER BY DSC_CHAVE")
                    Assert.Equal("20240429", .Rows(0)("DSC_VALOR").ToString)
                    Assert.Equal("", .Rows(1)("DSC_VALOR").ToString)
                End With
            Finally
                For Each sBanco As String In {P021Banco.StandIn.Loja, Web}
                    Executa(sBanco, "DELETE FROM TB_VENDAS WHERE NRO_VENDA IN ('000701', '000702') DELETE FROM TB_ITENS_MOVIMENTACAO WHERE NRO_MOVIMENTACAO IN ('000701', '000702')")
                Next
            End Try
        End Sub

        ''' <summary>
        ''' The month's first cycle ranks the curves and leaves the month's stock snapshot on the online database under the
        ''' program's own user, VALNEVIK, then keeps the month in MENSAL DATA so the next cycle doesn't run it again.
        ''' </summary>
        <Fact>
        Public Sub InventarioMensalGravadoNoOnline()
            DiaNosDoisBancos()
            Const sInventarios As String = "SELECT COUNT(*) FROM TB_INVENTARIO WHERE COD_USUARIO = 'VALNEVIK' AND COD_LOJA = '0001'"
            Dim iAntes As Integer = CInt(Ler(Web, sInventarios).Rows(0)(0))
            Executa(P021Banco.StandIn.Loja,
                    "DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO = 'MENSAL' " &
                    "INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, VLR_VENDA, COD_CAIXA, COD_TERMINAL, PER_FATURA, PER_DSC_CAIXA) VALUES ('000703', '20240429 09:00:00', '0001', 'A', 10, '01', '01', 0, 0)")
            Try
                Dim sMensagens As String = Rodar("127.0.0.1," & oBanco.Porta, Web, Function(s) s.Contains("Mensal Finalizado"))
                Assert.True(CInt(Ler(Web, sInventarios).Rows(0)(0)) = iAntes + 1, sMensagens)
                Assert.Equal("20240429", Ler(P021Banco.StandIn.Loja, "SELECT DSC_VALOR FROM TB_CONFIGURACAO WHERE DSC_SECAO = 'MENSAL' AND DSC_CHAVE = 'DATA'").Rows(0)(0).ToString)
            Finally
                For Each sBanco As String In {P021Banco.StandIn.Loja, Web}
                    Executa(sBanco, "DELETE FROM TB_VENDAS WHERE NRO_VENDA = '000703'")
                Next
            End Try
        End Sub

    End Class

End Namespace
