' Drives the controlled-movement screen from the menu through keys and clicks. Each test sets the
' store's COD_RAMO to 'M' and clears it again in Finally. The first test seeds a sale that has no
' previous-stock figure. It walks date entry, the browse list, the lot grid and saving, then reads
' back the saved lot and stock chain. The other two take F7's third browse entry into book choice
' and the period form, checking the empty book list and the blank-year warning.
Imports System.Windows.Forms
Imports Tests.P043
Imports Xunit

Namespace P029

    ''' <summary>Estoque → Movimentação Controlados from the menu, typed through the display as a user does.</summary>
    Public Class MovimentacaoTests
        Inherits P060.Programa

        Private Const Produto As String = "7891000000615"

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            MyBase.New(oFixture, True)
        End Sub

        ''' <summary>
        ''' A sale item that carries no stock figure (QTD_ESTOQUE_ANTERIOR NULL, as 072's monthly copies of a sale write
        ''' it) opens with its date and a stock of 0; its lot typed in the lot grid and F12 save the prescription, and
        ''' the stock is chained from 0.
        ''' </summary>
        <Fact>
        Public Sub VendaSemEstoqueAnteriorRecebeOLoteEAReceita()
            ' The stock table holds 5, but the sale of 1 on 17/06/2024 is inserted without stock
            ' columns, so the screen has no previous figure to read from the movement.
            Executa("UPDATE TB_EMPRESAS SET COD_RAMO = 'M' WHERE COD_LOJA = '0001' " &
                    "DELETE FROM TB_ITENS_MOVIMENTACAO WHERE COD_PRODUTO = @P DELETE FROM TB_ITENS_CONTROLADO WHERE COD_PRODUTO = @P " &
                    "DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = @P DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = @P " &
                    "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_UNIDADE) VALUES (@P, 'DIAZEPAM 10MG', 'CX') " &
                    "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, FLAG_CONTROLE, QTA_ESTOQUE) VALUES (@P, '0001', 'S', 5) " &
                    "INSERT INTO TB_ITENS_MOVIMENTACAO (COD_LOJA, NRO_MOVIMENTACAO, DTA_MOVIMENTACAO, COD_PRODUTO, DSC_PRODUTO, IDE_SEQFIS, FLG_MOVIMENTACAO, QTD_PEDIDO, STS_ITEM_MOVIMENTACAO) " &
                    "VALUES ('0001', '6101', '20240617 10:00:00', @P, 'DIAZEPAM 10MG', 1, 'V', 1, 'Q')", "@P", Produto)
            Dim sTela As String = Nothing
            Try
                AbreItem(Of EvteVik.FormEstoque)("EstoqueButton", "MovControladoButtonRedim",
                     Pronta(Of Estoque_Controlado.FormMovimentacao)(Sub(f) f.BeginInvoke(New Action(Sub()
                                                                                                      ' The date is typed as bare digits and shows as
                                                                                                      ' 17/06/2024.
                                                                                                      Teclado.Digita(f, "17062024")
                                                                                                      Teclado.Tecla(f, "Return")
                                                                                                  End Sub))),
                     Pronta(Of Estoque_Controlado.FormBrowseControlados)(Sub(f) f.BeginInvoke(New Action(Sub() Teclado.Tecla(f, "Return")))),
                     Pronta(Of Estoque_Controlado.FormMovimentacao)(Sub(f)
                                                                        ' Date and opening stock are captured as the screen
                                                                        ' first shows them, before the lot is entered.
                                                                        sTela = Passos.Controle(Of Control)(f, "txt_Data").Text & "|" & Passos.Controle(Of Control)(f, "txt_EstoqueIni").Text
                                                                        ' Enter in the lot field, where the movement leaves the focus, opens the lot grid.
                                                                        f.BeginInvoke(New Action(Sub() Teclado.Tecla(f, "Return")))
                                                                    End Sub),
                     Pronta(Of Estoque_Controlado.FormTrocaLote)(Sub(f) f.BeginInvoke(New Action(Sub()
                                                                                                  ' Lot L2406, then quantity 1, then F12 to accept the
                                                                                                  ' grid.
                                                                                                  Teclado.Digita(f, "L2406")
                                                                                                  Teclado.Tecla(f, "Return")
                                                                                                  Teclado.Digita(f, "1")
                                                                                                  Teclado.Tecla(f, "Return", "F12")
                                                                                              End Sub))),
                     Passos.Responde("Confirma Atualização de Lote ?", "Yes"),
                     Pronta(Of Estoque_Controlado.FormMovimentacao)(Sub(f) f.BeginInvoke(New Action(Sub() Teclado.Tecla(f, "F12")))),
                     Function(oTopo) TypeOf oTopo Is Estoque_Controlado.FormMovimentacao AndAlso Passos.Controle(Of Control)(oTopo, "txt_Operacao").Text = "Consulta" AndAlso
                                     Passos.Em(Of Form)(Sub(f) f.BeginInvoke(New Action(Sub() Teclado.Tecla(f, "Escape"))))(oTopo))
                ' Joins the product's controlled row and its movement by product code.
                Dim dt As DataTable = Ler("SELECT C.NRO_LOTE, M.QTD_ESTOQUE_ANTERIOR, M.QTD_ESTOQUE FROM TB_ITENS_CONTROLADO C, TB_ITENS_MOVIMENTACAO M " &
                                          "WHERE C.COD_PRODUTO = M.COD_PRODUTO AND M.COD_PRODUTO = '" & Produto & "'")
                Assert.Equal("17/06/2024|0", sTela)
                ' Chained from 0: previous 0 − sale 1 = −1. The 5 in the stock table is not used.
                Assert.Equal("L2406|0|-1", String.Join("|", dt.Rows(0)("NRO_LOTE"), CInt(dt.Rows(0)("QTD_ESTOQUE_ANTERIOR")), CInt(dt.Rows(0)("QTD_ESTOQUE"))))
            Finally
                Executa("UPDATE TB_EMPRESAS SET COD_RAMO = NULL WHERE COD_LOJA = '0001' " &
                        "DELETE FROM TB_ITENS_MOVIMENTACAO WHERE COD_PRODUTO = @P DELETE FROM TB_ITENS_CONTROLADO WHERE COD_PRODUTO = @P", "@P", Produto)
            End Try
        End Sub

        ''' <summary>
        ''' F7's Notificação-Receita in a store with no book types registered yet: the book's choice has no list to
        ''' offer, and its F12 goes back to the movements screen without a book, as its blank row does.
        ''' </summary>
        <Fact>
        Public Sub NotificacaoSemTiposDeLivroVoltaSemEscolha()
            Executa("UPDATE TB_EMPRESAS SET COD_RAMO = 'M' WHERE COD_LOJA = '0001'")
            ' −1 tells apart "FormLivro never reached" from an empty list.
            Dim iLivros As Integer = -1
            Try
                AbreItem(Of EvteVik.FormEstoque)("EstoqueButton", "MovControladoButtonRedim",
                     Pronta(Of Estoque_Controlado.FormMovimentacao)(Sub(f) f.BeginInvoke(New Action(Sub() Teclado.Tecla(f, "F7")))),
                     Pronta(Of Estoque_Controlado.FormBrowse)(Sub(f) f.BeginInvoke(New Action(Sub() Teclado.Tecla(f, "Down", "Down", "Down", "Return")))),
                     Pronta(Of Estoque_Controlado.FormLivro)(Sub(f)
                                                                 iLivros = Passos.Controle(Of ComboBox)(f, "cb_Livro").Items.Count
                                                                 f.BeginInvoke(New Action(Sub() Teclado.Tecla(f, "F12")))
                                                             End Sub),
                     Pronta(Of Estoque_Controlado.FormMovimentacao)(Sub(f) f.BeginInvoke(New Action(Sub() Teclado.Tecla(f, "Escape")))))
            Finally
                Executa("UPDATE TB_EMPRESAS SET COD_RAMO = NULL WHERE COD_LOJA = '0001'")
            End Try
            ' Checked after Finally, so the store is reset even if the walk fails.
            Assert.Equal(0, iLivros)
        End Sub

        ''' <summary>
        ''' F7's Notificação-Receita with a book chosen and only the month typed in the period: the year is refused with
        ''' its warning (the blank year's conversion threw, an error box), and F9 then leaves without a period.
        ''' </summary>
        <Fact>
        Public Sub NotificacaoComAnoEmBrancoAvisa()
            ' One book type, so the book list has a choice to accept.
            Executa("UPDATE TB_EMPRESAS SET COD_RAMO = 'M' WHERE COD_LOJA = '0001' " &
                    "INSERT INTO TB_TIPO_LIVRO (COD_TIPO_LIVRO, DSC_TIPO_LIVRO) VALUES ('B1', 'RECEITA B1')")
            Try
                AbreItem(Of EvteVik.FormEstoque)("EstoqueButton", "MovControladoButtonRedim",
                     Pronta(Of Estoque_Controlado.FormMovimentacao)(Sub(f) f.BeginInvoke(New Action(Sub() Teclado.Tecla(f, "F7")))),
                     Pronta(Of Estoque_Controlado.FormBrowse)(Sub(f) f.BeginInvoke(New Action(Sub() Teclado.Tecla(f, "Down", "Down", "Down", "Return")))),
                     Pronta(Of Estoque_Controlado.FormLivro)(Sub(f) f.BeginInvoke(New Action(Sub() Teclado.Tecla(f, "F12")))),
                     Pronta(Of Estoque_Controlado.FormDat003)(Sub(f) f.BeginInvoke(New Action(Sub()
                                                                                                ' Only the month is typed. Return leaves the year
                                                                                                ' blank, which brings up the year warning.
                                                                                                Teclado.Digita(f, "05")
                                                                                                Teclado.Tecla(f, "Return")
                                                                                            End Sub))),
                     Passos.Responde("Formato Incorreto Para o Ano !", "OK"),
                     Pronta(Of Estoque_Controlado.FormDat003)(Sub(f)
                                                                  ' F9 is clicked on its button, and with no period
                                                                  ' the form warns again before returning to
                                                                  ' movements.
                                                                  Dim oF9 As Control = Passos.Controle(Of Control)(f, "F9Button")
                                                                  f.BeginInvoke(New Action(Sub() Teclado.Clica(oF9, oF9.ClientRectangle)))
                                                              End Sub),
                     Passos.Responde("Informe o Período !", "OK"),
                     Pronta(Of Estoque_Controlado.FormMovimentacao)(Sub(f) f.BeginInvoke(New Action(Sub() Teclado.Tecla(f, "Escape")))))
            Finally
                ' Resets the store and removes the book type added for this test.
                Executa("UPDATE TB_EMPRESAS SET COD_RAMO = NULL WHERE COD_LOJA = '0001' DELETE FROM TB_TIPO_LIVRO WHERE COD_TIPO_LIVRO = 'B1'")
            End Try
        End Sub

    End Class

End Namespace
