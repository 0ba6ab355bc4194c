Imports Auxiliares.Publicas
Imports Xunit

Namespace P078

    Partial Public Class EnvioTests

        ''' <summary>
        ''' The commission rules typed as the store types them: Manutenção → Sistema, tab Empresa 2, Produto x Quantidade
        ''' and Comissão sobre Promoção S and the forms of payment 01;03, each box typed over what it shows, F12, "Deseja
        ''' Gravar as Alterações?" Yes, F9. The day's sale by seller V78, whose commission group pays 5% on the item's line,
        ''' goes up with a commission entry that carries the rules typed.
        ''' </summary>
        <Fact>
        Public Sub ComissaoLevaAsRegrasDoSistema()
            ' Gives store 0001 the billing day 29/04/2024 on both databases, the same day as the
            ' sale below, and builds WEB if it is absent.
            DiaNosDoisBancos()
            ' Each key is deleted before it is inserted so a rerun after a failed one can insert
            ' it again; the group-line and user rows go before the group and line they refer to.
            Executa(P021Banco.StandIn.Loja,
                    "DELETE FROM TB_GRUPO_COMISSAO_LINHA WHERE COD_GRUPO_COMISSAO = '78' DELETE FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA = 'V78' " &
                    "DELETE FROM TB_GRUPO_COMISSAO WHERE COD_GRUPO_COMISSAO = '78' DELETE FROM TB_LINHA_PRODUTO WHERE COD_LINHA_PRODUTO = '78' " &
                    "INSERT INTO TB_GRUPO_COMISSAO (COD_GRUPO_COMISSAO, DSC_GRUPO_COMISSAO) VALUES ('78', 'BALCAO') " &
                    "INSERT INTO TB_LINHA_PRODUTO (COD_LINHA_PRODUTO, DSC_LINHA_PRODUTO) VALUES ('78', 'GENERICOS') " &
                    "INSERT INTO TB_GRUPO_COMISSAO_LINHA (COD_GRUPO_COMISSAO, COD_LINHA_PRODUTO, COD_LOJA, VL_PERC_COMISSAO) VALUES ('78', '78', '0001', 5) " &
                    "INSERT INTO TB_USUARIO_SISTEMA (COD_USUARIO_SISTEMA, DSC_USUARIO_SISTEMA, ST_REG, COD_GRUPO_COMISSAO) VALUES ('V78', 'VENDEDOR 78', 'A', '78') " &
                    "INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, VLR_VENDA, COD_CAIXA, COD_TERMINAL, PER_FATURA, PER_DSC_CAIXA) VALUES ('000578', '20240429 14:20:00', '0001', 'A', 12, '01', '01', 0, 0) " &
                    "INSERT INTO TB_ITENS_MOVIMENTACAO (NRO_MOVIMENTACAO, DTA_MOVIMENTACAO, COD_LOJA, COD_PRODUTO, IDE_SEQFIS, QTD_PEDIDO, VLR_ITEM, STS_ITEM_MOVIMENTACAO, FLG_MOVIMENTACAO, QTD_EMBALAGEM, DIA_DURACAO, COD_VENDEDOR, COD_LINHA_PRODUTO) " &
                    "VALUES ('000578', '20240429 14:20:00', '0001', '7890000000578', 1, 1, 12, 'A', 'V', 1, 0, 'V78', '78') " &
                    "INSERT INTO TB_PAGAMENTOS (NRO_PAGAMENTO, DTA_HRA_MOVIMENTACAO, COD_LOJA, COD_MEIO_PAGAMENTO, VLR_PAGAMENTO, STS_PAGAMENTO, IDE_SEQFIS) VALUES ('000578', '20240429 14:20:00', '0001', '01', 12, 'Q', 1)")
            Try
                Using oLoja As New P042.Loja(oBanco)
                    P004.AtendimentoTests.NoSistema({"ProdutoQuantidadeTextBox", "S"}, {"ComissaoSobrePromocaoTextBox", "S"}, {"FormadePagamentoTextBox", "01;03"})
                End Using
                ' Cleared before the run so the upload starts without a store code or company row
                ' left in these shared fields by the settings step.
                Almevik.ProPublicas.sCodLoja = String.Empty
                drEmpresa = Nothing
                ' Returns once the window shows the send as finished or shows the send's error;
                ' the text is used as the failure message below.
                Dim sMensagens As String = Rodar("127.0.0.1," & oBanco.Porta, Web, Function(s) s.Contains("Envio de Venda Finalizado."))
                With Ler(Web, "SELECT FLG_PRODUTO_QUANTIDADE, FLG_SOBRE_PROMOCAO, DSC_FORMA_PAGTO FROM TB_ITENS_COMISSAO WHERE NRO_MOVIMENTACAO = '000578'")
                    Assert.True(.Rows.Count = 1, sMensagens)
                    ' Trimmed so padded column values compare equal to the typed ones.
                    Assert.Equal({"S", "S", "01;03"}, .Rows(0).ItemArray.Select(Function(o) o.ToString.Trim).ToArray)
                End With
            Finally
                ' Only the sale's rows and its commission are removed here; the group, line and
                ' user rows are replaced at the start of the next run.
                For Each sBanco As String In {P021Banco.StandIn.Loja, Web}
                    Executa(sBanco, "DELETE FROM TB_VENDAS WHERE NRO_VENDA = '000578' DELETE FROM TB_ITENS_MOVIMENTACAO WHERE NRO_MOVIMENTACAO = '000578' " &
                                    "DELETE FROM TB_PAGAMENTOS WHERE NRO_PAGAMENTO = '000578' DELETE FROM TB_ITENS_COMISSAO WHERE NRO_MOVIMENTACAO = '000578'")
                Next
            End Try
        End Sub

    End Class

End Namespace
