Imports System.IO
Imports Tests.P074.Roteiro
Imports Xunit

Namespace P004

    Partial Public Class AtendimentoTests

        ''' <summary>
        ''' Transaction Centre at the checkout against stubs/TransactionCentre, its folders in the PBM settings
        ''' (TRANSACTION: Caminho, ENVIO, RESPOSTA): the bearer's screen (FormPortador) given the operator, seller V1
        ''' and first a card the client doesn't know, refused with its reason, then the card whose pre-authorisation
        ''' it holds: the item loaded at its 25 % discount, effected before the payment, the sale paid and, once its
        ''' receipt's two copies are printed on the SAT, confirmed. The store's CNPJ and rounding flag are set, as the
        ''' store register (061) sets them.
        ''' </summary>
        <Fact>
        Public Sub TransactionCentreAutorizaEConfirmaAVendaNoCheckOut()
            Dim sPasta As String = PbmArquivo("TRANSACTION", "Caminho", "ENVIO", "RESPOSTA")
            oLoja.Executa("UPDATE TB_PBM SET STATUS_PBM = 'A' WHERE COD_PBM = 'T' UPDATE TB_EMPRESAS SET FLG_ARREDONDAMENTO = 'N', NRO_CNPJ = '11222333000181'")
            Faturamento(Date.Today)
            Dim oSat = Integrador(3)
            Dim Portador As Func(Of String, Passo) = Function(sCartao) Quando(Of PBM.FormPortador)(AddressOf Mostrada, Sub(f)
                                                                                                                        Controle(Of ComboBox)(f, "OperadoraComboBox").SelectedIndex = 1
                                                                                                                        Controle(Of Control)(f, "VendedorTextBox").Text = "V1"
                                                                                                                        Controle(Of Control)(f, "CartaoTextBox").Text = sCartao
                                                                                                                        Controle(Of Button)(f, "F12Button").PerformClick()
                                                                                                                    End Sub)
            Dim Pbm As Passo = Na(Of Atendimento.FormPBM)(Sub(f)
                                                              Controle(Of ComboBox)(f, "PbmComboBox").SelectedValue = "T"
                                                              Tecla(f, Keys.F12)
                                                          End Sub)
            Using oCliente As New Global.TransactionCentre.Autorizador(Path.Combine(sPasta, "Caminho"), Path.Combine(sPasta, "ENVIO"), Path.Combine(sPasta, "RESPOSTA"),
                                                                       {"operadora 00012 PHARMA SAUDE", "cartao 6062000000000001 ANA ROCHA", "produto 7891000000019 20.00 25"})
                Try
                    Assert.Equal("nsu 500001", oCliente.Comando("autoriza 6062000000000001 7891000000019:1"))
                    Abre("C", Na(Of Atendimento.FormPosicaoPix)(Sub(f) Tecla(f, Keys.F9)),
                         Quando(Of Atendimento.FormCheckOut)(AddressOf Pronta, Sub(f) Controle(Of Button)(f, "PbmButton").PerformClick()),
                         Pbm, Portador("6062000000000099"),
                         Aviso("Processamento recusado!" & vbCrLf & "CARTAO NAO CADASTRADO"),
                         Quando(Of Atendimento.FormCheckOut)(Function(f) Controle(Of Button)(f, "PbmButton").Enabled, Sub(f) Controle(Of Button)(f, "PbmButton").PerformClick()),
                         Pbm, Portador("6062000000000001"),
                         Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 1, Sub(f) Tecla(f, Keys.F12)),
                         Quando(Of Atendimento.FormCheckOut)(Function(f) Ativo(f, "VlrDescCxTextBox"), Sub(f) Tecla(f.ActiveControl, Keys.Enter)),
                         Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f) Tecla(Controle(Of Control)(f, "DinheiroTextBox"), Keys.Enter)),
                         Aviso("Confirma Pagamento ?", "Yes"),
                         Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                         Aviso("Confirma Abandono do Check-Out ?", "Yes"))
                Finally
                    FimPbmArquivo("TRANSACTION")
                    oLoja.Executa("UPDATE TB_PBM SET STATUS_PBM = 'I' WHERE COD_PBM = 'T'")
                End Try
                Dim oAut = oCliente.Autorizacoes("500001")
                Assert.True(oAut.Confirmada)
                Assert.Equal({"7000001", oLoja.Ler("SELECT NRO_VENDA FROM TB_VENDAS").Rows(0)(0).ToString.Trim}, {oAut.Numero, oAut.Cupom})
            End Using
            Assert.Contains("AUTORIZACAO: 7000001 NSU: 500001", String.Join(vbLf, oSat.Result))
            ItemPbm("T", 15D, 5D)
        End Sub

    End Class

End Namespace
