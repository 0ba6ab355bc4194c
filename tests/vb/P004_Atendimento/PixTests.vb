Imports System.IO
Imports Auxiliares.Publicas
Imports Tests.P074.Roteiro
Imports Xunit

Namespace P004

    Partial Public Class AtendimentoTests

        ''' <summary>The till takes Pix, and the store's static Pix key, holder and city are in online.ini [Pix].</summary>
        Private Sub AceitaPix()
            oLoja.Executa("UPDATE TB_DADOS_CAIXA SET FLG_PIX = 'S' WHERE COD_USUARIO_SISTEMA = 'V1'")
            For Each aChave As String() In {({"Chave", "12345678000195"}), ({"Titular", "FARMACIA TESTE"}), ({"Cidade", "SANTOS"})}
                objINI.VarIni("Pix", aChave(0), aChave(1), Path.Combine(oLoja.Pasta, "online.ini"), "W")
            Next
        End Sub

        ''' <summary>The Pix field of the payment, 10,00 and Enter: the QR code of the store's key opens.</summary>
        Private Shared Function PagaPix() As Passo
            Return Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f)
                                                                                Controle(Of TextBox)(f, "PixTextBox").Text = "10,00"
                                                                                Tecla(Controle(Of Control)(f, "PixTextBox"), Keys.Enter)
                                                                            End Sub)
        End Function

        ''' <summary>
        ''' A checkout paid by Pix: the QR code of the store's key is shown (012), the operator confirms
        ''' that it was paid, the CF-e goes to the SAT with the Pix and the sale records its Pix payment.
        ''' </summary>
        <Fact>
        Public Sub VendaPagaPorPixNoCheckOut()
            AceitaPix()
            Dim oQrCode As Form = Nothing
            Dim oImagem As Drawing.Image = Nothing
            Dim oSat = Integrador()
            Abre("C", AtePagamento.Concat({PagaPix(),
                 Na(Of Atendimento.FormPixQrCode)(Sub(f)
                                                      oQrCode = f
                                                      oImagem = Controle(Of PictureBox)(f, "picQrCode").Image
                                                      Tecla(f, Keys.F12)
                                                  End Sub),
                 Aviso("Pagamento Efetuado com Sucesso ?", "Yes"),
                 Aviso("Confirma Pagamento ?", "Yes"),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)
            ' The QR code's screen is disposed once the payment has taken it.
            Assert.NotNull(oImagem)
            Assert.True(oQrCode.IsDisposed)
            Assert.Contains("14|17|10.00|", oSat.Result)
            Dim drPagamento As DataRow = Assert.Single(oLoja.Ler("SELECT COD_MEIO_PAGAMENTO, VLR_PAGAMENTO FROM TB_PAGAMENTOS").Rows.Cast(Of DataRow))
            Assert.Equal(Atendimento.FormPagamentoPix.MeioPagamento.PIX, CType(CInt(drPagamento("COD_MEIO_PAGAMENTO")), Atendimento.FormPagamentoPix.MeioPagamento))
            Assert.Equal(10D, CDec(drPagamento("VLR_PAGAMENTO")))
            Assert.Equal(10D, CDec(oLoja.Ler("SELECT VLR_PIX_VENDAS FROM TB_DADOS_CAIXA WHERE COD_USUARIO_SISTEMA = 'V1'").Rows(0)(0)))
        End Sub

        ''' <summary>The Pix not received (F9 on the QR code): no Pix payment is kept and the sale is paid in cash.</summary>
        <Fact>
        Public Sub PixNaoRecebidoFicaForaDoPagamento()
            AceitaPix()
            Dim oSat = Integrador()
            Abre("C", AtePagamento.Concat({PagaPix(),
                 Na(Of Atendimento.FormPixQrCode)(Sub(f) Tecla(f, Keys.F9)),
                 Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f) Tecla(Controle(Of Control)(f, "DinheiroTextBox"), Keys.Enter)),
                 Aviso("Confirma Pagamento ?", "Yes"),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)
            Assert.Contains("14|01|10.00|", oSat.Result)
            Assert.Equal(1, CInt(Assert.Single(oLoja.Ler("SELECT COD_MEIO_PAGAMENTO FROM TB_PAGAMENTOS").Rows.Cast(Of DataRow))(0)))
        End Sub

    End Class

End Namespace
