' Tests of settings that change the counter and the checkout. Each test writes a setting, either
' on the Sistema screen through NoSistema or in online.ini, and then runs a script of screens and
' prompts through Abre. It then checks the result in the store's database, on a control, or in the
' SAT lines collected by Integrador. Cleanup that deletes the setting or bank row sits in Finally,
' so it runs even when the script fails. The tests built on AtePagamento start from a 10,00 sale
' taken up to payment.
Imports Tests.P074.Roteiro
Imports Xunit

Namespace P004

    Partial Public Class AtendimentoTests

        ''' <summary>
        ''' The CPF floor typed on the Sistema screen (tab Terminais, GERAL / FORCA CPF) at 5,00: the 10,00 sale above it
        ''' asks for the customer or CPF (the identification opens; left with F9, the sale is abandoned).
        ''' </summary>
        <Fact>
        Public Sub ForcaCpfDoSistemaPedeOCpfAcimaDoValor()
            ' The Try makes sure the FORCA CPF row is deleted even when the script fails. The
            ' TB_VENDAS check comes after Finally, so cleanup has already run by then.
            Try
                ' A floor of 5 is below the 10,00 total, so the sale must ask for identification.
                NoSistema({"ValorCpfTextBox", "5"})
                ' The Cli010 step waits until clienteTextBox is enabled before pressing F9.
                ' Abandoning the sale then brings up the notice that the CPF is required for this
                ' value.
                Abre("C", AtePagamento.Concat({
                     Aviso("Por Favor Identifique um cliente ou CNPJ/CPF!"),
                     New Passo With {.Quando = Function(f) TypeOf f Is Identificacao.FormCli010 AndAlso Controle(Of Control)(f, "clienteTextBox").Enabled,
                                     .Faz = Sub(f) Tecla(f, Keys.F9)},
                     Aviso("Abandona Venda ?", "Yes"),
                     Aviso("Valor de Venda Obrigatório Identificação de CNPJ/CPF, Verifique !"),
                     Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                     Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)
            Finally
                oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE DSC_CHAVE = 'FORCA CPF'")
            End Try
            ' With no rows in TB_VENDAS, the abandoned sale left nothing written.
            Assert.Equal(0, oLoja.Ler("SELECT NRO_VENDA FROM TB_VENDAS").Rows.Count)
        End Sub

        ''' <summary>The same floor at 50,00: the 10,00 sale below it is paid in cash with no CPF asked.</summary>
        <Fact>
        Public Sub ForcaCpfDoSistemaNaoPedeOCpfAbaixoDoValor()
            ' The integrator is created before Abre so that its Result captures the lines the sale
            ' sends to the SAT.
            Dim oSat = Integrador()
            Try
                ' A floor of 50 is above the 10,00 total, so the script goes straight to cash with
                ' no identification prompt.
                NoSistema({"ValorCpfTextBox", "50"})
                Abre("C", AtePagamento.Concat({
                     Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f) Tecla(Controle(Of Control)(f, "DinheiroTextBox"), Keys.Enter)),
                     Aviso("Confirma Pagamento ?", "Yes"),
                     Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                     Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)
            Finally
                oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE DSC_CHAVE = 'FORCA CPF'")
            End Try
            ' The SAT line shows the amount as 10.00 with a dot, while the screens take 10,00 with
            ' a comma.
            Assert.Contains(oSat.Result, Function(l) l.StartsWith("14|01|10.00|"))
        End Sub

        ''' <summary>The quote search turned off on the Sistema screen (ORCAMENTO / PESQUISA ORCAMENTO "N"): the counter opens with F3 (the quote search) off.</summary>
        <Fact>
        Public Sub PesquisaOrcamentoDoSistemaDesligaOF3DoBalcao()
            ' The flag starts True, so a script that never reaches the counter makes Assert.False
            ' fail.
            Dim bF3 As Boolean = True
            Try
                NoSistema({"PesquisaOrcTextBox", "N"})
                Abre("A", Na(Of Atendimento.FormInfo)(Sub(f) Tecla(f, Keys.F12)),
                     Quando(Of Atendimento.FormAtendimento)(AddressOf Pronta, Sub(f)
                                                                                  ' The button is read while the counter is ready,
                                                                                  ' before F9 closes it.
                                                                                  bF3 = Controle(Of Control)(f, "F3Button").Enabled
                                                                                  Tecla(f, Keys.F9)
                                                                              End Sub),
                     Aviso("Confirma Abandono Do Módulo Atendimento ?", "Yes"))
            Finally
                oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE DSC_CHAVE = 'PESQUISA ORCAMENTO'")
            End Try
            Assert.False(bF3)
        End Sub

        ''' <summary>
        ''' Cards settled at once, typed on the Sistema screen (FINANCEIRO / Cartao Quitado Automaticamente "S"): a
        ''' 10,00 card typed at the checkout (FormCartao, card 77 and its authorisation) leaves its receivable settled,
        ''' paid in full.
        ''' </summary>
        <Fact>
        Public Sub CartaoQuitadoDoSistemaQuitaOTituloDoCartao()
            ' Old receivables are cleared so that Assert.Single at the end sees only this sale's
            ' receivable. Card 77 is created fresh with zero days and a zero rate.
            oLoja.Executa("DELETE FROM TB_TITULO_FINANCEIRO DELETE FROM TB_BANCO WHERE COD_BANCO = '77' " &
                          "INSERT INTO TB_BANCO (COD_BANCO, DSC_BANCO, STS_BANCO, FLG_TIPO, NRO_DIAPRC, NRO_DIAS, PER_TAXA_FINANCEIRA) VALUES ('77', 'CARTAO TESTE', 'A', 'A', 0, 0, 0)")
            Dim oSat = Integrador()
            Try
                ' S turns on automatic settlement of card receivables for this sale.
                NoSistema({"CartaoQuitadoTextBox", "S"})
                Abre("C", AtePagamento.Concat({
                     Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f)
                                                                                  ' The amount is typed with a decimal comma, as the
                                                                                  ' payment screen takes it.
                                                                                  Controle(Of TextBox)(f, "CartaoTextBox").Text = "10,00"
                                                                                  Tecla(Controle(Of Control)(f, "CartaoTextBox"), Keys.Enter)
                                                                              End Sub),
                     Quando(Of Atendimento.FormCartao)(AddressOf Mostrada, Sub(f)
                                                                              ' The authorisation is filled in before F12 confirms
                                                                              ' the card on FormCartao.
                                                                              Controle(Of Control)(f, "AutorizacaoTextBox").Text = "123456"
                                                                              Tecla(f, Keys.F12)
                                                                          End Sub),
                     Aviso("Confirma Pagamento ?", "Yes"),
                     Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                     Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)
            Finally
                ' Both the setting and card 77 are removed, even on failure.
                oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE DSC_CHAVE = 'Cartao Quitado Automaticamente' DELETE FROM TB_BANCO WHERE COD_BANCO = '77'")
            End Try
            Dim drTitulo As DataRow = Assert.Single(oLoja.Ler("SELECT STS_TITULO_FINANCEIRO, VLR_PAGAMENTO FROM TB_TITULO_FINANCEIRO").Rows.Cast(Of DataRow))
            ' Formatting with 0.## makes a stored 10.00 compare as "10", so the column's scale
            ' does not matter. Q is the settled status this test expects.
            Assert.Equal({"Q", "10"}, {drTitulo(0).ToString.Trim, CDec(drTitulo(1)).ToString("0.##")})
        End Sub

        ''' <summary>
        ''' The checkout's cards limited in online.ini ([CHECKOUT] CARTAO) to card D'OR: the card list offers it, and the
        ''' 10,00 card paid with it (its authorisation typed, F12) leaves the sale's receivable on that card.
        ''' </summary>
        <Fact>
        Public Sub CartaoDoOnlineIniPagaNoCheckOut()
            ' The doubled apostrophe escapes the quote in SQL, so the stored code is D'OR.
            oLoja.Executa("DELETE FROM TB_TITULO_FINANCEIRO DELETE FROM TB_BANCO WHERE COD_BANCO = 'D''OR' " &
                          "INSERT INTO TB_BANCO (COD_BANCO, DSC_BANCO, STS_BANCO, FLG_TIPO, NRO_DIAPRC, NRO_DIAS, PER_TAXA_FINANCEIRA) VALUES ('D''OR', 'CARTAO D''OR', 'A', 'A', 0, 0, 0)")
            ' The card list is separated by semicolons and is written before Abre runs the
            ' checkout.
            Auxiliares.Publicas.objINI.VarIni("CHECKOUT", "CARTAO", "D'OR;", IO.Path.Combine(oLoja.Pasta, "online.ini"), "W")
            Dim oSat = Integrador()
            Try
                Abre("C", AtePagamento.Concat({
                     Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f)
                                                                                  Controle(Of TextBox)(f, "CartaoTextBox").Text = "10,00"
                                                                                  Tecla(Controle(Of Control)(f, "CartaoTextBox"), Keys.Enter)
                                                                              End Sub),
                     Quando(Of Atendimento.FormCartao)(AddressOf Mostrada, Sub(f)
                                                                              Controle(Of Control)(f, "AutorizacaoTextBox").Text = "123456"
                                                                              Tecla(f, Keys.F12)
                                                                          End Sub),
                     Aviso("Confirma Pagamento ?", "Yes"),
                     Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                     Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)
            Finally
                oLoja.Executa("DELETE FROM TB_BANCO WHERE COD_BANCO = 'D''OR'")
            End Try
            ' The single receivable must carry the card code as stored, D'OR, with no SQL
            ' escaping.
            Assert.Equal("D'OR", Assert.Single(oLoja.Ler("SELECT COD_BANCO FROM TB_TITULO_FINANCEIRO").Rows.Cast(Of DataRow))(0).ToString.Trim)
        End Sub

    End Class

End Namespace
