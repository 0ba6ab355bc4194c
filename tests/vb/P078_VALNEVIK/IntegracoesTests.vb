Imports System.IO
Imports Auxiliares.Publicas
Imports Xunit

Namespace P078

    ''' <summary>Starts the partner services' stand-in (stubs/Integracoes) on a port and in a data folder of its own, with its key.</summary>
    Public Class ServicoIntegracoes
        Implements IDisposable

        Public Const Chave As String = "chave-teste"
        Public ReadOnly sEndereco As String
        Public ReadOnly sPasta As String = Path.Combine(Path.GetTempPath(), "integracoes_" & Guid.NewGuid.ToString("N"))
        Private ReadOnly oProcesso As Process

        Public Sub New()
            Me.New(P021Banco.StandIn.PortaLivre())
        End Sub

        Public Sub New(ByVal iPorta As Integer)
            oProcesso = P021Banco.StandIn.Iniciar("Integracoes", iPorta & " """ & sPasta & """ " & Chave)
            sEndereco = "http://127.0.0.1:" & iPorta & "/"
        End Sub

        ''' <summary>The text of a file the stand-in keeps, "" while there is none.</summary>
        Public Function Guardado(ParamArray aCaminho() As String) As String
            Dim sArquivo As String = Path.Combine({sPasta}.Concat(aCaminho).ToArray)
            Return If(File.Exists(sArquivo), File.ReadAllText(sArquivo), "")
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Try
                oProcesso.Kill()
                oProcesso.WaitForExit(5000)
            Catch ex As InvalidOperationException
            End Try
            Directory.Delete(sPasta, True)
        End Sub

    End Class

    ''' <summary>
    ''' The partner integrations as the upload program runs them (the same database on both sides): the integrations
    ''' thread sends the day before the billing day to Conciliadora, WSRalsaNex and SolleNix, and the product API's
    ''' thread sends the customers to Yandeh, each at the stand-in stubs/Integracoes that the store's settings name.
    ''' </summary>
    Partial Public Class EnvioTests

        Private Const Cnpj As String = "11222333000181"

        ''' <summary>Store 0001 billing 29/04/2024, its integration sNome active with these settings, and sSql run; then the program run until bFim holds.</summary>
        Private Function Integrar(ByVal sNome As String, ByVal aChaves As String(), ByVal sSql As String, ByVal bFim As Func(Of String, Boolean)) As String
            Assert.True(oBanco.Estruturar())
            Dim sSecao As String = If(sNome = "INTEGRACAO", "INTEGRACAO", "INTEGRACOESOUTRAS_" & sNome)
            Dim sConfig As String = String.Join(", ", Enumerable.Range(0, aChaves.Length \ 2).Select(Function(i) "('0001', '" & sSecao & "', '" & If(sNome = "INTEGRACAO", "7", "1") & "', '', '" & aChaves(2 * i) & "', '" & aChaves(2 * i + 1) & "')"))
            Executa(P021Banco.StandIn.Loja,
                    "IF NOT EXISTS (SELECT COD_LOJA FROM TB_EMPRESAS WHERE COD_LOJA = '0001') " &
                    "INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, UF) VALUES ('0001', 'CENTRO', 'M', 'SP') " &
                    "UPDATE TB_EMPRESAS SET DTA_FATURAMENTO = '20240429', DTA_FATURAMENTO_ANTERIOR = '20240428', NRO_CNPJ = '" & Cnpj & "' WHERE COD_LOJA = '0001' " &
                    "DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO = '" & sSecao & "' " &
                    "INSERT INTO TB_CONFIGURACAO (COD_LOJA, DSC_SECAO, FLG_TIPO, COD_TERMINAL, DSC_CHAVE, DSC_VALOR) VALUES " & sConfig & " " & sSql)
            Try
                Return Rodar("127.0.0.1," & oBanco.Porta, P021Banco.StandIn.Loja, bFim)
            Finally
                Executa(P021Banco.StandIn.Loja, "DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO = '" & sSecao & "'")
            End Try
        End Function

        ''' <summary>The integration's own control file in the program's folder, read while it runs.</summary>
        Private Shared Function Controle(ByVal sNome As String) As String
            Dim sArquivo As String = Path.Combine(CurDir(), "Integracao", sNome & ".ini")
            Return If(File.Exists(sArquivo), File.ReadAllText(sArquivo), "")
        End Function

        ''' <summary>A sale on 28/04/2024 paid by card in three instalments goes to Conciliadora as the day's lot; the program marks the payment sent.</summary>
        <Fact>
        Public Sub VendaEnviadaAConciliadora()
            Using oServico As New ServicoIntegracoes
                Dim sControle As String = ""
                Dim sMsg As String = Integrar("CONCILIADORA", {"URL", oServico.sEndereco & "conciliadora/", "CLIENTID", "321", "SENHA", ServicoIntegracoes.Chave, "CHAVE", ServicoIntegracoes.Chave, "STATUS", "A", "TIMEOUTVENDAS", "60"},
                        "DELETE FROM TB_VENDAS WHERE NRO_VENDA = '000611' DELETE FROM TB_PAGAMENTOS WHERE NRO_PAGAMENTO = '000611' " &
                        "INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, VLR_VENDA, COD_CAIXA, COD_TERMINAL, PER_FATURA, PER_DSC_CAIXA) VALUES ('000611', '20240428 15:20:00', '0001', 'A', 100, '2', '7', 0, 0) " &
                        "INSERT INTO TB_PAGAMENTOS (NRO_PAGAMENTO, DTA_HRA_MOVIMENTACAO, COD_LOJA, COD_MEIO_PAGAMENTO, VLR_PAGAMENTO, STS_PAGAMENTO, IDE_SEQFIS, QTD_PARCELAS, TEF_COD_TEF, TEF_NRO_NSU, TEF_NRO_AUTORIZACAO, COD_RELACIONADO) " &
                        "VALUES ('000611', '20240428 15:20:00', '0001', '3', 100, 'Q', 1, 3, '1', '998877', 'ABC1234567', '')",
                        Function(s)
                            sControle = Controle("Conciliadora")
                            Return sControle.Contains("6110072=O")
                        End Function)
                Assert.True(sControle.Contains("6110072=O"), sMsg & sControle)
                Dim oLote As XElement = XElement.Parse(oServico.Guardado("Conciliadora", "321", "240428001.xml"))
                Assert.Equal("321", oLote.Element("cabecalho").Element("Empresa").Value)
                Dim aRegistros = oLote.Elements("registro").ToList
                Assert.Equal(3, aRegistros.Count)
                Assert.Equal({"33.34", "33.33", "33.33"}, aRegistros.Select(Function(r) r.Element("ValorVendaParcela").Value))
                Assert.All(aRegistros, Sub(r)
                                           Assert.Equal("234567", r.Element("CodigoAutorizacao").Value)
                                           Assert.Equal("998877", r.Element("NSU").Value)
                                           Assert.Equal("2", r.Element("MeioCaptura").Value)
                                       End Sub)
            End Using
        End Sub

        ''' <summary>
        ''' Each item of a sale on 28/04/2024 goes to WSRalsaNex as a sell-out call with the store's token, the customer's
        ''' e-mail with it; the program marks each item sent.
        ''' </summary>
        <Fact>
        Public Sub ItensEnviadosAoWSRalsaNex()
            Using oServico As New ServicoIntegracoes
                Dim sControle As String = ""
                Dim sMsg As String = Integrar("WSRALSANEX", {"URL", oServico.sEndereco & "RalsaNex.asmx", "TOKEN", ServicoIntegracoes.Chave, "STATUS", "A", "TIMEOUTUP", "60"},
                        "DELETE FROM TB_VENDAS WHERE NRO_VENDA = '000612' DELETE FROM TB_ITENS_MOVIMENTACAO WHERE NRO_MOVIMENTACAO = '000612' DELETE FROM TB_PAGAMENTOS WHERE NRO_PAGAMENTO = '000612' " &
                        "INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, VLR_VENDA, COD_CAIXA, COD_TERMINAL, PER_FATURA, PER_DSC_CAIXA) VALUES ('000612', '20240428 16:00:00', '0001', 'A', 30, '01', '03', 0, 0) " &
                        "INSERT INTO TB_ITENS_MOVIMENTACAO (NRO_MOVIMENTACAO, DTA_MOVIMENTACAO, COD_LOJA, COD_PRODUTO, IDE_SEQFIS, QTD_PEDIDO, VLR_ITEM, VLR_LIQUIDO, VLR_PMU, STS_ITEM_MOVIMENTACAO, FLG_MOVIMENTACAO, QTD_EMBALAGEM, DIA_DURACAO) VALUES " &
                        "('000612', '20240428 16:00:00', '0001', '7890000000011', 1, 1, 10, 10, 4, 'A', 'V', 1, 0), ('000612', '20240428 16:00:00', '0001', '7890000000028', 2, 2, 10, 20, 5, 'A', 'V', 1, 0) " &
                        "INSERT INTO TB_PAGAMENTOS (NRO_PAGAMENTO, DTA_HRA_MOVIMENTACAO, COD_LOJA, COD_MEIO_PAGAMENTO, VLR_PAGAMENTO, STS_PAGAMENTO, IDE_SEQFIS) VALUES ('000612', '20240428 16:00:00', '0001', '01', 30, 'Q', 1)",
                        Function(s)
                            sControle = Controle("WSRalsaNex")
                            Return sControle.Contains("000612_03_2_7890000000028=O")
                        End Function)
                Assert.True(sControle.Contains("000612_03_1_7890000000011=O"), sMsg & sControle)
                Dim sItens As String = oServico.Guardado("WSRalsaNex", Cnpj, "sellout.json")
                Assert.Contains("""ean"": ""7890000000028""", sItens)
                Assert.Contains("""quantidade"": ""2""", sItens)
                Assert.Contains("""total_liquido"": ""20""", sItens)
                Assert.Contains("""cmv"": ""10""", sItens)
            End Using
        End Sub

        ''' <summary>A product in stock goes to SolleNix with the day's stock (dados_estoque) under the store's key; the program marks it sent.</summary>
        <Fact>
        Public Sub EstoqueEnviadoASolleNix()
            Using oServico As New ServicoIntegracoes
                Dim sControle As String = ""
                Dim sMsg As String = Integrar("SOLLENIX", {"URL", oServico.sEndereco & "sollenix/", "CHAVE", ServicoIntegracoes.Chave, "STATUS", "A", "TIMEOUTUP", "60"},
                        "DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '7890000000615' " &
                        "INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, QTA_ESTOQUE, QTA_EMBALAGEM, VALOR_COMPRA, STATUS_PRODUTO) VALUES ('0001', '7890000000615', 12, 1, 3.5, 'A')",
                        Function(s)
                            sControle = Controle("SolleNix")
                            Return sControle.Contains("7890000000615=O")
                        End Function)
                Assert.True(sControle.Contains("7890000000615=O"), sMsg & sControle)
                Dim sEstoque As String = oServico.Guardado("SolleNix", Cnpj, "dados_estoque.json")
                Assert.Contains("""cod_barra"": ""7890000000615""", sEstoque)
                Assert.Contains("""qtd_estoque"": 12", sEstoque)
            End Using
        End Sub

        ''' <summary>
        ''' Yandeh (INTEGRACAO TIPO 1) with the token its CLIENTS gave the store: the customers go to its customers route,
        ''' one with the e-mail on record among the contacts (another customer's older contact being a phone); the program
        ''' notes the customers' sending done, over the protocol its TLS setting names (1, "TLS", as the Sistema screen keeps it).
        ''' </summary>
        <Fact>
        Public Sub ClientesEnviadosAYandeh()
            Dim eProtocolo As Net.SecurityProtocolType = Net.ServicePointManager.SecurityProtocol
            Using oServico As New ServicoIntegracoes
                Dim sToken As String
                Using oCliente As New Net.WebClient
                    oCliente.Headers(Net.HttpRequestHeader.Authorization) = "mestre"
                    sToken = Text.RegularExpressions.Regex.Match(oCliente.UploadString(oServico.sEndereco & "yandeh/CLIENTS", "{""name"":""" & Cnpj & """}"), """authkey"":""(\w+)""").Groups(1).Value
                End Using
                Dim sCpf As String = (Environment.TickCount And &H7FFFFFFF).ToString("00000000000").Substring(0, 11)
                Dim sCodigo As String = "Y" & sCpf.Substring(5)
                Dim sControle As String = ""
                Dim sMsg As String = Integrar("INTEGRACAO", {"TIPO", "1", "ENDERECO", oServico.sEndereco & "yandeh", "TOKEN", sToken, "TLS", "1"},
                        "DELETE FROM TB_CONTATO WHERE COD_CLIENTE IN ('" & sCodigo & "', 'F" & sCpf.Substring(5) & "') " &
                        "INSERT INTO TB_CLIENTE (COD_CLIENTE, RAZAO_SOCIAL, NOME_FANTASIA, STATUS_CLIENTE, CNPJ_CPF, NOME_LOGRADOURO, NRO_IMOVEL, COMPLEMENTO, BAIRRO, NRO_CEP, MUNICIPIO, UF, " &
                        "VLR_LIMITE_CREDITO, NRO_DDD, NRO_FONE, NRO_CELULAR, DTA_ALTERACAO, DTA_INCLUSAO, COD_TIPO_CLIENTE, SENHA, FLAG_GERA_COD_DEPENDENTE) VALUES " &
                        "('" & sCodigo & "', 'MARIA DAS DORES', 'MARIA', 'A', '" & sCpf & "', 'RUA DAS FLORES', '10', '', 'CENTRO', '1310100', 'SAO PAULO', 'SP', 0, '11', '33334444', '', GETDATE(), GETDATE(), 1, '', 'N'), " &
                        "('F" & sCpf.Substring(5) & "', 'JOSE', 'JOSE', 'I', '', '', '', '', '', '', '', 'SP', 0, '', '', '', GETDATE(), GETDATE(), 1, '', 'N') " &
                        "INSERT INTO TB_CONTATO (COD_CLIENTE, NS_CONTATO, NOME_CONTATO, COD_TIPO_CONTATO, DSC_CONTATO, DTA_ULT_ALTERACAO) VALUES " &
                        "('F" & sCpf.Substring(5) & "', '1', '1133335555', 1, 'TELEFONE', '20000101'), ('" & sCodigo & "', '1', 'maria@exemplo.com.br', 2, 'EMAIL', GETDATE())",
                        Function(s)
                            Dim sIni As String = Path.Combine(CurDir(), "valnevik.ini")
                            sControle = If(File.Exists(sIni), File.ReadAllText(sIni), "")
                            Return sControle.Contains("CadCliente=")
                        End Function)
                Assert.True(sControle.Contains("CadCliente="), sMsg & sControle)
                Dim sClientes As String = oServico.Guardado("Yandeh", Cnpj, "customers.json")
                Assert.Contains("""taxvat"": """ & sCpf & """", sClientes)
                Assert.Contains("""email"": ""maria@exemplo.com.br""", sClientes)
                Assert.Equal(Net.SecurityProtocolType.Tls, Net.ServicePointManager.SecurityProtocol)
            End Using
            Net.ServicePointManager.SecurityProtocol = eProtocolo
        End Sub

        ''' <summary>With another key SolleNix refuses the sending: nothing is kept there, nothing is marked sent, and the refusal is told.</summary>
        <Fact>
        Public Sub ChaveRecusadaPelaSolleNix()
            Using oServico As New ServicoIntegracoes
                Dim sMsg As String = Integrar("SOLLENIX", {"URL", oServico.sEndereco & "sollenix/", "CHAVE", "outra", "STATUS", "A", "TIMEOUTUP", "60"},
                        "DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '7890000000615' " &
                        "INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, QTA_ESTOQUE, QTA_EMBALAGEM, VALOR_COMPRA, STATUS_PRODUTO) VALUES ('0001', '7890000000615', 12, 1, 3.5, 'A')",
                        Function(s) s.Contains("Token inválido"))
                Assert.Contains("SolleNix-EnviarDadosEstoque", sMsg)
                Assert.Contains("401", sMsg)
                Assert.Equal("", oServico.Guardado("SolleNix", Cnpj, "dados_estoque.json"))
            End Using
        End Sub

    End Class

End Namespace
