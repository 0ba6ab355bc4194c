Imports System.IO
Imports Sped
Imports Tests.P021Banco
Imports Tests.P074
Imports Xunit

Namespace P079

    ''' <summary>
    ''' The three files the fiscal menu (060 FormFiscal) generates through Sped.*.Main(Me, "", False):
    ''' EFD-ICMS/IPI, EFD-PIS/COFINS and SINTEGRA, each from the March rows of the stand-in.
    ''' </summary>
    Public Class SpedTests
        Implements IClassFixture(Of StandIn)

        Private ReadOnly oBanco As StandIn

        Public Sub New(ByVal oFixture As StandIn)
            oBanco = oFixture
        End Sub

        ''' <summary>
        ''' EFD-ICMS/IPI without inventory: the company and period in 0000, the supplier (0150) and
        ''' product (0200) of the March note, the note (C100) with its item (C170) and its CFOP total
        ''' (C190); the April note stays out; every block and 9900 count matches the file.
        ''' </summary>
        <Fact>
        Public Sub IcmsIpiDoPeriodo()
            Using oLoja As New Escrituracao(oBanco)
                Roteiro.Durante(Function() Executa(Sub() Call New EFD_ICMS_IPI().Main(Nothing, String.Empty, False)),
                                Escrituracao.Marco(),
                                Roteiro.Aviso("Geração de SPED ICMS/IPI:", "Gerar"),
                                Roteiro.Aviso("Geração de Inventário:", "Não"),
                                Roteiro.Aviso("Arquivo Sped Gerado com Sucesso"))
                Dim aLinhas As String() = oLoja.Linhas("SPED", "SPED.txt")
                Dim r0000 = Escrituracao.Registros(aLinhas, "0000").Single
                Assert.Equal({"01032026", "31032026", "FARMACIA CENTRO LTDA", "11222333000181"}, r0000.Skip(4).Take(4))
                Assert.Equal("44555666000199", Escrituracao.Registros(aLinhas, "0150").Single()(5))
                Assert.Equal(oLoja.Produto, Escrituracao.Registros(aLinhas, "0200").Single()(2))
                Dim rC100 = Escrituracao.Registros(aLinhas, "C100").Single
                Assert.Equal({oLoja.Fornecedor, "55", "00", "1", "1234"}, rC100.Skip(4).Take(5))
                Assert.Equal({"02032026", "02032026", "100,00"}, rC100.Skip(10).Take(3))
                Assert.Equal({"100,00", "18,00"}, rC100.Skip(21).Take(2))
                Dim rC170 = Escrituracao.Registros(aLinhas, "C170").Single
                Assert.Equal({oLoja.Produto, "DIPIRONA 500MG", "10", "UN", "100,00"}, rC170.Skip(3).Take(5))
                Assert.Equal({"000", "1102", "18,00", "100,00", "100,00", "18,00"}, Escrituracao.Registros(aLinhas, "C190").Single.Skip(2).Take(6))
                Escrituracao.ConfereTotais(aLinhas)
            End Using
        End Sub

        ''' <summary>
        ''' EFD-ICMS/IPI with the inventory valued at purchase cost, motive 02: block H takes the stock
        ''' of the last movement up to the period's end (20 after the March note, not the 30 of April),
        ''' at 10,00 a unit: H005 and H010 value it at 200,00, H020 follows each H010, and H990 and
        ''' 9900 count them.
        ''' </summary>
        <Fact>
        Public Sub IcmsIpiComInventario()
            Using oLoja As New Escrituracao(oBanco)
                oLoja.Programa.Executar("UPDATE TB_ITENS_MOVIMENTACAO SET QTD_ESTOQUE = CASE NRO_MOVIMENTACAO WHEN '1234' THEN 20 ELSE 30 END WHERE COD_LOJA = @LOJA", "@LOJA", oLoja.Loja)
                Roteiro.Durante(Function() Executa(Sub() Call New EFD_ICMS_IPI().Main(Nothing, String.Empty, False)),
                                Escrituracao.Marco(),
                                Roteiro.Aviso("Geração de SPED ICMS/IPI:", "Gerar"),
                                Roteiro.Aviso("Geração de Inventário:", "Compra"),
                                Roteiro.Aviso("Motivo do Inventário:", "02"),
                                Roteiro.Aviso("Arquivo Sped Gerado com Sucesso"))
                Dim aLinhas As String() = oLoja.Linhas("SPED", "SPED.txt")
                Assert.Equal({"31032026", "200,00", "02"}, Escrituracao.Registros(aLinhas, "H005").Single.Skip(2).Take(3))
                Assert.Equal({oLoja.Produto, "UN", "20,000", "10,00", "200,00"}, Escrituracao.Registros(aLinhas, "H010").Single.Skip(2).Take(5))
                Assert.Equal({"500", "200,00", "0,00"}, Escrituracao.Registros(aLinhas, "H020").Single.Skip(2).Take(3))
                Escrituracao.ConfereTotais(aLinhas)
            End Using
        End Sub

        ''' <summary>
        ''' Block H and 0190 at the edges of the period: a product (unit CX) whose only movement is a sale on the
        ''' afternoon of the last day, which left 4 in stock, and one (unit PC, 3 in stock at 2,00) never moved,
        ''' with no packing quantity. The stock query runs, H010 values both, and 0190 lists their units.
        ''' </summary>
        <Fact>
        Public Sub IcmsIpiInventarioNasBordasDoPeriodo()
            Using oLoja As New Escrituracao(oBanco)
                Dim sVendido As String = "V" & oLoja.Produto.Substring(1)
                Dim sParado As String = "P" & oLoja.Produto.Substring(1)
                oLoja.Programa.Executar("INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_UNIDADE) VALUES (@PROD, 'ALGODAO 50G', 'CX')", "@PROD", sVendido)
                oLoja.Programa.Executar("INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_UNIDADE) VALUES (@PROD, 'GAZE ESTERIL', 'PC')", "@PROD", sParado)
                oLoja.Programa.Executar("INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, VALOR_COMPRA, VALOR_VENDA, VALOR_PMU, QTA_EMBALAGEM, QTA_ESTOQUE, STATUS_PRODUTO) VALUES (@LOJA, @PROD, 5, 8, 6, 1, 0, 'A')",
                                        "@LOJA", oLoja.Loja, "@PROD", sVendido)
                oLoja.Programa.Executar("INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, VALOR_COMPRA, VALOR_VENDA, VALOR_PMU, QTA_EMBALAGEM, QTA_ESTOQUE, STATUS_PRODUTO) VALUES (@LOJA, @PROD, 2, 4, 3, NULL, 3, 'A')",
                                        "@LOJA", oLoja.Loja, "@PROD", sParado)
                oLoja.Programa.Executar("INSERT INTO TB_ITENS_MOVIMENTACAO (COD_LOJA, COD_PRODUTO, NRO_MOVIMENTACAO, FLG_MOVIMENTACAO, DTA_MOVIMENTACAO, IDE_SEQFIS, DSC_PRODUTO, QTD_PEDIDO, VLR_ITEM, VLR_LIQUIDO, COD_TRIBUTACAO, FLG_OPERACAO, QTD_EMBALAGEM, QTD_ESTOQUE) " &
                                        "VALUES (@LOJA, @PROD, '555', 'V', @DATA, 1, 'ALGODAO 50G', 1, 8, 8, 'F', 'S', 1, 4)",
                                        "@LOJA", oLoja.Loja, "@PROD", sVendido, "@DATA", New Date(2026, 3, 31, 15, 0, 0))
                Roteiro.Durante(Function() Executa(Sub() Call New EFD_ICMS_IPI().Main(Nothing, String.Empty, False)),
                                Escrituracao.Marco(),
                                Roteiro.Aviso("Geração de SPED ICMS/IPI:", "Gerar"),
                                Roteiro.Aviso("Geração de Inventário:", "Compra"),
                                Roteiro.Aviso("Motivo do Inventário:", "01"),
                                Roteiro.Aviso("Arquivo Sped Gerado com Sucesso"))
                Dim aLinhas As String() = oLoja.Linhas("SPED", "SPED.txt")
                Dim aH010 = Escrituracao.Registros(aLinhas, "H010")
                Assert.Equal({"CX", "4,000", "5,00", "20,00"}, aH010.Single(Function(r) r(2) = sVendido).Skip(3).Take(4))
                Assert.Equal({"PC", "3,000", "2,00", "6,00"}, aH010.Single(Function(r) r(2) = sParado).Skip(3).Take(4))
                Assert.Equal({"CX", "PC", "UN"}, Escrituracao.Registros(aLinhas, "0190").Select(Function(r) r(2)).OrderBy(Function(s) s))
                Escrituracao.ConfereTotais(aLinhas)
            End Using
        End Sub

        ''' <summary>
        ''' Record 1601 on (SPED.INI): a sale of 100,00 paid 60,00 by card, whose title names the card's bank, and
        ''' 40,00 by instant payment, whose bank SPED.INI names. Each bank is a participant (0150) under its own
        ''' name, and 1601 gives each the part of the sale that it paid.
        ''' </summary>
        <Fact>
        Public Sub IcmsIpiVendaPagaComCartaoEPix()
            Using oLoja As New Escrituracao(oBanco)
                Dim sCartao As String = oLoja.Fornecedor.Substring(0, 4)
                Dim sPix As String = oLoja.Fornecedor.Substring(3, 4)
                Dim dVenda As New Date(2026, 3, 10, 11, 0, 0)
                File.WriteAllLines(Path.Combine(CurDir(), "SPED.INI"), {"[SPED]", "BANCO PIX=" & sPix, "1601=S"})
                oLoja.Programa.Executar("INSERT INTO TB_BANCO (COD_BANCO, DSC_BANCO, STS_BANCO, FLG_TIPO, NRO_CGCPF) VALUES (@CARTAO, 'BANCO DO CARTAO', 'A', 'A', '33000167000101'), (@PIX, 'BANCO DO PIX', 'A', 'A', '00416968000101')",
                                        "@CARTAO", sCartao, "@PIX", sPix)
                oLoja.Programa.Executar("INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, VLR_VENDA) VALUES ('900', @DATA, @LOJA, 'Q', 100)", "@DATA", dVenda, "@LOJA", oLoja.Loja)
                oLoja.Programa.Executar("INSERT INTO TB_ITENS_MOVIMENTACAO (COD_LOJA, COD_PRODUTO, NRO_MOVIMENTACAO, FLG_MOVIMENTACAO, DTA_MOVIMENTACAO, IDE_SEQFIS, DSC_PRODUTO, QTD_PEDIDO, VLR_ITEM, VLR_LIQUIDO, COD_TRIBUTACAO, FLG_OPERACAO, QTD_EMBALAGEM) " &
                                        "VALUES (@LOJA, @PROD, '900', 'V', @DATA, 1, 'DIPIRONA 500MG', 2, 50, 100, 'F', 'S', 1)", "@LOJA", oLoja.Loja, "@PROD", oLoja.Produto, "@DATA", dVenda)
                oLoja.Programa.Executar("INSERT INTO TB_PAGAMENTOS (NRO_PAGAMENTO, COD_LOJA, DTA_HRA_MOVIMENTACAO, IDE_SEQFIS, COD_MEIO_PAGAMENTO, VLR_PAGAMENTO) VALUES ('900', @LOJA, @DATA, 1, 3, 60), ('900', @LOJA, @DATA, 2, 12, 40)",
                                        "@LOJA", oLoja.Loja, "@DATA", dVenda)
                oLoja.Programa.Executar("INSERT INTO TB_TITULO_FINANCEIRO (NRO_TITULO_FINANCEIRO, COD_RELACIONADO, COD_LOJA, DTA_TITULO_FINANCEIRO, NRO_PARCELA_ATUAL, NRO_PARCELA, VLR_TITULO, COD_BANCO, FLG_SERVICO, FLG_CTA, NRO_PAGAMENTO, DTA_HRA_MOVIMENTACAO, IDE_SEQFIS) " &
                                        "VALUES ('900', '', @LOJA, @DATA, 1, 1, 60, @CARTAO, 'CA', 'R', '900', @DATA, 1)", "@LOJA", oLoja.Loja, "@DATA", dVenda, "@CARTAO", sCartao)
                Roteiro.Durante(Function() Executa(Sub() Call New EFD_ICMS_IPI().Main(Nothing, String.Empty, False)),
                                Escrituracao.Marco(),
                                Roteiro.Aviso("Geração de SPED ICMS/IPI:", "Gerar"),
                                Roteiro.Aviso("Geração de Inventário:", "Não"),
                                Roteiro.Aviso("Arquivo Sped Gerado com Sucesso"))
                Dim aLinhas As String() = oLoja.Linhas("SPED", "SPED.txt")
                Dim a1601 = Escrituracao.Registros(aLinhas, "1601")
                Assert.Equal({"V" & sCartao, "60,00"}, a1601.Single(Function(r) r(2) = "V" & sCartao).Skip(3).Take(2))
                Assert.Equal({"V" & sPix, "40,00"}, a1601.Single(Function(r) r(2) = "V" & sPix).Skip(3).Take(2))
                Dim a0150 = Escrituracao.Registros(aLinhas, "0150")
                Assert.Equal("BANCO DO CARTAO", a0150.Single(Function(r) r(2) = "V" & sCartao)(3))
                Assert.Equal("BANCO DO PIX", a0150.Single(Function(r) r(2) = "V" & sPix)(3))
                Escrituracao.ConfereTotais(aLinhas)
            End Using
        End Sub

        ''' <summary>
        ''' EFD-PIS/COFINS: the company (0140) and its establishment (C010) own the March note (C100)
        ''' and its item (C170); the counts close.
        ''' </summary>
        <Fact>
        Public Sub PisCofinsDoPeriodo()
            Using oLoja As New Escrituracao(oBanco)
                Roteiro.Durante(Function() Executa(Sub() Call New EFD_PIS_COFINS().Main(Nothing, String.Empty, False)),
                                Escrituracao.Marco(),
                                Roteiro.Aviso("Geração de SPED PIS/COFINS:", "Gerar"),
                                Roteiro.Aviso("Sped Gerado com Sucesso"))
                Dim aLinhas As String() = oLoja.Linhas("PIS_COFINS", "PIS_COFINS.txt")
                Assert.Equal({"01032026", "31032026", "FARMACIA CENTRO LTDA", "11222333000181"}, Escrituracao.Registros(aLinhas, "0000").Single.Skip(6).Take(4))
                Assert.Equal("11222333000181", Escrituracao.Registros(aLinhas, "0140").Single()(4))
                Assert.Equal("11222333000181", Escrituracao.Registros(aLinhas, "C010").Single()(2))
                Dim rC100 = Escrituracao.Registros(aLinhas, "C100").Single
                Assert.Equal({oLoja.Fornecedor, "55", "00", "1", "1234"}, rC100.Skip(4).Take(5))
                Assert.Equal("100,00", rC100(12))
                Assert.Equal(oLoja.Produto, Escrituracao.Registros(aLinhas, "C170").Single()(3))
                Escrituracao.ConfereTotais(aLinhas)
            End Using
        End Sub

        ''' <summary>
        ''' SINTEGRA with every type marked: the March note as type 50 (total 100,00, base 100,00,
        ''' ICMS 18,00) and 54 (its item), the stock in 74, the product in 75 and 88, one type 90 line
        ''' per type with its count and the file's total; every line 126 characters and ending in CR LF, the last (the
        ''' end-of-file mark) too; record 11's contact padded with spaces.
        ''' </summary>
        <Fact>
        Public Sub SintegraDoPeriodo()
            Using oLoja As New Escrituracao(oBanco)
                oLoja.Programa.Executar("UPDATE TB_EMPRESAS SET DSC_CONTATO = 'JOSÉ' WHERE COD_LOJA = @LOJA", "@LOJA", oLoja.Loja)
                Roteiro.Durante(Function() Executa(Sub() Call New Sintegra().Main(Nothing, String.Empty, False)),
                                Escrituracao.Marco(),
                                Roteiro.Na(Of FormFiltro)(Sub(f) Roteiro.Controle(Of Button)(f, "F12").PerformClick()),
                                Roteiro.Aviso("Arquivo Sintegra Gerado com Sucesso"))
                Dim aLinhas As String() = oLoja.Linhas("SINTEGRA", "Sintegra.txt").Where(Function(s) s <> ChrW(26)).ToArray
                Assert.All(aLinhas, Sub(s) Assert.Equal(126, s.Length))
                Assert.Equal({"10", "11", "50", "54", "74", "75", "88", "90", "90", "90", "90", "90"}, aLinhas.Select(Function(s) s.Substring(0, 2)))
                Dim s50 As String = aLinhas(2)
                Assert.Equal("44555666000199", s50.Substring(2, 14))
                Assert.Equal("20260302", s50.Substring(30, 8))
                Assert.Equal("001234", s50.Substring(45, 6))
                Assert.Equal({"0000000010000", "0000000010000", "0000000001800"}, {s50.Substring(56, 13), s50.Substring(69, 13), s50.Substring(82, 13)})
                Assert.Equal(oLoja.Produto, aLinhas(3).Substring(37, 14).Trim)
                Dim a90 = aLinhas.Where(Function(s) s.StartsWith("90")).ToArray
                Assert.Equal({"5000000001", "5400000001", "7400000001", "7500000001", "8800000001"}, a90.Select(Function(s) s.Substring(30, 10)))
                Assert.Equal("99" & CStr(aLinhas.Length).PadLeft(8, "0"c), a90.Last.Substring(40, 10))
                Assert.All(a90, Sub(s) Assert.Equal("5", s.Substring(125)))
                Dim sTexto As String = File.ReadAllText(Path.Combine(CurDir(), "SINTEGRA", "Sintegra.txt"), Text.Encoding.Default)
                Assert.DoesNotMatch("[^\r]\n", sTexto)
                Assert.EndsWith(ChrW(26) & vbCrLf, sTexto)
                Assert.Equal("JOSÉ".PadRight(28), sTexto.Split({vbCrLf}, StringSplitOptions.None)(1).Substring(86, 28))
            End Using
        End Sub

        ''' <summary>
        ''' SINTEGRA without record 74, as the test program runs it with a supplier left out: a product whose
        ''' only movement is a sale in the last minute of the period, 5 in stock before it, has its record 75
        ''' beside the note's product and its record 88.
        ''' </summary>
        <Fact>
        Public Sub SintegraSemInventarioComFornecedorExcluido()
            Using oLoja As New Escrituracao(oBanco)
                Dim sVendido As String = "V" & oLoja.Produto.Substring(1)
                oLoja.Programa.Executar("INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_UNIDADE) VALUES (@PROD, 'ALGODAO 50G', 'CX')", "@PROD", sVendido)
                oLoja.Programa.Executar("INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, VALOR_COMPRA, VALOR_VENDA, VALOR_PMU, QTA_EMBALAGEM, QTA_ESTOQUE, STATUS_PRODUTO) VALUES (@LOJA, @PROD, 5, 8, 6, 1, 4, 'A')",
                                        "@LOJA", oLoja.Loja, "@PROD", sVendido)
                oLoja.Programa.Executar("INSERT INTO TB_ITENS_MOVIMENTACAO (COD_LOJA, COD_PRODUTO, NRO_MOVIMENTACAO, FLG_MOVIMENTACAO, DTA_MOVIMENTACAO, IDE_SEQFIS, DSC_PRODUTO, QTD_PEDIDO, VLR_ITEM, VLR_LIQUIDO, COD_TRIBUTACAO, FLG_OPERACAO, QTD_EMBALAGEM, QTD_ESTOQUE_ANTERIOR, QTD_ESTOQUE) " &
                                        "VALUES (@LOJA, @PROD, '555', 'V', @DATA, 1, 'ALGODAO 50G', 1, 8, 8, 'F', 'S', 1, 5, 4)",
                                        "@LOJA", oLoja.Loja, "@PROD", sVendido, "@DATA", New Date(2026, 3, 31, 23, 59, 30))
                Roteiro.Durante(Function() Executa(Sub() Call New Sintegra().Main(Nothing, "X" & oLoja.Fornecedor.Substring(1), False)),
                                Escrituracao.Marco(),
                                Roteiro.Na(Of FormFiltro)(
                                    Sub(f)
                                        Dim oGrade = Roteiro.Controle(Of DataGridView)(f, "DataGrid")
                                        oGrade.CurrentCell = oGrade.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("REGISTRO").Value) = "74").Cells(2)
                                        Roteiro.Tecla(oGrade, Keys.F5)
                                        Roteiro.Tecla(oGrade, Keys.F12)
                                    End Sub),
                                Roteiro.Aviso("Arquivo Sintegra Gerado com Sucesso"))
                Dim aLinhas As String() = oLoja.Linhas("SINTEGRA", "Sintegra.txt")
                Assert.Equal({oLoja.Produto, sVendido}, aLinhas.Where(Function(s) s.StartsWith("75")).Select(Function(s) s.Substring(18, 14).Trim))
                Assert.Equal({sVendido}, aLinhas.Where(Function(s) s.StartsWith("88")).Select(Function(s) s.Substring(7, 14).Trim))
            End Using
        End Sub

        ''' <summary>The menu's call (a Sub) as the function Roteiro.Durante runs.</summary>
        Private Shared Function Executa(ByVal chamada As Action) As Boolean
            chamada()
            Return True
        End Function

    End Class

End Namespace
