Imports System.IO
Imports Tests.P021Banco
Imports Tests.P074
Imports Xunit

Namespace P079

    ''' <summary>
    ''' A store of its own in the stand-in, as the fiscal menu finds it: the company row, a supplier
    ''' (DISTRIBUIDORA), a product in stock (30 units, bought at 10,00) and the supplier's note 1234
    ''' of 02/03/2026 (10 units at 10,00, ICMS 18%), plus note 777 of April, outside the March period.
    ''' The files the generators write land in the program's working folder; the folder-opening
    ''' call they make after writing finds stubs/explorer, which the test run puts on the path.
    ''' </summary>
    Friend NotInheritable Class Escrituracao
        Implements IDisposable

        Public ReadOnly Programa As Programa
        Public ReadOnly Loja As String = "S" & Guid.NewGuid.ToString("N").Substring(0, 6).ToUpper
        Public ReadOnly Fornecedor As String = Guid.NewGuid.ToString("N").Substring(0, 7).ToUpper
        Public ReadOnly Produto As String = Guid.NewGuid.ToString("N").Substring(0, 12).ToUpper

        Public Sub New(ByVal oBanco As StandIn)
            Programa = New Programa(oBanco, Loja)
            Programa.Executar("INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, DSC_RAZAO_SOCIAL, NRO_CNPJ, FLAG_EMPRESA, UF, DSC_INSCRICAO_ESTADUAL, DTA_FATURAMENTO) " &
                              "VALUES (@LOJA, 'CENTRO', 'FARMACIA CENTRO LTDA', '11222333000181', 'M', 'SP', '123456789', @DATA)", "@LOJA", Loja, "@DATA", New Date(2026, 4, 10))
            Auxiliares.Publicas.drEmpresa = Programa.Executar("SELECT * FROM TB_EMPRESAS WHERE COD_LOJA = @LOJA", "@LOJA", Loja).Rows(0)
            Fornecer(Fornecedor, "44555666000199")
            Programa.Executar("INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_UNIDADE) VALUES (@PROD, 'DIPIRONA 500MG', 'UN')", "@PROD", Produto)
            Programa.Executar("INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, VALOR_COMPRA, VALOR_VENDA, VALOR_PMU, QTA_EMBALAGEM, QTA_ESTOQUE, STATUS_PRODUTO) VALUES (@LOJA, @PROD, 10, 15, 12, 1, 30, 'A')",
                              "@LOJA", Loja, "@PROD", Produto)
            Nota(Fornecedor, "44555666000199", "1234", New Date(2026, 3, 2, 10, 0, 0))
            Nota(Fornecedor, "44555666000199", "777", New Date(2026, 4, 2, 10, 0, 0))
        End Sub

        ''' <summary>A supplier of the store's notes.</summary>
        Public Sub Fornecer(ByVal sCodigo As String, ByVal sCnpj As String)
            Programa.Executar("INSERT INTO TB_FABRICANTE (COD_FABRICANTE, DSC_FANTASIA, DSC_RAZAO, DSC_ESPECIALISTA, COD_TIPO_FABRICANTE, STATUS_FABRICANTE, FLAG_PRECO, FLAG_SISTEMA_PRECO, FLAG_PEDIDO, FLAG_SISTEMA_PEDIDO, FLAG_NOTA, FLAG_SISTEMA_NOTA, FLAG_CONSIGNADO, FLAG_PEDIDO_TXT, DSC_PEDIDO_PROGRAMA, INSCRICAO_ESTADUAL, CNPJCPF, UF) " &
                              "VALUES (@FAB, 'DISTRIBUIDORA', 'DISTRIBUIDORA LTDA', '', 'D', 'A', 'N', 'N', 'N', 'N', 'N', 'N', 'N', 'N', '', '123456', @CNPJ, 'SP')", "@FAB", sCodigo, "@CNPJ", sCnpj)
        End Sub

        ''' <summary>A supplier's note received by the store: one item of the product, 10 units at 10,00, ICMS 18%.</summary>
        Public Sub Nota(ByVal sFornecedor As String, ByVal sCnpj As String, ByVal sNumero As String, ByVal dData As Date)
            Programa.Executar("INSERT INTO TB_NOTA (COD_LOJA, COD_RELACIONA, FLAG_RELACIONA, NRO_CNPJ, NRO_NOTA, DTA_HRA_NOTA, DTA_EMISSAO, NRO_SERIE, NRO_MODELO, UF_NOTA, NRO_CFOP, VLR_BRUTO, VLR_LIQUIDO, VLR_NOTA, VLR_BASE, VLR_ICMS, FLAG_SITUACAO) " &
                              "VALUES (@LOJA, @FAB, 'F', @CNPJ, @NRO, @DATA, @DATA, '1', '55', 'SP', '1102', 100, 100, 100, 100, 18, 'F')",
                              "@LOJA", Loja, "@FAB", sFornecedor, "@CNPJ", sCnpj, "@NRO", sNumero, "@DATA", dData)
            Programa.Executar("INSERT INTO TB_ITENS_MOVIMENTACAO (COD_LOJA, COD_PRODUTO, NRO_MOVIMENTACAO, FLG_MOVIMENTACAO, DTA_MOVIMENTACAO, IDE_SEQFIS, DSC_PRODUTO, QTD_PEDIDO, VLR_ITEM, VLR_LIQUIDO, VLR_BASE, COD_TRIBUTACAO, PER_TRIBUTACAO, VLR_ICMS, NRO_CFOP, COD_SITUACAO, FLG_OPERACAO, QTD_EMBALAGEM, NRO_CGCPF) " &
                              "VALUES (@LOJA, @PROD, @NRO, 'R', @DATA, 1, 'DIPIRONA 500MG', 10, 10, 100, 100, 'T', 18, 18, '1102', '000', 'E', 1, @CNPJ)",
                              "@LOJA", Loja, "@PROD", Produto, "@NRO", sNumero, "@DATA", dData, "@CNPJ", sCnpj)
        End Sub

        ''' <summary>The period dialog (FormData001) answered with March 2026.</summary>
        Public Shared Function Marco() As Roteiro.Passo
            Return Roteiro.Na(Of Sped.FormData001)(
                Sub(f)
                    Roteiro.Controle(Of Control)(f, "TEditDataInicial").Text = "01/03/2026"
                    Roteiro.Controle(Of Control)(f, "TEditDataFinal").Text = "31/03/2026"
                    Roteiro.Tecla(Roteiro.Controle(Of Control)(f, "TEditDataFinal"), Keys.Enter)
                End Sub)
        End Function

        ''' <summary>The lines of a file the generator wrote, under the working folder.</summary>
        Public Function Linhas(ByVal sPasta As String, ByVal sArquivo As String) As String()
            Return File.ReadAllLines(Path.Combine(CurDir(), sPasta, sArquivo)).Where(Function(s) s <> String.Empty).ToArray
        End Function

        ''' <summary>The records of type sRegistro, split at "|" (field 1 is the type).</summary>
        Public Shared Function Registros(ByVal aLinhas() As String, ByVal sRegistro As String) As String()()
            Return aLinhas.Where(Function(s) s.StartsWith("|" & sRegistro & "|")).Select(Function(s) s.Split("|"c)).ToArray
        End Function

        ''' <summary>
        ''' The closing counts of an EFD file: each block's X990 counts the block's lines, one 9900
        ''' per record type with that type's count, and 9999 the lines of the whole file.
        ''' </summary>
        Public Shared Sub ConfereTotais(ByVal aLinhas() As String)
            Dim aTipos As String() = aLinhas.Select(Function(s) s.Split("|"c)(1)).ToArray
            For Each sTipo As String In aTipos.Where(Function(s) s.EndsWith("990"))
                Assert.Equal(aTipos.Count(Function(s) s(0) = sTipo(0)), CInt(Registros(aLinhas, sTipo)(0)(2)))
            Next
            Dim a9900 = Registros(aLinhas, "9900")
            Assert.Equal(aTipos.Distinct.Count, a9900.Length)
            For Each oTipo In aTipos.GroupBy(Function(s) s)
                Assert.Equal(oTipo.Count, CInt(a9900.Single(Function(r) r(2) = oTipo.Key)(3)))
            Next
            Assert.Equal("9999", aTipos.Last)
            Assert.Equal(aLinhas.Length, CInt(Registros(aLinhas, "9999")(0)(2)))
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Programa.Dispose()
        End Sub

    End Class

End Namespace
