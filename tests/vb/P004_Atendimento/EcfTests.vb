Imports System.IO
Imports Tests.P074.Roteiro
Imports Xunit

Namespace P004

    Partial Public Class AtendimentoTests

        ''' <summary>
        ''' Terminal 01 as a fiscal-printer (ECF) terminal in 080: printer 1 (BEMA), terminal type F, its ECF file
        ''' installed; the operation of product 400 is the store's principal one (the one the product's lookup joins).
        ''' </summary>
        Private Sub TerminalEcf()
            oLoja.Executa("DELETE FROM TB_IMPRESSORAS_FISCAL INSERT INTO TB_IMPRESSORAS_FISCAL (COD_IMPRESSORAS_FISCAL, DSC_IMPRESSORAS_FISCAL, COD_LOJA) VALUES ('1', 'BEMA', '0001') " &
                          "UPDATE TB_TERMINAL SET COD_IMPRESSORA_FISCAL = '1', FLG_TIPO_TERMINAL = 'F' WHERE COD_TERMINAL = '01' UPDATE TB_OPERACAO_FISCAL SET FLG_PRINCIPAL = 'S'")
            File.WriteAllText(Path.Combine(oLoja.Pasta, "ECF0001.001"), "")
        End Sub

        ''' <summary>
        ''' Product 400 typed at the ECF terminal's checkout and paid with 20,00 in cash; gives the ImpressoraFiscal
        ''' stand-in's paper (Impressora.txt in the working folder).
        ''' </summary>
        Private Function VendaNoEcf() As String
            TerminalEcf()
            Abre("C", AtePagamento.Concat({
                 Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f)
                                                                              Controle(Of TextBox)(f, "DinheiroTextBox").Text = "20,00"
                                                                              Tecla(Controle(Of Control)(f, "DinheiroTextBox"), Keys.Enter)
                                                                          End Sub),
                 Aviso("Confirma Pagamento ?", "Yes"),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)
            Return File.ReadAllText(Path.Combine(oLoja.Pasta, "Impressora.txt"), Text.Encoding.Default)
        End Function

        ''' <summary>The sale on the ECF: the receipt's COO and CCF in the sale's row, its item, total, payment and change on the paper.</summary>
        <Fact>
        Public Sub VendaNoEcfPagaNoCheckOut()
            Dim sPapel As String = VendaNoEcf()
            Dim drVenda As DataRow = oLoja.Ler("SELECT * FROM TB_VENDAS").Rows(0)
            Assert.Equal(10D, CDec(drVenda("VLR_VENDA")))
            Assert.Equal({"1", "1"}, {CInt(drVenda("COO")).ToString, CInt(drVenda("CCF")).ToString})
            Assert.Equal("400", oLoja.Ler("SELECT COD_PRODUTO FROM TB_ITENS_MOVIMENTACAO WHERE NRO_MOVIMENTACAO = @V AND FLG_MOVIMENTACAO = 'V'", "@V", drVenda("NRO_VENDA")).Rows(0)(0).ToString.Trim)
            Assert.Equal(10D, CDec(oLoja.Ler("SELECT VLR_PAGAMENTO FROM TB_PAGAMENTOS WHERE NRO_PAGAMENTO = @V", "@V", drVenda("NRO_VENDA")).Rows(0)(0)))
            Assert.Contains("COO:000001" & vbLf & "CCF:000001  CUPOM FISCAL" & vbLf & "001 400 DIPIRONA 500MG", sPapel.Replace(vbCr, ""))
            Assert.Contains("1 UN x 10,00  T18,00%  10,00", sPapel)
            Assert.Contains("TOTAL R$ 10,00", sPapel)
            Assert.Contains("TROCO R$ 10,00", sPapel)
            Assert.Contains("FIM DO CUPOM COO:000001", sPapel)
        End Sub

        ''' <summary>Product 400 typed at the checkout and paid with a 10,00 card through the TEF, whose client approves it.</summary>
        Private Sub VendaNoCartaoDoTef()
            Abre("C", AtePagamento.Concat({
                 Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f)
                                                                              Controle(Of TextBox)(f, "CartaoOnTextBox").Text = "10,00"
                                                                              Tecla(Controle(Of Control)(f, "CartaoOnTextBox"), Keys.Enter)
                                                                          End Sub),
                 Na(Of wfrmMsgRetorno.frmMsgDisplay)(Sub(f) Tecla(f, Keys.Escape)),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)
        End Sub

        ''' <summary>The card paid through the TEF on the ECF: the receipt's card payment, then the card voucher linked to it with the TEF's slip.</summary>
        <Fact>
        Public Sub CartaoDoTefNoComprovanteVinculadoDoEcf()
            TerminalEcf()
            Using oTef As TefCliente.Cliente = ClienteTef(100000)
                VendaNoCartaoDoTef()
                Assert.Equal({"000001"}, oTef.Confirmadas)
            End Using
            Dim sPapel As String = File.ReadAllText(Path.Combine(oLoja.Pasta, "Impressora.txt"), Text.Encoding.Default)
            Dim iCcd As Integer = sPapel.IndexOf("COMPROVANTE CRÉDITO OU DÉBITO")
            Assert.True(iCcd > sPapel.IndexOf("FIM DO CUPOM COO:000001"), sPapel)
            Assert.Contains("COO do cupom: 000001", sPapel.Substring(iCcd))
            Assert.Contains("NSU 000001", sPapel.Substring(iCcd))
        End Sub

        ''' <summary>
        ''' The ECF till closed after the sale (F3), with the Z reduction's hour typed for terminal 01 on the Sistema screen as
        ''' 00:00:00: the cash swept, the X reading and the Z reduction confirmed with no question on the hour, the day's
        ''' counters and its 10,00 at 18% kept in TB_ECF and TB_DADOS_ECF and printed on the paper.
        ''' </summary>
        <Fact>
        Public Sub FechamentoDoCaixaEcfFazLeituraXeReducaoZ()
            Try
                NoSistema({"HorarioReducaozTextBox", "00:00:00"})
                VendaNoEcf()
                Abre("C", Na(Of Atendimento.FormPosicaoPix)(Sub(f) Tecla(f, Keys.F3)),
                     Aviso("Confirma Fechamento de Caixa ?", "Yes"),
                     Aviso("Efetua Leitura 'X' ?", "Yes"),
                     Aviso("Efetua Redução 'Z' ?", "Yes"),
                     Aviso("Confirma Redução 'Z' de " & Date.Today.ToString("dd/MM/yyyy") & " ?", "Yes"))
            Finally
                oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE DSC_CHAVE = 'HORARIO REDUCAO Z'")
            End Try
            Dim sPapel As String = File.ReadAllText(Path.Combine(oLoja.Pasta, "Impressora.txt"), Text.Encoding.Default)
            Dim drEcf As DataRow = oLoja.Ler("SELECT * FROM TB_ECF").Rows(0)
            Assert.Equal({Date.Today, Date.Today}, {CDate(drEcf("DTA_ECF")), CDate(drEcf("DTA_REDUCAO")).Date})
            Assert.Equal({"000001", "1", "10"}, {drEcf("COO_INICIAL").ToString.Trim, drEcf("NRO_REDUCAOZ").ToString.Trim, CDec(drEcf("VLR_BRUTO")).ToString("0.##")})
            Dim drDados As DataRow = oLoja.Ler("SELECT * FROM TB_DADOS_ECF").Rows(0)
            Assert.Equal({"T", "18", "10", "1,8"}, {drDados("COD_TRIBUTADO").ToString.Trim, CDec(drDados("PER_TRIBUTACAO")).ToString("0.##"), CDec(drDados("VLR_VENDA")).ToString("0.##"), CDec(drDados("VLR_ICM")).ToString("0.##")})
            Dim iX As Integer = sPapel.IndexOf("LEITURA X"), iZ As Integer = sPapel.IndexOf("REDUÇÃO Z")
            Assert.True(iX > 0 AndAlso iZ > iX, sPapel)
            Assert.Contains("VENDA BRUTA: 10,00", sPapel.Substring(iZ))
            Assert.Contains("T 18,00%  10,00", sPapel.Substring(iZ))
        End Sub

        ''' <summary>
        ''' The Z reduction's hour typed for terminal 01 on the Sistema screen as 23:59:59: closing the ECF till before it asks
        ''' whether to reduce anyway, which would block the day's sales; answered No, no Z reduction is made.
        ''' </summary>
        <Fact>
        Public Sub ReducaoZAntesDoHorarioDoSistemaPerguntaAntes()
            Try
                NoSistema({"HorarioReducaozTextBox", "23:59:59"})
                VendaNoEcf()
                Abre("C", Na(Of Atendimento.FormPosicaoPix)(Sub(f) Tecla(f, Keys.F3)),
                     Aviso("Confirma Fechamento de Caixa ?", "Yes"),
                     Aviso("Efetua Leitura 'X' ?", "Yes"),
                     Aviso("Efetua Redução 'Z' ?", "Yes"),
                     Aviso("Confirma Redução 'Z' de " & Date.Today.ToString("dd/MM/yyyy") & " ?", "Yes"),
                     Aviso("Horário Para Redução 'Z' Inferior ao Configurado", "No"))
            Finally
                oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE DSC_CHAVE = 'HORARIO REDUCAO Z'")
            End Try
            Assert.DoesNotContain("REDUÇÃO Z", File.ReadAllText(Path.Combine(oLoja.Pasta, "Impressora.txt"), Text.Encoding.Default))
        End Sub

    End Class

End Namespace
