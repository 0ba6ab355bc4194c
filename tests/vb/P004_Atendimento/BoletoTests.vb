Imports System.IO
Imports Tests.P074.Roteiro
Imports Xunit

Namespace P004

    Partial Public Class AtendimentoTests

        ''' <summary>
        ''' Settings typed as the store types them: Manutenção → Sistema, tab Checkout, terminal 01, then for each save in
        ''' aGravacoes each box (its name, its text) typed over what it shows on its own tab, F12, "Deseja Gravar as
        ''' Alterações?" Yes; and F9, all in one opening.
        ''' </summary>
        Friend Shared Sub NoSistemaGrava(ParamArray aGravacoes As String()()())
            Durante(Function() New EvteVik.FormSistema().ShowDialog(),
                    aGravacoes.SelectMany(Function(aCampos) {Quando(Of EvteVik.FormSistema)(Function(f) Mostrada(f) AndAlso Controle(Of Button)(f, "F12Button").Enabled,
                        Sub(f)
                            Dim oAba As TabPage = Controle(Of TabPage)(f, "Checkout")
                            CType(oAba.Parent, TabControl).SelectedTab = oAba
                            Controle(Of ComboBox)(f, "TerminalComboBox").SelectedItem = "01-CAIXA 1"
                            For Each aCampo As String() In aCampos
                                Dim oPai As Control = Controle(Of TextBox)(f, aCampo(0))
                                Do Until oPai Is f
                                    If TypeOf oPai Is TabPage Then CType(oPai.Parent, TabControl).SelectedTab = CType(oPai, TabPage)
                                    oPai = oPai.Parent
                                Loop
                                Controle(Of TextBox)(f, aCampo(0)).Focus()
                                Controle(Of TextBox)(f, aCampo(0)).SelectAll()
                                Teclado.Digita(f, aCampo(1))
                            Next
                            ' F12 as a user presses it, once the boxes show what was typed: under load the last key's
                            ' character could reach its box only after F12's save, which then asked again on F9.
                            Dim dtFim As Date = Now.AddSeconds(10)
                            While aCampos.Any(Function(a) Controle(Of TextBox)(f, a(0)).Text <> a(1)) AndAlso Now < dtFim
                                Application.DoEvents()
                            End While
                            Teclado.Tecla(f, "F12")
                        End Sub),
                        Aviso("Deseja Gravar as Alterações?", "Yes")}).Concat(
                    {Quando(Of EvteVik.FormSistema)(Function(f) Controle(Of Button)(f, "F12Button").Enabled, Sub(f) Teclado.Tecla(f, "F9"))}).ToArray())
        End Sub

        ''' <summary>NoSistemaGrava with one save.</summary>
        Friend Shared Sub NoSistema(ParamArray aCampos As String()())
            NoSistemaGrava(aCampos)
        End Sub

        ''' <summary>
        ''' A store-credit sale with the bank slips on (settings section BOLETO typed for terminal 01 on the Sistema screen:
        ''' the service's account token as the bank, the bank-slip service's stand-in, stubs/BoletoApi): customer 4401 with its address pays on terms
        ''' in two instalments, "Gerar Boleto ?" is answered Yes, and each instalment's slip, sent with no number
        ''' as the checkout sends it, is saved as the service's PDF with the number the service issued; the sale
        ''' keeps the last slip's token and the instalments are marked as slipped.
        ''' </summary>
        <Fact>
        Public Sub VendaNoCrediarioGeraOsBoletosComONumeroDoServico()
            oLoja.Executa("DELETE FROM TB_CLIENTE WHERE COD_CLIENTE = '4401' DELETE FROM TB_CONSUMIDOR_PRINC WHERE COD_CLIENTE = '4401' DELETE FROM TB_CONSUMIDOR_SEC WHERE COD_CLIENTE = '4401' " &
                          "DELETE FROM TB_CREDIARIO DELETE FROM TB_TITULO_FINANCEIRO DELETE FROM TB_TITULO_VENDA " &
                          "INSERT INTO TB_CONSUMIDOR_PRINC (COD_CLIENTE, COD_CONSUMIDOR) VALUES ('4401', '1') " &
                          "INSERT INTO TB_CONSUMIDOR_SEC (COD_CLIENTE, COD_CONSUMIDOR, COD_CONSUMIDOR_RELAC, NOME_CONSUMIDOR, COD_TIPO_CONSUMIDOR, VLR_LIMITE, FLAG_BLOQUEIO, COD_DEPENDENTE) " &
                          "VALUES ('4401', '1', '1', 'DIEGO BOLETO', 'T', 100, 'A', '1') " &
                          "INSERT INTO TB_CLIENTE (COD_CLIENTE, NOME_FANTASIA, RAZAO_SOCIAL, COD_TIPO_CLIENTE, DTA_INCLUSAO, STATUS_CLIENTE, FLAG_LIMITE_CREDITO, FLAG_MILHAGEM, FLAG_GERA_COD_DEPENDENTE, FLAG_DEBITO_CUPOM, SENHA, " &
                          "CNPJ_CPF, NOME_LOGRADOURO, NRO_IMOVEL, BAIRRO, MUNICIPIO, UF, NRO_CEP) " &
                          "VALUES ('4401', 'DIEGO BOLETO', 'DIEGO BOLETO', 2, '20240101', 'A', 'N', 'N', 'N', 'N', '', '48209361589', 'RUA BARAO', '10', 'CENTRO', 'CAMPINAS', 'SP', '13010000') " &
                          "INSERT INTO TB_CREDIARIO (COD_CREDIARIO, COD_LOJA, COD_USUARIO, QTD_PARCELAS, QTD_PERIODO, NRO_INICIAL, PER_JUROS, VLR_MINIMO) VALUES (1, '0001', 'V1', 2, 30, 30, 0, 0) " &
                          "UPDATE TB_EMPRESAS SET UF = 'SP' WHERE COD_LOJA = '0001'")
            Faturamento(Date.Today)
            Using oServico As New P034.Servico
                Try
                    NoSistema({"CodigoBancoTextBox", "tk-conta-01"}, {"EnderecoApiTextBox", oServico.sEndereco}, {"TokenTextBox", "conta-teste"})
                    ' SEQUENCIA, which no screen writes: the store's own row for the terminal.
                    Almevik.ProPublicas.Configuracao(Nothing, "BOLETO", "SEQUENCIA", "1", Almevik.ProPublicas.ConfiguracaoEnum.LojaMaquina, "01", "0001", Auxiliares.Auxiliar.TipoConexao.Remoto, "W")
                    Dim oSat = Integrador()
                    Abre("C", AtePagamento.Concat({
                         Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f)
                                                                                      Controle(Of TextBox)(f, "PrazoTextBox").Text = "10,00"
                                                                                      Tecla(Controle(Of Control)(f, "PrazoTextBox"), Keys.Enter)
                                                                                  End Sub),
                         Identifica("cliTextBox", "4401"),
                         Identifica("depTextBox", "1"),
                         New Passo With {.Quando = Function(f) TypeOf f Is Identificacao.rtCli001 AndAlso Controle(Of Control)(f, "f12Button").Enabled,
                                         .Faz = Sub(f) Controle(Of Button)(f, "f12Button").PerformClick()},
                         Na(Of Atendimento.FormCrediario)(Sub(f) Tecla(f, Keys.F12)),
                         Na(Of Atendimento.FormFatura)(Sub(f) Tecla(f, Keys.F12)),
                         Aviso("Confirma Parcelas ?", "Yes"),
                         Aviso("Confirma Geração de Títulos ?", "Yes"),
                         Aviso("Confirma Pagamento ?", "Yes"),
                         Aviso("Gerar Boleto ?", "Yes"),
                         Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                         Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)
                    Assert.Contains(oSat.Result, Function(l) l.StartsWith("14|05|10.00|"))
                Finally
                    oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE UPPER(DSC_SECAO) = 'BOLETO'")
                End Try
            End Using
            Dim drVenda As DataRow = oLoja.Ler("SELECT NRO_VENDA, DSC_TOKEN FROM TB_VENDAS").Rows(0)
            Dim aBoletos As String() = Directory.GetFiles(Path.Combine(oLoja.Pasta, "BOLETO"), drVenda("NRO_VENDA").ToString.Trim & "_*.PDF").OrderBy(Function(s) s).ToArray
            Assert.Equal(2, aBoletos.Length)
            For i As Integer = 0 To 1
                Dim sPdf As String = File.ReadAllText(aBoletos(i), Text.Encoding.GetEncoding("ISO-8859-1"))
                Assert.Contains("(boleto.numero: " & (i + 1) & ")", sPdf)
                Assert.Contains("(boleto.pagador.cprf: 482.093.615-89)", sPdf)
                Assert.Contains("(boleto.valor: 5.00)", sPdf)
            Next
            Assert.Contains("(Boleto " & drVenda("DSC_TOKEN").ToString.Trim & ")", File.ReadAllText(aBoletos(1), Text.Encoding.GetEncoding("ISO-8859-1")))
        End Sub

    End Class

End Namespace
