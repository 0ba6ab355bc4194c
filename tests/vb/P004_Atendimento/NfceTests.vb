Imports System.IO
Imports Tests.P074.Roteiro
Imports Xunit

Namespace P004

    Partial Public Class AtendimentoTests

        ''' <summary>Terminal 01 as an NFC-e terminal (080: printer "0", type G, series 001, model 65) of a store in SP.</summary>
        Private Sub TerminalNfce()
            oLoja.Executa("UPDATE TB_TERMINAL SET COD_IMPRESSORA_FISCAL = '0', FLG_TIPO_TERMINAL = 'G', NRO_SERIE = '001', NRO_MODELO = '65' WHERE COD_TERMINAL = '01' " &
                          "UPDATE TB_EMPRESAS SET UF = 'SP', NRO_CNPJ = '11222333000181' WHERE COD_LOJA = '0001' " &
                          "IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'SP') INSERT INTO TB_UF (UF, DSC_UF, COD_UF) VALUES ('SP', 'SAO PAULO', '35')")
            Faturamento(Date.Today)
        End Sub

        ''' <summary>
        ''' The checkout on an NFC-e terminal: product 400 paid in cash, its NFC-e issued by the printer (FormNfce) with the
        ''' access key built from the sale, kept in the terminal's NFC-e folder, printed on the paper and recorded with the sale.
        ''' </summary>
        <Fact>
        Public Sub VendaNoTerminalNfceEmiteANfce()
            TerminalNfce()
            Abre("C", AtePagamento.Concat({
                 Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f) Tecla(Controle(Of Control)(f, "DinheiroTextBox"), Keys.Enter)),
                 Aviso("Confirma Pagamento ?", "Yes"),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)

            Dim drVenda As DataRow = oLoja.Ler("SELECT NRO_VENDA, DTA_HRA_VENDA, VLR_VENDA FROM TB_VENDAS").Rows(0)
            Dim sVenda As String = drVenda("NRO_VENDA").ToString.Trim
            Assert.Equal(10D, CDec(drVenda("VLR_VENDA")))
            Assert.Equal(1D, CDec(oLoja.Ler("SELECT QTD_PEDIDO FROM TB_ITENS_MOVIMENTACAO WHERE NRO_MOVIMENTACAO = @V AND FLG_MOVIMENTACAO = 'V'", "@V", sVenda).Rows(0)(0)))
            Dim drNfce As DataRow = oLoja.Ler("SELECT KEY_ACESSO, NRO_CONTROLE, NRO_SERIE, NRO_MODELO, STS_CFEC FROM TB_CFEC WHERE NRO_VENDA = @V", "@V", sVenda).Rows(0)
            Dim sChave As String = drNfce("KEY_ACESSO").ToString.Trim
            ' cUF, AAMM, CNPJ, model, series, number, tpEmis 9, cNF from the sale number, and the check digit.
            Assert.Equal("35" & CDate(drVenda("DTA_HRA_VENDA")).ToString("yyMM") & "11222333000181" & "65" & "001" & "000000001" & "9" & sVenda.PadLeft(8, "0"c), sChave.Substring(0, 43))
            Assert.Equal(44, sChave.Length)
            Assert.Equal("1", drNfce("NRO_CONTROLE").ToString.Trim)
            Assert.Equal("65", drNfce("NRO_MODELO").ToString.Trim)
            Dim sXml As String = File.ReadAllText(Path.Combine(oLoja.Pasta, "NFCe", "01", sChave & ".xml"))
            Assert.Contains("<cProd>400</cProd>", sXml)
            Assert.Contains("<vNF>10.00</vNF>", sXml)
            Assert.Contains("<tPag>01</tPag>", sXml)
            Assert.Contains("<situacao>emitida</situacao>", sXml)
            Assert.Contains("NFC-e nº 1 Série 1", File.ReadAllText(Path.Combine(oLoja.Pasta, "Impressora.txt"), Text.Encoding.Default))
        End Sub

    End Class

End Namespace
