Imports System.IO
Imports Tests.P074.Roteiro
Imports Xunit

Namespace P004

    Partial Public Class AtendimentoTests

        ''' <summary>
        ''' Transaction Centre active, its folders in the PBM settings (TRANSACTION: Caminho, ENVIO, RESPOSTA) and
        ''' stubs/TransactionCentre on them, knowing card 6062000000000001 and product 7891000000019 at 25 % off, with
        ''' its pre-authorisation 500001 made; the store's CNPJ and rounding flag set, as the store register (061) sets
        ''' them. Runs the checkout's steps, then gives the client's record of 500001.
        ''' </summary>
        Private Function VendaTransaction(ByVal ParamArray aPassos() As Passo) As Global.TransactionCentre.Autorizador.Autorizacao
            Dim sPasta As String = PbmArquivo("TRANSACTION", "Caminho", "ENVIO", "RESPOSTA")
            oLoja.Executa("UPDATE TB_PBM SET STATUS_PBM = 'A' WHERE COD_PBM = 'T' UPDATE TB_EMPRESAS SET FLG_ARREDONDAMENTO = 'N', NRO_CNPJ = '11222333000181'")
            Faturamento(Date.Today)
            Using oCliente As New Global.TransactionCentre.Autorizador(Path.Combine(sPasta, "Caminho"), Path.Combine(sPasta, "ENVIO"), Path.Combine(sPasta, "RESPOSTA"),
                                                                       {"operadora 00012 PHARMA SAUDE", "cartao 6062000000000001 ANA ROCHA", "produto 7891000000019 20.00 25"})
                Try
                    Assert.Equal("nsu 500001", oCliente.Comando("autoriza 6062000000000001 7891000000019:1"))
                    Abre("C", {Na(Of Atendimento.FormPosicaoPix)(Sub(f) Tecla(f, Keys.F9))}.Concat(aPassos).ToArray)
                Finally
                    FimPbmArquivo("TRANSACTION")
                End Try
                Return oCliente.Autorizacoes("500001")
            End Using
        End Function

        ''' <summary>The checkout's PBM button, Transaction Centre chosen, and the bearer's screen given the operator, seller V1 and the card.</summary>
        Private Shared Function PbmTransaction(ByVal sCartao As String) As Passo()
            Return {Quando(Of Atendimento.FormCheckOut)(Function(f) Pronta(f) AndAlso Controle(Of Button)(f, "PbmButton").Enabled, Sub(f) Controle(Of Button)(f, "PbmButton").PerformClick()),
                    Na(Of Atendimento.FormPBM)(Sub(f)
                                                   Controle(Of ComboBox)(f, "PbmComboBox").SelectedValue = "T"
                                                   Tecla(f, Keys.F12)
                                               End Sub),
                    Quando(Of PBM.FormPortador)(AddressOf Mostrada, Sub(f)
                                                                         Controle(Of ComboBox)(f, "OperadoraComboBox").SelectedIndex = 1
                                                                         Controle(Of Control)(f, "VendedorTextBox").Text = "V1"
                                                                         Controle(Of Control)(f, "CartaoTextBox").Text = sCartao
                                                                         Controle(Of Button)(f, "F12Button").PerformClick()
                                                                     End Sub)}
        End Function

        ''' <summary>
        ''' Transaction Centre at the checkout: a card the client doesn't know refused with its reason, then the card
        ''' whose pre-authorisation it holds: the item loaded at its 25 % discount, effected before the payment, the sale
        ''' paid and, once the receipt's two copies are printed on the SAT, confirmed.
        ''' </summary>
        <Fact>
        Public Sub TransactionCentreAutorizaEConfirmaAVendaNoCheckOut()
            Dim oSat = Integrador(3)
            Dim oAut = VendaTransaction(PbmTransaction("6062000000000099").Concat({Aviso("Processamento recusado!" & vbCrLf & "CARTAO NAO CADASTRADO")}).Concat(PbmTransaction("6062000000000001")).Concat(
                                        {Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 1, Sub(f) Tecla(f, Keys.F12)),
                                         Quando(Of Atendimento.FormCheckOut)(Function(f) Ativo(f, "VlrDescCxTextBox"), Sub(f) Tecla(f.ActiveControl, Keys.Enter)),
                                         Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f) Tecla(Controle(Of Control)(f, "DinheiroTextBox"), Keys.Enter)),
                                         Aviso("Confirma Pagamento ?", "Yes"),
                                         Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                                         Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)
            Assert.True(oAut.Confirmada)
            Assert.Equal({"7000001", oLoja.Ler("SELECT NRO_VENDA FROM TB_VENDAS").Rows(0)(0).ToString.Trim}, {oAut.Numero, oAut.Cupom})
            Assert.Contains("AUTORIZACAO: 7000001 NSU: 500001", String.Join(vbLf, oSat.Result))
            ItemPbm("T", 15D, 5D)
        End Sub

        ''' <summary>A sale with the pre-authorisation loaded, abandoned at the checkout (F9): the client annuls it and no sale is left.</summary>
        <Fact>
        Public Sub TransactionCentreAnulaAoAbandonarAVenda()
            Dim oAut = VendaTransaction(PbmTransaction("6062000000000001").Concat(
                                        {Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 1, Sub(f) Tecla(f, Keys.F9)),
                                         Aviso("Abandona Venda ?", "Yes"),
                                         Aviso("Operação anterior cancelada com sucesso"),
                                         Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                                         Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)
            Assert.True(oAut.Anulada)
            Assert.False(oAut.Efetivada)
            Assert.Equal(0, oLoja.Ler("SELECT NRO_VENDA FROM TB_VENDAS").Rows.Count)
        End Sub

    End Class

End Namespace
