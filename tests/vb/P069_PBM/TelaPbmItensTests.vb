' Runs the PBM items screen modally with a one-line sale under the pt-BR culture, drives it
' through keyboard steps, and checks what it shows and what it hands back. Each test builds the
' sale and item tables with the columns the form reads, sets the form's fields, then passes
' ShowDialog to Durante with steps. Each step waits until its condition holds on a form. The last
' step answers the abandon prompt with Yes, which lets ShowDialog return before the asserts run.
Imports Tests.P074.Roteiro
Imports Xunit

Namespace P069

    ''' <summary>
    ''' The PBM items screen (FormPbmItens) as 001's PBM administration (FormPbm) opens it to cancel a
    ''' Farmácia Popular authorisation: the sale and its authorised items handed over.
    ''' </summary>
    Public Class TelaPbmItensTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        Private ReadOnly oLoja As P042.Loja
        Private ReadOnly oCultura As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            ' Amounts on the screen are compared as text with a comma decimal, such as "20,00", so
            ' they depend on this culture.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
            oLoja = New P042.Loja(oFixture)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Threading.Thread.CurrentThread.CurrentCulture = oCultura
            oLoja.Dispose()
        End Sub

        ''' <summary>
        ''' Two boxes of one product on the screen: every control laid out inside the window, the item in
        ''' the grid and its amount as the total; F9 typed on the keyboard and the abandon confirmed leave
        ''' it with nothing cancelled.
        ''' </summary>
        <Fact>
        Public Sub ItensNaTelaAbandonadosPeloTeclado()
            Dim dtVenda As New DataTable
            dtVenda.Columns.Add("NRO_AUTORIZACAO")
            dtVenda.Rows.Add("7001")
            Dim dtItens As New DataTable
            For Each sColuna As String In {"IDE_SEQFIS", "COD_PRODUTO", "DSC_PRODUTO", "COD_UNIDADE"}
                dtItens.Columns.Add(sColuna)
            Next
            ' These four columns are typed Decimal so the form can do arithmetic on them. The text
            ' columns above are left untyped.
            For Each sColuna As String In {"VLR_ITEM", "QTD_PEDIDO", "VLR_LIQUIDO", "VLR_REEMBOLSO"}
                dtItens.Columns.Add(sColuna, GetType(Decimal))
            Next
            ' One line with unit value 10 and quantity 2, so the net amount is 2 × 10 = 20. That
            ' is what LiquidoLabel must show.
            dtItens.Rows.Add("1", "7896000000028", "LOSARTANA 50MG", "UN", 10D, 2D, 20D, 18D)
            ' The fields are set before ShowDialog, so they are already in place when the form
            ' loads.
            Dim oTela As New PBM.FormPbmItens With {._sTipo = "C", ._sTipoPbm = "F", ._dtVenda = dtVenda, ._dtItens = dtItens}
            Dim oFalha As Exception = Nothing
            Dim aTela() As String = Nothing
            Durante(Function() oTela.ShowDialog(),
                    New Passo With {.Quando = Function(f) f Is oTela AndAlso Not P003.Tela.Carregando(f),
                                    .Faz = Sub(f)
                                               Try
                                                   Leiaute.Verifica(f)
                                               Catch ex As Exception
                                                   oFalha = ex
                                               End Try
                                               aTela = {Controle(Of DataGridView)(f, "ProdutoDataGridView").Rows(0).Cells("DSC_PRODUTO").Value, Controle(Of Control)(f, "LiquidoLabel").Text}
                                               Teclado.Tecla(f, "F9")
                                           End Sub},
                    Aviso("Confirma Abandono ?", "Yes"))
            If oFalha IsNot Nothing Then Throw oFalha
            Assert.Equal({"LOSARTANA 50MG", "20,00"}, aTela)
            ' Abandoning with F9 must leave the authorisation unconfirmed.
            Assert.False(oTela._strAutorizacao.bTrnOk)
        End Sub

        ''' <summary>
        ''' The quantity to cancel typed twice in the grid (F6): 1, then 2 again, gives back the line's
        ''' amount for two boxes, its value worked out from the sale's line each time.
        ''' </summary>
        <Fact>
        Public Sub QuantidadeDoCancelamentoDigitadaDuasVezes()
            Dim dtVenda As New DataTable
            dtVenda.Columns.Add("NRO_AUTORIZACAO")
            dtVenda.Rows.Add("7001")
            Dim dtItens As New DataTable
            For Each sColuna As String In {"IDE_SEQFIS", "COD_PRODUTO", "DSC_PRODUTO", "COD_UNIDADE"}
                dtItens.Columns.Add(sColuna)
            Next
            For Each sColuna As String In {"VLR_ITEM", "QTD_PEDIDO", "VLR_LIQUIDO", "VLR_REEMBOLSO"}
                dtItens.Columns.Add(sColuna, GetType(Decimal))
            Next
            dtItens.Rows.Add("1", "7896000000028", "LOSARTANA 50MG", "UN", 10D, 2D, 20D, 18D)
            Dim oTela As New PBM.FormPbmItens With {._sTipo = "C", ._sTipoPbm = "F", ._dtVenda = dtVenda, ._dtItens = dtItens}
            ' Celula reads a cell of the first grid row. Digitado holds once the grid has left
            ' edit mode, which means the typed value has been committed.
            Dim Celula As Func(Of Form, String, Object) = Function(f, sColuna) Controle(Of DataGridView)(f, "ProdutoDataGridView").Rows(0).Cells(sColuna).Value
            Dim Digitado As Func(Of Form, Boolean) = Function(f) f Is oTela AndAlso Not Controle(Of DataGridView)(f, "ProdutoDataGridView").IsCurrentCellInEditMode
            Dim sTotal As String = Nothing
            Durante(Function() oTela.ShowDialog(),
                    New Passo With {.Quando = Function(f) f Is oTela AndAlso Not P003.Tela.Carregando(f),
                                    .Faz = Sub(f)
                                               Teclado.Tecla(f, "F6")
                                               Teclado.Digita(f, "1")
                                               Teclado.Envia(f, "Return")
                                           End Sub},
                    New Passo With {.Quando = Function(f) Digitado(f) AndAlso CStr(Celula(f, "VALOR_TOTAL")) = "10,00",
                                    .Faz = Sub(f)
                                               Teclado.Digita(f, "2")
                                               Teclado.Envia(f, "Return")
                                           End Sub},
                    New Passo With {.Quando = Function(f) Digitado(f) AndAlso CDec(Celula(f, "QTD_PEDIDO")) = 2D,
                                    .Faz = Sub(f)
                                               sTotal = CStr(Celula(f, "VALOR_TOTAL"))
                                               ' F6 and then F9 are pressed. The abandon prompt
                                               ' that follows is answered by the last step.
                                               Teclado.Tecla(f, "F6", "F9")
                                           End Sub},
                    Aviso("Confirma Abandono ?", "Yes"))
            Assert.Equal("20,00", sTotal)
        End Sub

    End Class

End Namespace
