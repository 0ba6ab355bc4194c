Imports Tests.P043
Imports Xunit

Namespace P060

    ''' <summary>Estoque's sub-menu: each button opens its screen, clicked as the user does behind the licence check.</summary>
    Public Class EstoqueMenuTests
        Inherits Programa

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            MyBase.New(oFixture, True)
        End Sub

        ''' <summary>Avaliação: the period, then the inventory valuation (033).</summary>
        <Fact>
        Public Sub AvaliacaoAbre()
            AbreItem(Of EvteVik.FormEstoque)("EstoqueButton", "bt_avaliacaoRedim",
                 Fechada(Of Almevik.FormDat002)(),
                 Fechada(Of FormAva001.FormAva001)())
        End Sub

        ''' <summary>Impressão: the stock reports' picker (030).</summary>
        <Fact>
        Public Sub ImpressaoAbreOsRelatorios()
            AbreItem(Of EvteVik.FormEstoque)("EstoqueButton", "ImprimeButtonRedim",
                 Fechada(Of Estoque_Imprime.FrmEscolha)())
        End Sub

        ''' <summary>Inventário: the inventory's choice of catalogue, print or count (039).</summary>
        <Fact>
        Public Sub InventarioPerguntaAAlternativa()
            AbreItem(Of EvteVik.FormEstoque)("EstoqueButton", "InventarioButtonRedim",
                 Escolhe("Sair"))
        End Sub

        ''' <summary>
        ''' Movimentação Controlados: in a pharmacy (the store's COD_RAMO M) the controlled drugs' movements (029);
        ''' a date typed and Enter list that day's movements, in the columns the list lays out, the grid as wide as
        ''' they are; Escape leaves it.
        ''' </summary>
        <Fact>
        Public Sub ControladosAbreNaFarmacia()
            Executa("UPDATE TB_EMPRESAS SET COD_RAMO = 'M' WHERE COD_LOJA = '0001' DELETE FROM TB_ITENS_MOVIMENTACAO WHERE COD_LOJA = '0001' AND NRO_MOVIMENTACAO = '6001' " &
                    "INSERT INTO TB_ITENS_MOVIMENTACAO (COD_LOJA, NRO_MOVIMENTACAO, DTA_MOVIMENTACAO, COD_PRODUTO, DSC_PRODUTO, IDE_SEQFIS, FLG_MOVIMENTACAO, FLG_OPERACAO, QTD_PEDIDO, NRO_LOTE, FLG_CONTROLE) " &
                    "VALUES ('0001', '6001', '20240517', '7891000000608', 'CLONAZEPAM 2MG', 1, 'R', 'E', 2, 'L6001', 'S')")
            Dim sColunas As String = Nothing
            Dim aLarguras() As Integer = Nothing
            Try
                AbreItem(Of EvteVik.FormEstoque)("EstoqueButton", "MovControladoButtonRedim",
                     Pronta(Of Estoque_Controlado.FormMovimentacao)(Sub(f) f.BeginInvoke(New Action(Sub()
                                                                                                      Teclado.Digita(f, "17052024")
                                                                                                      Teclado.Tecla(f, "Return")
                                                                                                  End Sub))),
                     Pronta(Of Estoque_Controlado.FormBrowseControlados)(Sub(f)
                                                                            Dim oGrade = Passos.Controle(Of DataGridView)(f, "DGMovProdControl")
                                                                            Dim aVisiveis = oGrade.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible)
                                                                            sColunas = String.Join("|", aVisiveis.Select(Function(c) c.HeaderText))
                                                                            aLarguras = {aVisiveis.Sum(Function(c) c.Width), oGrade.Width}
                                                                            f.BeginInvoke(New Action(Sub() Teclado.Tecla(f, "Escape")))
                                                                        End Sub),
                     Fechada(Of Estoque_Controlado.FormMovimentacao)())
            Finally
                Executa("UPDATE TB_EMPRESAS SET COD_RAMO = NULL WHERE COD_LOJA = '0001' DELETE FROM TB_ITENS_MOVIMENTACAO WHERE COD_LOJA = '0001' AND NRO_MOVIMENTACAO = '6001'")
            End Try
            Assert.Equal("Movim.|Código|Produto|Tipo|Lote|I|S|DOC|Nr DOC|PBM|C", sColunas)
            Assert.InRange(aLarguras(1), aLarguras(0), aLarguras(0) + 40)
        End Sub

    End Class

End Namespace
