' Drives the sales history from the operation menu up to an electronic invoice for a sale that had
' no customer. AteOCliente supplies the opening steps: the first menu entry, the month range, the
' first sale in the grid, and acceptance of the missing-customer warning. The test appends the
' customer entry, the confirmation and a final message. Before the screens run, the test seeds the
' sale, product, tax rules, customer, terminal and store data, writes INI settings and configures
' the note service. Afterwards it checks the note row and the XML written to the store's NFE
' folder. Static fields the test changes are restored in the Finally.
Imports FenreLix
Imports Tests.P043
Imports Xunit

Namespace P059

    Partial Public Class OperacaoTests

        ''' <summary>Histórico de Vendas up to the customer's identification: April 2024, its first sale, which has no customer.</summary>
        Private Shared Function AteOCliente() As Func(Of Form, Boolean)()
            ' The array is concatenated with the caller's steps, so these four always come first.
            Return {Escolhe(0),
                    Passos.Em(Of Almevik.FormDat002)(Sub(f)
                                                         ' Both dates are typed as dd/MM/yyyy text into the
                                                         ' masked fields, and Enter is sent from the final
                                                         ' field only after both are filled.
                                                         Passos.Controle(Of Control)(f, "InicioMaskedTextBox").Text = "01/04/2024"
                                                         Passos.Controle(Of Control)(f, "FinalMaskedTextBox").Text = "30/04/2024"
                                                         Passos.Tecla(Passos.Controle(Of Control)(f, "FinalMaskedTextBox"), Keys.Enter)
                                                     End Sub),
                    Passos.Em(Of Almevik.FormbrowsePrd)(Sub(f) Passos.Tecla(Passos.Controle(Of DataGridView)(f, "DataGrid"), Keys.Enter)),
                    Passos.Responde("Venda Sem Cliente Identificado! Continue?", "Yes")}
        End Function

        ''' <summary>
        ''' Histórico de Vendas through to the note: a sale of April 2024 with no customer, customer 5904
        ''' (a company in Campinas) identified in 056's FormCli005, and the sale's two boxes issued as an
        ''' NF-e through 008 against the Invoicy stand-in, with the series of the store's NF-e terminal.
        ''' </summary>
        <Fact>
        Public Sub HistoricoDeVendasEmiteANotaDoCliente()
            ' Keeps the static notes-INI path, which is repointed below, so the Finally can put it
            ' back.
            Dim sNotasIni As String = ClassNota.ClassPublicas._sININTFG
            ' The Finally runs inside the Using, so the statics are restored before the service is
            ' disposed.
            Using oServico As New P008.Servico
                Try
                    ' The seed makes the figures checked later consistent. Sale 5901 of 25 has one
                    ' item of 2 boxes at 12.5, which the XML must show as quantity, unit price and
                    ' total. The customer's street appears as the recipient address, and terminal
                    ' 05 has series 1, which the serie tag must carry. Notes, movements and NF-e
                    ' rows are emptied first, so the note read afterwards can only come from this
                    ' run. The CFOP and UF rows are inserted only when absent. PIS and COFINS rows
                    ' are deleted before insertion so each exists once.
                    oLoja.Executa("DELETE FROM TB_VENDAS WHERE COD_LOJA = '0001' DELETE FROM TB_ITENS_MOVIMENTACAO DELETE FROM TB_NOTA DELETE FROM TB_NFE " &
                                  "DELETE FROM TB_CLIENTE WHERE COD_CLIENTE = '5904' DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '590' DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = '590' " &
                                  "DELETE FROM TB_OPERACAO_FISCAL WHERE COD_CLASSIFICACAO = '59' DELETE FROM TB_CLASSIFICACAO WHERE COD_CLASSIFICACAO = '59' " &
                                  "INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, VLR_VENDA) VALUES ('5901', '20240410 10:00:00', '0001', 'A', 25) " &
                                  "INSERT INTO TB_ITENS_MOVIMENTACAO (COD_LOJA, COD_PRODUTO, NRO_MOVIMENTACAO, FLG_MOVIMENTACAO, DTA_MOVIMENTACAO, IDE_SEQFIS, DSC_PRODUTO, QTD_PEDIDO, VLR_ITEM, QTD_EMBALAGEM, FLG_OPERACAO, IDE_MAQUINA) " &
                                  "VALUES ('0001', '590', '5901', 'V', '20240410 10:00:00', 1, 'DIPIRONA 500MG', 2, 12.5, 1, 'V', '1') " &
                                  "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_UNIDADE, COD_CLASSIFICACAO, COD_TIPO_PRODUTO) VALUES ('590', 'DIPIRONA 500MG', 'CX', '59', '1') " &
                                  "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, VALOR_VENDA, QTA_ESTOQUE, STATUS_PRODUTO) VALUES ('590', '0001', 12.5, 10, 'A') " &
                                  "INSERT INTO TB_CLASSIFICACAO (COD_CLASSIFICACAO, DSC_CLASSIFICACAO) VALUES ('59', '30049099') " &
                                  "IF NOT EXISTS (SELECT COD_CFOP FROM TB_CFOP WHERE COD_CFOP = '5929') INSERT INTO TB_CFOP (COD_CFOP, DSC_CFOP, TIP_CFOP, FLAG_CFOP) VALUES ('5929', 'VENDA', 'V', 'S') " &
                                  "INSERT INTO TB_OPERACAO_FISCAL (COD_CLASSIFICACAO, IDE_CFOP, COD_TRIBUTACAO, PER_TRIBUTACAO, COD_SITUACAO, PER_SITUACAO, FLG_TIPO_OPERACAO, FLG_OPERACAO, FLG_CGCPF, FLG_ESTADO, COD_ORIGEM, COD_LOJA, VLR_IPI, DSC_OPERACAO, COD_PIS, COD_COFINS) " &
                                  "SELECT '59', IDE_CFOP, 'T', 18, '000', 0, 'A', 'V', 'S', 'D', '0', '0001', 0, 'VENDA', '01', '01' FROM TB_CFOP WHERE COD_CFOP = '5929' " &
                                  "DELETE FROM TB_PIS WHERE COD_PIS = '01' AND FLAG_PIS = 'V' DELETE FROM TB_COFINS WHERE COD_COFINS = '01' AND FLAG_COFINS = 'V' " &
                                  "INSERT INTO TB_PIS (COD_PIS, PER_PIS, FLAG_PIS) VALUES ('01', 1.65, 'V') INSERT INTO TB_COFINS (COD_COFINS, PER_COFINS, FLAG_COFINS) VALUES ('01', 7.6, 'V') " &
                                  "INSERT INTO TB_CLIENTE (COD_CLIENTE, NOME_FANTASIA, RAZAO_SOCIAL, COD_TIPO_CLIENTE, DTA_INCLUSAO, STATUS_CLIENTE, FLAG_LIMITE_CREDITO, FLAG_MILHAGEM, FLAG_GERA_COD_DEPENDENTE, SENHA, " &
                                  "CNPJ_CPF, INSC_ESTADUAL, NOME_LOGRADOURO, NRO_IMOVEL, BAIRRO, MUNICIPIO, UF, NRO_CEP, NRO_DDD, NRO_FONE) " &
                                  "VALUES ('5904', 'PADARIA SOL', 'PADARIA SOL LTDA', 1, '20240101', 'A', 'N', 'N', 'N', '', '11444777000161', 'ISENTO', 'RUA BARAO', '10', 'CENTRO', 'CAMPINAS', 'SP', '13010000', '19', '32323232') " &
                                  "INSERT INTO TB_TERMINAL (COD_LOJA, COD_TERMINAL, DSC_TERMINAL, COD_IMPRESSORA_FISCAL, FLG_TIPO_TERMINAL, NRO_SERIE, NRO_MODELO) VALUES ('0001', '05', 'NOTAS', 'N', 'N', '1', '55') " &
                                  "DELETE FROM TB_CONFIGURACAO WHERE UPPER(DSC_SECAO) LIKE 'INVOICYWS%' DELETE FROM TB_NFE_CAD " &
                                  "INSERT INTO TB_NFE_CAD (COD_LOJA, COD_NFE, DSC_NFE, STATUS_NFE) VALUES ('0001', 'I', 'InvoicyWS', 'A') " &
                                  "UPDATE TB_EMPRESAS SET UF = 'SP', NRO_CNPJ = @CNPJ, DSC_RAZAO_SOCIAL = 'DROGARIA CENTRO LTDA', DSC_ENDERECO = 'RUA DIREITA', DSC_BAIRRO = 'SE', DSC_MUNICIPIO = 'SAO PAULO', " &
                                  "NRO_CEP = '01002000', DSC_INSCRICAO_ESTADUAL = '110042490114', DSC_COMPLEMENTO = '', DSC_EMAIL = '', NRO_TELEFONE = '1133334444', DTA_FATURAMENTO = @HOJE WHERE COD_LOJA = '0001' " &
                                  "DELETE FROM TB_CEP WHERE NRO_CEP IN ('01002000', '13010000') " &
                                  "INSERT INTO TB_CEP (NRO_CEP, DSC_ENDERECO, DSC_MUNICIPIO, UF, COD_MUNICIPIO) VALUES ('01002000', 'RUA DIREITA', 'SAO PAULO', 'SP', '3550308') " &
                                  "INSERT INTO TB_CEP (NRO_CEP, DSC_ENDERECO, DSC_MUNICIPIO, UF, COD_MUNICIPIO) VALUES ('13010000', 'RUA BARAO', 'CAMPINAS', 'SP', '3509502') " &
                                  "IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'SP') INSERT INTO TB_UF (UF, DSC_UF, COD_UF) VALUES ('SP', 'SAO PAULO', '35')",
                                  "@CNPJ", P008.Servico.CNPJ, "@HOJE", Date.Today)
                    ' The store code is emptied before the initial data load, which receives the
                    ' same field and must report success.
                    Almevik.ProPublicas.sCodLoja = String.Empty
                    Assert.True(Almevik.ProPublicas.VerDadosInicial(Nothing, New Conexao.Util.Server, Conexao.GenericCommand.GenericConnection, False, False, Almevik.ProPublicas.sCodLoja, True))
                    ' These INI values are written into the store folder before Opera opens any
                    ' screen.
                    Auxiliares.Publicas.objINI.VarIni("NFe Geral", "Habilitar Emissao de NFe", "S", IO.Path.Combine(oLoja.Pasta, "online.ini"), "W")
                    Auxiliares.Publicas.objINI.VarIni("NFe Emitente DSV", "CRT", "3", IO.Path.Combine(oLoja.Pasta, "online.ini"), "W")
                    Auxiliares.Publicas.objINI.VarIni("Geral", "OnLine", "N", IO.Path.Combine(oLoja.Pasta, "Clien.ini"), "W")
                    ' The store values its stock movements at the sale price.
                    Almevik.ProPublicas.Configuracao(Nothing, "ESTOQUE", "TIPO DE VALOR NA MOVIMENTACAO", "V", , String.Empty, Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Geral, "W")
                    oServico.Configura("CHAVE01")
                    ' Points note settings at an INI inside the store folder for this run only.
                    ClassNota.ClassPublicas._sININTFG = IO.Path.Combine(oLoja.Pasta, "NOTAS.INI")
                    ' Cleared so the second appended step can tell when identification has loaded
                    ' a customer.
                    TorneRia.publica.oCliDataRow = Nothing

                    Opera("NfeButtonRedim", AteOCliente.Concat({
                          Function(f)
                              ' The field opens once the screen's Shown has connected.
                              If Not TypeOf f Is Identificacao.FormCli005 OrElse Not Passos.Controle(Of Control)(f, "clienteTextBox").Enabled Then Return False
                              Passos.Controle(Of Control)(f, "clienteTextBox").Text = "5904"
                              Passos.Tecla(Passos.Controle(Of Control)(f, "clienteTextBox"), Keys.Enter)
                              Return True
                          End Function,
                          Function(f)
                              ' Waits until the customer row is set, so F12 is pressed only after
                              ' customer 5904 has been found.
                              If Not TypeOf f Is Identificacao.FormCli005 OrElse TorneRia.publica.oCliDataRow Is Nothing Then Return False
                              Passos.Clica(f, "f12Button")
                              Return True
                          End Function,
                          Passos.Em(Of Auxiliares.FormMessage)(Sub(f) f.BeginInvoke(New Action(Sub() f.DialogResult = DialogResult.Cancel)))}).ToArray)
                    ' TB_NOTA was emptied in the seed, so row 0 is the note issued here.
                    Dim drNota As DataRow = oLoja.Ler("SELECT NRO_NOTA, KEY_ELETRONICA, COD_RELACIONA FROM TB_NOTA").Rows(0)
                    ' The key is trimmed because it names the XML file read next.
                    Dim sChave As String = drNota("KEY_ELETRONICA").ToString.Trim
                    Assert.Equal("5904", drNota("COD_RELACIONA").ToString.Trim)
                    Dim sXml As String = IO.File.ReadAllText(IO.Path.Combine(oLoja.Pasta, "NFE", sChave & "-nfeProc.xml"))
                    Assert.Contains("<cStat>100</cStat>", sXml)
                    Assert.Contains("<serie>1</serie>", sXml)
                    Assert.Contains("<xLgr_dest>RUA BARAO</xLgr_dest>", sXml)
                    ' Quantity 2 at unit value 12.5 gives 25, the note total checked next.
                    Assert.Contains("<qCOM>2.0000</qCOM><vUnCom>12.5000</vUnCom>", sXml)
                    Assert.Contains("<vNF>25", sXml)
                Finally
                    ' Restores the saved path even when an assertion failed.
                    ClassNota.ClassPublicas._sININTFG = sNotasIni
                    TorneRia.publica.oDepDataRow = Nothing
                    ' Deletes the note-service configuration sections, the ESTOQUE setting written
                    ' above, and the note-service registration, so they do not leak into other
                    ' tests.
                    oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE UPPER(DSC_SECAO) LIKE 'INVOICYWS%' OR DSC_SECAO = 'ESTOQUE' DELETE FROM TB_NFE_CAD")
                End Try
            End Using
        End Sub

    End Class

End Namespace
