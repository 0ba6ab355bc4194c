Imports Sped
Imports Tests.P021Banco
Imports Tests.P074
Imports Xunit

Namespace P079

    ''' <summary>
    ''' The fiscal files' generators on cases beside the period's plain run: an inventory without
    ''' stock, and the SINTEGRA record types chosen on a grid the user sorted.
    ''' </summary>
    Public Class ArquivosTests
        Implements IClassFixture(Of StandIn)

        Private ReadOnly oBanco As StandIn

        Public Sub New(ByVal oFixture As StandIn)
            oBanco = oFixture
        End Sub

        ''' <summary>
        ''' EFD-ICMS/IPI with an inventory chosen while the store has no active product: no H005 is
        ''' written and none is counted (H990, 9900 and 9999 match the file); the March note's C170
        ''' leaves the per-unit PIS and COFINS rates empty after the rates in percent.
        ''' </summary>
        <Fact>
        Public Sub IcmsIpiComInventarioSemEstoque()
            Using oLoja As New Escrituracao(oBanco)
                oLoja.Programa.Executar("UPDATE TB_PRODUTO_ESTOQUE SET STATUS_PRODUTO = 'I' WHERE COD_LOJA = @LOJA", "@LOJA", oLoja.Loja)
                Roteiro.Durante(Function() Executa(Sub() Call New EFD_ICMS_IPI().Main(Nothing, String.Empty, False)),
                                Escrituracao.Marco(),
                                Roteiro.Aviso("Geração de SPED ICMS/IPI:", "Gerar"),
                                Roteiro.Aviso("Geração de Inventário:", "Compra"),
                                Roteiro.Aviso("Motivo do Inventário:", "02"),
                                Roteiro.Aviso("Arquivo Sped Gerado com Sucesso"))
                Dim aLinhas As String() = oLoja.Linhas("SPED", "SPED.txt")
                Assert.Empty(Escrituracao.Registros(aLinhas, "H005"))
                Escrituracao.ConfereTotais(aLinhas)
                Dim rC170 = Escrituracao.Registros(aLinhas, "C170").Single
                Assert.Equal({"0,00", "", "", "0,00"}, rC170.Skip(27).Take(4))
                Assert.Equal({"0,00", "", "", "0,00"}, rC170.Skip(33).Take(4))
            End Using
        End Sub

        ''' <summary>
        ''' SINTEGRA: on the record types' grid the user sorts by description (a click on its header,
        ''' which clears the marks) and clicks the marks of the inventory (74) and of the EAN codes (88):
        ''' the file holds both types and none of the notes' types.
        ''' </summary>
        <Fact>
        Public Sub SintegraComTiposEscolhidosNaGradeOrdenada()
            Using oLoja As New Escrituracao(oBanco)
                Roteiro.Durante(Function() Executa(Sub() Call New Sintegra().Main(Nothing, String.Empty, False)),
                                Escrituracao.Marco(),
                                New Roteiro.Passo With {.Quando = Function(f) TypeOf f Is FormFiltro AndAlso Roteiro.Mostrada(f),
                                                        .Faz = Sub(f)
                                                                   Dim oGrade As DataGridView = Roteiro.Controle(Of DataGridView)(f, "DataGrid")
                                                                   Teclado.Clica(oGrade, oGrade.GetCellDisplayRectangle(0, -1, False))
                                                                   Assert.NotEqual("50", oGrade.Rows(0).Cells("REGISTRO").Value)
                                                                   For Each sTipo As String In {"74", "88"}
                                                                       Dim oLinha As DataGridViewRow = oGrade.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("REGISTRO").Value) = sTipo)
                                                                       Teclado.Clica(oGrade, oGrade.GetCellDisplayRectangle(2, oLinha.Index, False))
                                                                   Next
                                                                   Teclado.Tecla(f, "F12")
                                                               End Sub},
                                Roteiro.Aviso("Arquivo Sintegra Gerado com Sucesso"))
                Dim aTipos = oLoja.Linhas("SINTEGRA", "Sintegra.txt").Where(Function(s) s <> ChrW(26)).Select(Function(s) s.Substring(0, 2)).ToArray
                Assert.Contains("74", aTipos)
                Assert.Contains("88", aTipos)
                Assert.DoesNotContain("50", aTipos)
                Assert.DoesNotContain("54", aTipos)
            End Using
        End Sub

        ''' <summary>
        ''' SINTEGRA with the inventory (74) and the product codes (75) marked, and neither the notes (50) nor
        ''' the ECF sales (60): no movement counts, and record 75 lists the product of record 74, the one in stock.
        ''' </summary>
        <Fact>
        Public Sub SintegraCodigosDoInventarioSemMovimentoEscolhido()
            Using oLoja As New Escrituracao(oBanco)
                Roteiro.Durante(Function() Executa(Sub() Call New Sintegra().Main(Nothing, String.Empty, False)),
                                Escrituracao.Marco(),
                                New Roteiro.Passo With {.Quando = Function(f) TypeOf f Is FormFiltro AndAlso Roteiro.Mostrada(f),
                                                        .Faz = Sub(f)
                                                                   Dim oGrade As DataGridView = Roteiro.Controle(Of DataGridView)(f, "DataGrid")
                                                                   Teclado.Tecla(f, "F6")
                                                                   For Each oLinha As DataGridViewRow In oGrade.Rows.Cast(Of DataGridViewRow).Where(Function(r) {"74", "75"}.Contains(CStr(r.Cells("REGISTRO").Value)))
                                                                       Teclado.Clica(oGrade, oGrade.GetCellDisplayRectangle(2, oLinha.Index, False))
                                                                   Next
                                                                   Teclado.Tecla(f, "F12")
                                                               End Sub},
                                Roteiro.Aviso("Arquivo Sintegra Gerado com Sucesso"))
                Dim aLinhas As String() = oLoja.Linhas("SINTEGRA", "Sintegra.txt")
                Assert.Equal({"74", "75"}, aLinhas.Where(Function(s) s.StartsWith("7")).Select(Function(s) s.Substring(0, 2)))
                Assert.Equal({oLoja.Produto}, aLinhas.Where(Function(s) s.StartsWith("75")).Select(Function(s) s.Substring(18, 14).Trim))
            End Using
        End Sub

        ''' <summary>
        ''' EFD-PIS/COFINS' check (Crítica) against the exporter's file: a consumer invoice (NFCe 55 of
        ''' series 1) that SEFAZ authorized out of time (code 150), after a rejected attempt of the same
        ''' number, agrees with the store's sale, and the sale, its items and the invoice stay valid.
        ''' </summary>
        <Fact>
        Public Sub CriticaAceitaNfceAutorizadaForaDePrazo()
            ' TB_CFEC keeps a store code of four characters.
            Dim sLoja As String = "N" & Guid.NewGuid.ToString("N").Substring(0, 3).ToUpper
            Using oPrograma As New Programa(oBanco, sLoja)
                Dim dVenda As New Date(2026, 3, 5, 10, 0, 0)
                Dim sProduto As String = Guid.NewGuid.ToString("N").Substring(0, 12).ToUpper
                oPrograma.Executar("INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, DSC_RAZAO_SOCIAL, NRO_CNPJ, FLAG_EMPRESA, UF, DTA_FATURAMENTO) VALUES (@LOJA, 'CENTRO', 'FARMACIA CENTRO LTDA', '11222333000181', 'M', 'SP', @FAT) " &
                                   "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_UNIDADE) VALUES (@PROD, 'DIPIRONA 500MG', 'UN') " &
                                   "INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, VLR_VENDA) VALUES ('000100', @DATA, @LOJA, 'A', 20) " &
                                   "INSERT INTO TB_CFEC (COD_LOJA, DTA_HRA_VENDA, NRO_VENDA, NRO_SERIE, NRO_MODELO, NRO_CONTROLE, KEY_ACESSO, STS_CFEC) VALUES (@LOJA, @DATA, '000100', '001', '65', '55', '35260311222333000181650010000000551000000010', 'A') " &
                                   "INSERT INTO TB_ITENS_MOVIMENTACAO (COD_LOJA, COD_PRODUTO, NRO_MOVIMENTACAO, FLG_MOVIMENTACAO, DTA_MOVIMENTACAO, IDE_SEQFIS, DSC_PRODUTO, QTD_PEDIDO, VLR_ITEM, VLR_LIQUIDO, COD_TRIBUTACAO, PER_TRIBUTACAO, FLG_OPERACAO, STS_ITEM_MOVIMENTACAO) " &
                                   "VALUES (@LOJA, @PROD, '000100', 'V', @DATA, 1, 'DIPIRONA 500MG', 2, 10, 20, 'T', 18, 'S', 'A')",
                                   "@LOJA", sLoja, "@DATA", dVenda, "@FAT", New Date(2026, 4, 10), "@PROD", sProduto)
                Auxiliares.Publicas.drEmpresa = oPrograma.Executar("SELECT * FROM TB_EMPRESAS WHERE COD_LOJA = @LOJA", "@LOJA", sLoja).Rows(0)
                IO.Directory.CreateDirectory(IO.Path.Combine(CurDir(), "sped"))
                IO.File.WriteAllLines(IO.Path.Combine(CurDir(), "sped", "nfce.csv"),
                                      {"1;65;55;1;;2026-03-05 09:58:00;;;;20,00;35260311222333000181650010000000551000000010;204;Rejeicao: Duplicidade",
                                       "2;65;55;1;;2026-03-05 10:00:00;;;;20,00;35260311222333000181650010000000551000000010;150;Autorizado o uso da NF-e, autorizacao concedida fora de prazo"})
                Roteiro.Durante(Function() Executa(Sub() Call New EFD_PIS_COFINS().Main(Nothing, String.Empty, False)),
                                Escrituracao.Marco(),
                                Roteiro.Aviso("Geração de SPED PIS/COFINS:", "Crítica"),
                                New Roteiro.Passo With {.Quando = Function(f) TypeOf f Is FormArquivoCSV AndAlso Roteiro.Mostrada(f),
                                                        .Faz = Sub(f)
                                                                   Roteiro.Controle(Of RadioButton)(f, "RadioButtonMigrate").Checked = True
                                                                   Roteiro.Controle(Of Button)(f, "ButtonArquivo").PerformClick()
                                                               End Sub},
                                New Roteiro.Passo With {.Quando = Function(f) f.GetType.FullName.EndsWith("CommonDialog+DialogForm") AndAlso Roteiro.Mostrada(f),
                                                        .Faz = Sub(f)
                                                                   Teclado.Digita(f, "nfce.csv")
                                                                   Dim oAbrir As Control = CType(f.AcceptButton, Control)
                                                                   Teclado.Clica(oAbrir, oAbrir.ClientRectangle)
                                                               End Sub},
                                Roteiro.Aviso("Dados Validados com Sucesso !"))
                Assert.Equal("A", oPrograma.Executar("SELECT STS_VENDA FROM TB_VENDAS WHERE COD_LOJA = @LOJA AND NRO_VENDA = '000100'", "@LOJA", sLoja).Rows(0)(0))
                Assert.Equal("A", oPrograma.Executar("SELECT STS_ITEM_MOVIMENTACAO FROM TB_ITENS_MOVIMENTACAO WHERE COD_LOJA = @LOJA AND NRO_MOVIMENTACAO = '000100'", "@LOJA", sLoja).Rows(0)(0))
            End Using
        End Sub

        ''' <summary>The menu's call (a Sub) as the function Roteiro.Durante runs.</summary>
        Private Shared Function Executa(ByVal chamada As Action) As Boolean
            chamada()
            Return True
        End Function

    End Class

End Namespace
