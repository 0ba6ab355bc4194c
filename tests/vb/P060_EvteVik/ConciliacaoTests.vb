' Runs the conciliation screen through the user interface on a product seeded for this test, then
' reads its stock and lot back from the database. The seeded stock and lot both hold 10, while the
' only movement since today is an entry of 6 from a previous stock of 0. The conciliation should
' therefore rebuild the stock as 0 + 6 = 6 and bring the lot down to match. The Finally block
' deletes every seeded row by product code, so a failed step leaves nothing behind.
Imports Tests.P043
Imports Xunit

Namespace P060

    ''' <summary>Manutenção → Conciliação (FormAcerto): the stock of a product rebuilt from its movements since a date, its lots brought down to it.</summary>
    Public Class ConciliacaoTests
        Inherits Programa

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            MyBase.New(oFixture, True)
        End Sub

        ''' <summary>
        ''' A product whose only movement since the date is an entry of 6, with one lot of 10: the conciliation of the
        ''' product, typed with the date and run with F12, leaves its stock at 6 and its lot at 6, still active.
        ''' </summary>
        <Fact>
        Public Sub ConciliacaoBaixaOLoteAoEstoque()
            ' "C60" plus nine hex characters of a new GUID gives a 12-character code unique to
            ' each run, which keeps every WHERE clause here away from other tests' rows.
            Dim sProduto As String = "C60" & Guid.NewGuid.ToString("N").Substring(0, 9)
            ' The movement is dated today at 10:00, inside a period that starts today, and the lot
            ' expires a year ahead.
            Executa("INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO) VALUES (@PROD, 'CONCILIA TESTE') " &
                    "INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, QTA_ESTOQUE, STATUS_PRODUTO) VALUES ('0001', @PROD, 10, 'A') " &
                    "INSERT INTO TB_ITENS_MOVIMENTACAO (COD_LOJA, COD_PRODUTO, DSC_PRODUTO, NRO_MOVIMENTACAO, FLG_MOVIMENTACAO, FLG_OPERACAO, DTA_MOVIMENTACAO, IDE_SEQFIS, " &
                    "QTD_ESTOQUE_ANTERIOR, QTD_PEDIDO, QTD_ESTOQUE, STS_ITEM_MOVIMENTACAO) VALUES ('0001', @PROD, 'CONCILIA TESTE', 'C60', 'E', 'E', @DATA, 1, 0, 6, 6, 'A') " &
                    "INSERT INTO TB_LOTE (NRO_LOTE, COD_PRODUTO, COD_LOJA, STATUS_LOTE, QTA_LOTE, QTA_ENTRADA, DTA_VENCIMENTO, NRO_MOVIMENTACAO, DTA_MOVIMENTACAO) " &
                    "VALUES ('L60', @PROD, '0001', 'A', 10, 10, @VENC, 'C60', @DATA)",
                    "@PROD", sProduto, "@DATA", Date.Today.AddHours(10), "@VENC", Date.Today.AddYears(1))
            Try
                ' After the screen is opened from Manutenção, the first message box is answered
                ' Yes whatever its text. The next must be the confirmation naming the product and
                ' date.
                Abrir(Liberado(), Botao("ConfiguracaoButton"), Pronta(Of EvteVik.FormManutencao)(Sub(f) Passos.Clica(f, "ConciliacaoButtonRedim")),
                      Pronta(Of EvteVik.FormAcerto)(Sub(oTela)
                                                        ' The code field is clicked through Teclado first,
                                                        ' so the typed code lands in it as a user's would.
                                                        Dim oCodigo As Control = Passos.Controle(Of Control)(oTela, "CodigoTextBox")
                                                        Teclado.Clica(oCodigo, oCodigo.ClientRectangle)
                                                        Teclado.Digita(oTela, sProduto)
                                                        Dim oData As Control = Passos.Controle(Of Control)(oTela, "DataMaskedTextBox")
                                                        Teclado.Clica(oData, oData.ClientRectangle)
                                                        ' Home puts the caret at the start of the masked
                                                        ' date before its eight digits are typed.
                                                        Teclado.Tecla(oTela, "Home")
                                                        Teclado.Digita(oTela, Date.Today.ToString("ddMMyyyy"))
                                                        ' The run counts as finished only when InfoLabel
                                                        ' reads "Fim da Conciliação" and F12 is enabled
                                                        ' again; only then are the screens closed.
                                                        Passos.Clica(oTela, "F12Button")
                                                    End Sub),
                      Function(oTopo) Passos.Mensagem(oTopo) IsNot Nothing AndAlso Passos.Responde(Passos.Mensagem(oTopo), "Yes")(oTopo),
                      Passos.Responde("Conciliação de " & sProduto & " Com Data Inicial de " & Date.Today.ToString("dd/MM/yyyy") & ", Confirma ?", "Yes"),
                      Function(oTopo) TypeOf oTopo Is EvteVik.FormAcerto AndAlso Passos.Controle(Of Label)(oTopo, "InfoLabel").Text = "Fim da Conciliação" AndAlso
                                      Passos.Controle(Of Button)(oTopo, "F12Button").Enabled,
                      Fecha(Of EvteVik.FormAcerto)(), Fecha(Of EvteVik.FormManutencao)(), Sair())
                Assert.Equal(6D, CDec(Ler("SELECT QTA_ESTOQUE FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = '0001' AND COD_PRODUTO = '" & sProduto & "'").Rows(0)(0)))
                Dim drLote As DataRow = Ler("SELECT QTA_LOTE, STATUS_LOTE FROM TB_LOTE WHERE COD_LOJA = '0001' AND COD_PRODUTO = '" & sProduto & "'").Rows(0)
                ' Formatting with "0" turns a stored 6.000 into "6", so the comparison ignores the
                ' column's scale. Status 'A' shows the lot stays active.
                Assert.Equal({"6", "A"}, {CDec(drLote(0)).ToString("0"), drLote(1).ToString})
            Finally
                ' Lot, movement and stock rows are deleted before the basic product row they refer
                ' to.
                Executa("DELETE FROM TB_LOTE WHERE COD_PRODUTO = @PROD DELETE FROM TB_ITENS_MOVIMENTACAO WHERE COD_PRODUTO = @PROD " &
                        "DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = @PROD DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = @PROD", "@PROD", sProduto)
            End Try
        End Sub

    End Class

End Namespace
