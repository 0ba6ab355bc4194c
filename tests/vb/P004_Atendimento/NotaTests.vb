Imports System.IO
Imports Auxiliares.Publicas
Imports Tests.P074.Roteiro
Imports Xunit

Namespace P004

    Partial Public Class AtendimentoTests

        ''' <summary>
        ''' The checkout on an NF-e terminal (COD_IMPRESSORA_FISCAL "N", series 1, model 55): paying asks for
        ''' the customer, customer 4002 (a CPF in Campinas) is identified in 056's FormCli010, the sale is paid
        ''' in cash and its receipt is an NF-e through 008 and the Invoicy stand-in, recorded with the sale.
        ''' </summary>
        <Fact>
        Public Sub VendaAoClienteIdentificadoFechaComNFe()
            ' The note library's INI path is a shared field, so its current value is kept here and
            ' written back in Finally.
            Dim sNotasIni As String = ClassNota.ClassPublicas._sININTFG
            ' Eight company columns are read before the update below overwrites them, and their
            ' positions 0 to 7 match parameters @A to @H in the restore in Finally.
            Dim drEmpresaAnterior As DataRow = oLoja.Ler("SELECT NRO_CNPJ, DSC_RAZAO_SOCIAL, DSC_ENDERECO, DSC_BAIRRO, DSC_MUNICIPIO, NRO_CEP, DSC_INSCRICAO_ESTADUAL, NRO_TELEFONE FROM TB_EMPRESAS WHERE COD_LOJA = '0001'").Rows(0)
            Using oServico As New P008.Servico
                Try
                    ' Each insert follows a delete on the same key (PIS, COFINS, customer 4002,
                    ' both CEPs, TB_NFE_CAD, the InvoicyWS settings), so a rerun on the same
                    ' database finds no duplicates. TB_NOTA and TB_NFE are emptied so the note
                    ' read later can only come from this sale. SP is added to TB_UF only if it is
                    ' missing.
                    oLoja.Executa("UPDATE TB_TERMINAL SET COD_IMPRESSORA_FISCAL = 'N', NRO_SERIE = '1', NRO_MODELO = '55' WHERE COD_TERMINAL = '01' " &
                                  "UPDATE TB_OPERACAO_FISCAL SET COD_ORIGEM = '0', COD_PIS = '01', COD_COFINS = '01' WHERE COD_CLASSIFICACAO = '40' " &
                                  "DELETE FROM TB_PIS WHERE COD_PIS = '01' AND FLAG_PIS = 'S' DELETE FROM TB_COFINS WHERE COD_COFINS = '01' AND FLAG_COFINS = 'S' " &
                                  "INSERT INTO TB_PIS (COD_PIS, PER_PIS, FLAG_PIS) VALUES ('01', 1.65, 'S') INSERT INTO TB_COFINS (COD_COFINS, PER_COFINS, FLAG_COFINS) VALUES ('01', 7.6, 'S') " &
                                  "DELETE FROM TB_NOTA DELETE FROM TB_NFE DELETE FROM TB_CLIENTE WHERE COD_CLIENTE = '4002' " &
                                  "INSERT INTO TB_CLIENTE (COD_CLIENTE, NOME_FANTASIA, RAZAO_SOCIAL, COD_TIPO_CLIENTE, DTA_INCLUSAO, STATUS_CLIENTE, FLAG_LIMITE_CREDITO, FLAG_MILHAGEM, FLAG_GERA_COD_DEPENDENTE, FLAG_DEBITO_CUPOM, SENHA, " &
                                  "CNPJ_CPF, INSC_ESTADUAL, NOME_LOGRADOURO, NRO_IMOVEL, BAIRRO, MUNICIPIO, UF, NRO_CEP, NRO_DDD, NRO_FONE) " &
                                  "VALUES ('4002', 'JOSE NOTA', 'JOSE NOTA', 1, '20240101', 'A', 'N', 'N', 'N', 'N', '', '52998224725', '', 'RUA BARAO', '10', 'CENTRO', 'CAMPINAS', 'SP', '13010000', '19', '32323232') " &
                                  "DELETE FROM TB_CONFIGURACAO WHERE UPPER(DSC_SECAO) LIKE 'INVOICYWS%' DELETE FROM TB_NFE_CAD " &
                                  "INSERT INTO TB_NFE_CAD (COD_LOJA, COD_NFE, DSC_NFE, STATUS_NFE) VALUES ('0001', 'I', 'InvoicyWS', 'A') " &
                                  "UPDATE TB_EMPRESAS SET UF = 'SP', NRO_CNPJ = @CNPJ, DSC_RAZAO_SOCIAL = 'DROGARIA CENTRO LTDA', DSC_ENDERECO = 'RUA DIREITA', DSC_BAIRRO = 'SE', DSC_MUNICIPIO = 'SAO PAULO', " &
                                  "NRO_CEP = '01002000', DSC_INSCRICAO_ESTADUAL = '110042490114', NRO_TELEFONE = '1133334444' WHERE COD_LOJA = '0001' " &
                                  "DELETE FROM TB_CEP WHERE NRO_CEP IN ('01002000', '13010000') " &
                                  "INSERT INTO TB_CEP (NRO_CEP, DSC_ENDERECO, DSC_MUNICIPIO, UF, COD_MUNICIPIO) VALUES ('01002000', 'RUA DIREITA', 'SAO PAULO', 'SP', '3550308') " &
                                  "INSERT INTO TB_CEP (NRO_CEP, DSC_ENDERECO, DSC_MUNICIPIO, UF, COD_MUNICIPIO) VALUES ('13010000', 'RUA BARAO', 'CAMPINAS', 'SP', '3509502') " &
                                  "IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'SP') INSERT INTO TB_UF (UF, DSC_UF, COD_UF) VALUES ('SP', 'SAO PAULO', '35')",
                                  "@CNPJ", P008.Servico.CNPJ)
                    Faturamento(Date.Today)
                    ' online.ini turns NF-e issuing on and sets the emitter's CRT to 3, and
                    ' Clien.ini sets OnLine to N.
                    objINI.VarIni("NFe Geral", "Habilitar Emissao de NFe", "S", Path.Combine(oLoja.Pasta, "online.ini"), "W")
                    objINI.VarIni("NFe Emitente DSV", "CRT", "3", Path.Combine(oLoja.Pasta, "online.ini"), "W")
                    objINI.VarIni("Geral", "OnLine", "N", Path.Combine(oLoja.Pasta, "Clien.ini"), "W")
                    ' The store values its stock movements at the sale price.
                    Almevik.ProPublicas.Configuracao(Nothing, "ESTOQUE", "TIPO DE VALOR NA MOVIMENTACAO", "V", , String.Empty, Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Geral, "W")
                    oServico.Configura("CHAVE01")
                    ClassNota.ClassPublicas._sININTFG = Path.Combine(oLoja.Pasta, "NOTAS.INI")

                    ' After the payment screen is reached, the terminal demands a customer. 4002
                    ' is typed into FormCli010, and F12 is pressed only once a customer row is
                    ' loaded and the button is enabled. The sale is then paid in cash and
                    ' confirmed, the authorisation message is closed with Cancel, and the script
                    ' leaves the checkout once it is empty.
                    Abre("C", AtePagamento.Concat({
                         Aviso("Terminal Nota Obrigatório Identificação de Cliente, Verifique !"),
                         New Passo With {.Quando = Function(f) TypeOf f Is Identificacao.FormCli010 AndAlso Controle(Of Control)(f, "clienteTextBox").Enabled,
                                         .Faz = Sub(f)
                                                    Controle(Of Control)(f, "clienteTextBox").Text = "4002"
                                                    Tecla(Controle(Of Control)(f, "clienteTextBox"), Keys.Enter)
                                                End Sub},
                         New Passo With {.Quando = Function(f) TypeOf f Is Identificacao.FormCli010 AndAlso TorneRia.publica.oCliDataRow IsNot Nothing AndAlso Controle(Of Control)(f, "f12Button").Enabled,
                                         .Faz = Sub(f) Controle(Of Button)(f, "f12Button").PerformClick()},
                         Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f) Tecla(Controle(Of Control)(f, "DinheiroTextBox"), Keys.Enter)),
                         Aviso("Confirma Pagamento ?", "Yes"),
                         New Passo With {.Quando = Function(f) TypeOf f Is Auxiliares.FormMessage AndAlso TextoDe(f).Contains("Autorizado o uso da NF-e"),
                                         .Faz = Sub(f) f.DialogResult = DialogResult.Cancel},
                         Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                         Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)

                    ' Rows(0) takes the first sale row, and its IDE_NOTA is the link to the note
                    ' in TB_NOTA.
                    Dim drVenda As DataRow = oLoja.Ler("SELECT NRO_VENDA, IDE_NOTA FROM TB_VENDAS").Rows(0)
                    Dim drNota As DataRow = oLoja.Ler("SELECT NRO_NOTA, NRO_SERIE, KEY_ELETRONICA, COD_RELACIONA FROM TB_NOTA WHERE IDE_NOTA = @I", "@I", drVenda("IDE_NOTA")).Rows(0)
                    ' COD_RELACIONA holds the code of the customer identified at the checkout.
                    Assert.Equal("4002", drNota("COD_RELACIONA").ToString.Trim)
                    ' The authorised XML is stored in the store's NFE folder under the note's
                    ' access key with the -nfeProc.xml suffix.
                    Dim sXml As String = File.ReadAllText(Path.Combine(oLoja.Pasta, "NFE", drNota("KEY_ELETRONICA").ToString.Trim & "-nfeProc.xml"))
                    ' In the NF-e standard, cStat 100 means the note is authorised for use.
                    Assert.Contains("<cStat>100</cStat>", sXml)
                    Assert.Contains("<serie>1</serie>", sXml)
                    ' The recipient's street comes from customer 4002's row, which shows the
                    ' identified customer reached the note.
                    Assert.Contains("<xLgr_dest>RUA BARAO</xLgr_dest>", sXml)
                    Assert.Contains("<vNF>10.00</vNF>", sXml)
                    ' In the NF-e standard, tPag 01 is cash, and the 10.00 paid equals the note's
                    ' total.
                    Assert.Contains("<tPag>01</tPag><vPag>10.00</vPag>", sXml)
                Finally
                    ' The shared path is restored first, so a failure in the cleanup SQL below
                    ' still leaves it reset.
                    ClassNota.ClassPublicas._sININTFG = sNotasIni
                    ' Settings and tax rows are deleted by the same keys the setup used, and the
                    ' company row gets back its eight saved values.
                    oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE UPPER(DSC_SECAO) LIKE 'INVOICYWS%' OR DSC_SECAO = 'ESTOQUE' DELETE FROM TB_NFE_CAD " &
                                  "DELETE FROM TB_PIS WHERE COD_PIS = '01' AND FLAG_PIS = 'S' DELETE FROM TB_COFINS WHERE COD_COFINS = '01' AND FLAG_COFINS = 'S' " &
                                  "UPDATE TB_EMPRESAS SET NRO_CNPJ = @A, DSC_RAZAO_SOCIAL = @B, DSC_ENDERECO = @C, DSC_BAIRRO = @D, DSC_MUNICIPIO = @E, NRO_CEP = @F, DSC_INSCRICAO_ESTADUAL = @G, NRO_TELEFONE = @H WHERE COD_LOJA = '0001'",
                                  "@A", drEmpresaAnterior(0), "@B", drEmpresaAnterior(1), "@C", drEmpresaAnterior(2), "@D", drEmpresaAnterior(3), "@E", drEmpresaAnterior(4), "@F", drEmpresaAnterior(5), "@G", drEmpresaAnterior(6), "@H", drEmpresaAnterior(7))
                End Try
            End Using
        End Sub

    End Class

End Namespace
