' Checks TorneRia's customer and store-credit functions against a database that is reseeded before
' each fact. The constructor switches the thread to pt-BR so amounts format with a decimal comma,
' then wipes the customer, sale, title and user rows and seeds customer 000123 with a limit of
' 100, title 900 of 40, sale 000010 of 25 and return 000011 of 5. It also seeds user V1, with a
' discount limit of 10 and a TB_ACESSOS row, and user V2, with a limit of 50 and no access row.
' Some facts call the library functions directly. Others go through Relatorio, which sets the
' shared customer and report-list state, captures FormRelatorio's text and clears the shared
' customer again. Dispose restores the culture and the store.
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports Almevik
Imports Conexao
Imports Tests.P043
Imports TorneRia
Imports Xunit

Namespace P002

    ''' <summary>
    ''' The customer and store-credit jobs of TorneRia as the point of sale, the settlement and the
    ''' customer screens call them, for customer 000123 (limit 100,00) of store 0001: one open title
    ''' of 40,00, a sale on credit of 25,00 and a return of 5,00, against the SQL Server stand-in.
    ''' </summary>
    Public Class ClienteTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        Private Const Cliente As String = "000123"
        Private ReadOnly oLoja As P042.Loja
        ''' <summary>
        ''' The culture is captured during construction, before the constructor replaces it. xUnit
        ''' builds a new instance for each fact, so each fact gets its own culture back in Dispose.
        ''' </summary>
        Private ReadOnly oCultura As CultureInfo = Thread.CurrentThread.CurrentCulture

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oLoja = New P042.Loja(oFixture)
            Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
            ' The payment-means script runs before the seed, ahead of the payment rows that use
            ' means 4.
            oLoja.Executa(Auxiliares.Script.Alimenta_MeioPagto)
            ' Child tables are cleared before their parents, and all rows are reseeded, so each
            ' fact starts from the same figures. Sale 000010 is open (status A) and return 000011
            ' has status D. Both are bound to consumer 1 through TB_DADOS_VENDAS and
            ' TB_PAGAMENTOS.
            oLoja.Executa("DELETE FROM TB_CLI_OBS DELETE FROM TB_TITULO_FINANCEIRO DELETE FROM TB_PAGAMENTOS DELETE FROM TB_DADOS_VENDAS DELETE FROM TB_VENDAS " &
                          "DELETE FROM TB_CONSUMIDOR_SEC DELETE FROM TB_CONSUMIDOR_PRINC WHERE COD_CLIENTE = @C DELETE FROM TB_CLIENTE WHERE COD_CLIENTE = @C " &
                          "DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO IN ('RELATORIOS-EXTERNO', 'EXTRATO') " &
                          "DELETE FROM TB_ACESSOS WHERE COD_USUARIO_SISTEMA IN ('V1', 'V2') DELETE FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA IN ('V1', 'V2') " &
                          "INSERT INTO TB_USUARIO_SISTEMA (COD_USUARIO_SISTEMA, DSC_USUARIO_SISTEMA, ST_REG, MASTER, LIM_DESC_DIGITADO) VALUES ('V1', 'VERA', 'A', 'N', 10) " &
                          "INSERT INTO TB_ACESSOS (COD_LOJA, COD_USUARIO_SISTEMA, ID_MODULO) VALUES ('0001', 'V1', 601) " &
                          "INSERT INTO TB_USUARIO_SISTEMA (COD_USUARIO_SISTEMA, DSC_USUARIO_SISTEMA, ST_REG, MASTER, LIM_DESC_DIGITADO) VALUES ('V2', 'VITOR', 'A', 'N', 50) " &
                          "INSERT INTO TB_CLIENTE (COD_CLIENTE, NOME_FANTASIA, RAZAO_SOCIAL, VLR_LIMITE_CREDITO, PERCT_FATURA, COD_TIPO_CLIENTE, DTA_INCLUSAO, FLAG_GERA_COD_DEPENDENTE, SENHA, STATUS_CLIENTE) " &
                          "VALUES (@C, 'MERCADO BOM', 'MERCADO BOM LTDA', 100, 10, 2, '20240101', 'N', '', 'A') " &
                          "INSERT INTO TB_CONSUMIDOR_SEC (COD_CLIENTE, COD_CONSUMIDOR, COD_CONSUMIDOR_RELAC, COD_DEPENDENTE, NOME_CONSUMIDOR, VLR_LIMITE, COD_TIPO_CONSUMIDOR, FLAG_BLOQUEIO) VALUES (@C, '1', '1', '01', 'JOSE', 50, 'D', 'N') " &
                          "INSERT INTO TB_TITULO_FINANCEIRO (NRO_TITULO_FINANCEIRO, DTA_TITULO_FINANCEIRO, COD_RELACIONADO, VLR_TITULO, STS_TITULO_FINANCEIRO, FLG_TITULO_FINANCEIRO, COD_LOJA, NRO_PARCELA_ATUAL) " &
                          "VALUES ('900', '20240401', @C, 40, 'A', 'C', '0001', 1) " &
                          "INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, VLR_VENDA) VALUES ('000010', '20240410 10:00:00', '0001', 'A', 25) " &
                          "INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, VLR_VENDA) VALUES ('000011', '20240412 10:00:00', '0001', 'D', 5) " &
                          "INSERT INTO TB_DADOS_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, FLG_DADOS_VENDAS, COD_CLIENTE, COD_CONSUMIDOR) VALUES ('000010', '20240410 10:00:00', '0001', 'A', 'I', @C, '1') " &
                          "INSERT INTO TB_DADOS_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, FLG_DADOS_VENDAS, COD_CLIENTE, COD_CONSUMIDOR) VALUES ('000011', '20240412 10:00:00', '0001', 'D', 'I', @C, '1') " &
                          "INSERT INTO TB_PAGAMENTOS (NRO_PAGAMENTO, COD_LOJA, DTA_HRA_MOVIMENTACAO, IDE_SEQFIS, COD_MEIO_PAGAMENTO, VLR_PAGAMENTO, COD_CLIENTE, COD_CONSUMIDOR) VALUES ('000010', '0001', '20240410 10:00:00', 1, 4, 25, @C, '1') " &
                          "INSERT INTO TB_PAGAMENTOS (NRO_PAGAMENTO, COD_LOJA, DTA_HRA_MOVIMENTACAO, IDE_SEQFIS, COD_MEIO_PAGAMENTO, VLR_PAGAMENTO, COD_CLIENTE, COD_CONSUMIDOR) VALUES ('000011', '0001', '20240412 10:00:00', 1, 4, 5, @C, '1')",
                          "@C", Cliente)
        End Sub

        ''' <summary>
        ''' The culture is restored before the store is disposed, so the thread gets back its
        ''' culture for the next class as well.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Thread.CurrentThread.CurrentCulture = oCultura
            oLoja.Dispose()
        End Sub

        <Fact>
        Public Sub DebitoESaldoDoClienteSomamTitulosEVendasMenosDevolucoes()
            Dim sDebito As String = Nothing, sSaldo As String = Nothing
            ' Debt: title 40,00 + sale 25,00 − return 5,00 = 60,00. Balance: limit 100 − 60 =
            ' 40,00. With a limit of 0 the balance is 0,00, not a negative −60,00.
            Diversos.GetDebitoSaldoCliente(Cliente, 100, sDebito, sSaldo, GenericCommand.GenericConnection)
            Assert.Equal("60,00", sDebito)
            Assert.Equal("40,00", sSaldo)
            ' Without a limit there is no balance to spend.
            Diversos.GetDebitoSaldoCliente(Cliente, 0, sDebito, sSaldo, GenericCommand.GenericConnection)
            Assert.Equal("0,00", sSaldo)
        End Sub

        <Fact>
        Public Sub TituloDaAlteracaoDeVencimentoGravaComONumeroLivreEOTotalDoEstadoT()
            ' As the due-date change (072 FormAltVct) fills it: the next free number of the customer.
            Dim sNumero As String = Cliente
            ' GeraNroTitulo takes the customer code in sNumero and replaces it with the next free
            ' title number. Seeded title 900 does not push the result to 901; the number comes out
            ' as "1".
            Assert.True(Publicas.GeraNroTitulo(sNumero, GenericCommand.GenericConnection))
            Assert.Equal("1", sNumero)
            Dim oTitulo As New Publicas.Titulo With {
                .nroTitulo = sNumero, .dtaGeracao = New Date(2024, 4, 29), .dtaVenc = New Date(2024, 5, 29), .codCliente = Cliente, .CodConsumidor = "1",
                .valorTotal = 110D, .ValorJuros = 5D, .ValorAcrescimo = 3D, .ValorDesconto = 2D, .valorPgt = DBNull.Value, .valorEncargo = 0,
                .dtaPgt = DBNull.Value, .NroTituloGerado = DBNull.Value, .flagAtualizado = "N", .observacao = "ALTERADO", .codEstTit = "T",
                .Statustitulo = "A", .codLojaGeracao = "0001"}
            ' The 2 passed here is stored as NRO_PARCELA, as the assert below shows.
            Assert.True(Publicas.GravaTitulo(oTitulo, 2, 1))

            ' Worked: 110 − 5 interest − 3 surcharge + 2 discount = 104.
            Dim dr As DataRow = oLoja.Ler("SELECT * FROM TB_TITULO_FINANCEIRO WHERE NRO_TITULO_FINANCEIRO = '1'").Rows(0)
            ' State "T" stores the total less interest and surcharge plus the discount.
            Assert.Equal(104D, CDec(dr("VLR_TITULO")))
            Assert.Equal("C", dr("FLG_TITULO_FINANCEIRO").ToString)
            Assert.Equal("R", dr("FLG_CTA").ToString)
            Assert.Equal(2, CInt(dr("NRO_PARCELA")))
            ' GravaTitulo leaves COD_CAIXA NULL, since no cash register is given.
            Assert.True(IsDBNull(dr("COD_CAIXA")))
            ' Once title 1 is stored, the next number for the same customer is 2, so the numbering
            ' follows the titles already recorded.
            sNumero = Cliente
            Publicas.GeraNroTitulo(sNumero, GenericCommand.GenericConnection)
            Assert.Equal("2", sNumero)
        End Sub

        <Fact>
        Public Sub InsertDoTituloLevaOsValoresDadosComoSqlLiteral()
            ' Inserir_Titulo only builds the SQL text, and nothing is written until the Execute
            ' below. The date and value are passed as strings, and the customer code carries a
            ' quote.
            Dim sInsert As String = ComandoTxt.Inserir_Titulo(New Publicas.Titulo With {
                .nroTitulo = "902", .dtaGeracao = "20240429", .codLojaGeracao = "0001", .codCliente = "O'NEIL", .valorTotal = "12,50", .observacao = "OBS"})
            ' Only the value list is searched from here, so column names can't satisfy the
            ' asserts. Each value is separated by a comma and a CRLF.
            Dim sValores As String = sInsert.Substring(sInsert.IndexOf("VALUES"))
            ' Nothing goes as NULL or 0, quotes are doubled, the decimal comma turns into a point,
            ' the note gets the date and time appended, and a missing instalment is the first.
            Assert.Contains(" '902', " & vbCrLf & " '20240429', " & vbCrLf & " NULL, ", sValores)
            Assert.Contains(" 12.50, " & vbCrLf & " 'O''NEIL', " & vbCrLf & " NULL, " & vbCrLf & " 0, ", sValores)
            Assert.Contains(" 'OBS' + convert(varchar,GETDATE(), 112)", sValores)
            Assert.EndsWith(" 1 " & vbCrLf & " ) ", sInsert)
            ' No row may exist yet, which proves that building the text did not insert anything.
            Assert.True(oLoja.Ler("SELECT COUNT(*) AS N FROM TB_TITULO_FINANCEIRO WHERE NRO_TITULO_FINANCEIRO = '902'").Rows(0)("N") = 0)
            ' The quoted code is swapped for the seeded customer before running, so the stored row
            ' belongs to customer 000123.
            oLoja.Executa(sInsert.Replace("'O''NEIL'", "'" & Cliente & "'"))
            ' The "12,50" string comes back as 12.5, which shows the comma was turned into a
            ' decimal point in the SQL.
            Assert.Equal(12.5D, CDec(oLoja.Ler("SELECT VLR_TITULO FROM TB_TITULO_FINANCEIRO WHERE NRO_TITULO_FINANCEIRO = '902'").Rows(0)(0)))
        End Sub

        <Fact>
        Public Sub ObservacaoDoClienteGravaLeEAtualiza()
            Dim sTexto As String = Nothing
            ' The constructor emptied TB_CLI_OBS, so CheckObs must report no note before the
            ' insert.
            Assert.False(Publicas.CheckObs(Cliente, "1", sTexto))
            Assert.True(Publicas.InsertObsCli(Cliente, "1", "NAO VENDER FIADO", GenericCommand.GenericConnection))
            Assert.True(Publicas.CheckObs(Cliente, "1", sTexto))
            Assert.Equal("NAO VENDER FIADO", sTexto)
            ' UpdateObsCli replaces the note rather than adding a second one; GetObsCli then reads
            ' the new text.
            Assert.True(Publicas.UpdateObsCli(Cliente, "1", "LIBERADO", GenericCommand.GenericConnection))
            Assert.True(Publicas.GetObsCli(Cliente, "1", sTexto))
            Assert.Equal("LIBERADO", sTexto)
        End Sub

        ''' <summary>
        ''' The purge of settled titles (040's FormMbd001), ten backup days before the billing date: a title paid before
        ''' them is deleted, one whose sale holds a controlled product stays.
        ''' </summary>
        <Fact>
        Public Sub LimpezaApagaOTituloQuitadoEGuardaODeProdutoControlado()
            ' Titles 901 and 902 of customer 000777 are both settled (Q) and paid on 05/03. Only
            ' 902 is linked, through TB_TITULO_VENDA, to sale 000020, whose item carries
            ' FLG_CONTROLE 'S'. The leading deletes let the fact run again.
            oLoja.Executa("DELETE FROM TB_TITULO_VENDA WHERE NRO_TITULO = '902' DELETE FROM TB_ITENS_MOVIMENTACAO WHERE NRO_MOVIMENTACAO = '000020' " &
                          "INSERT INTO TB_TITULO_FINANCEIRO (NRO_TITULO_FINANCEIRO, DTA_TITULO_FINANCEIRO, COD_RELACIONADO, VLR_TITULO, STS_TITULO_FINANCEIRO, FLG_TITULO_FINANCEIRO, COD_LOJA, NRO_PARCELA_ATUAL, DTA_PAGAMENTO) " &
                          "VALUES ('901', '20240301', @C, 40, 'Q', 'C', '0001', 1, '20240305'), ('902', '20240302', @C, 30, 'Q', 'C', '0001', 1, '20240305') " &
                          "INSERT INTO TB_TITULO_VENDA (NRO_TITULO, DTA_GERACAO_TITULO, NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, COD_CLIENTE, COD_CONSUMIDOR) VALUES ('902', '20240302', '000020', '20240301 10:00:00', '0001', @C, '1') " &
                          "INSERT INTO TB_ITENS_MOVIMENTACAO (NRO_MOVIMENTACAO, DTA_MOVIMENTACAO, FLG_MOVIMENTACAO, COD_LOJA, COD_PRODUTO, IDE_SEQFIS, FLG_CONTROLE) VALUES ('000020', '20240301 10:00:00', 'V', '0001', '7890000000001', 1, 'S')",
                          "@C", "000777")
            ' This sets the backup-day count in the shared company row, which LimpezaTitulosVendas
            ' reads.
            Auxiliares.Publicas.drEmpresa("NRO_DIAS_BACKUP") = 10
            Dim bLimpou As Boolean
            Passos.Executar(Sub() bLimpou = New SFuncoes().LimpezaTitulosVendas("000777", "ADMIN"))
            Assert.True(bLimpou)
            ' Only 902 survives: 901 has no linked sale, while 902's sale holds the controlled
            ' item.
            Assert.Equal({"902"}, oLoja.Ler("SELECT NRO_TITULO_FINANCEIRO FROM TB_TITULO_FINANCEIRO WHERE COD_RELACIONADO = '000777'").AsEnumerable.Select(Function(r) r(0).ToString).ToArray)
        End Sub

        <Fact>
        Public Sub DescontoAcimaDoLimiteDoUsuarioOuSemPermissaoERecusado()
            ' V1 may give up to its limit of 10, so exactly 10 passes and 15 is refused with a
            ' message. V2 has a limit of 50 but no TB_ACESSOS row, so even 1 is refused.
            Assert.True(Publicas.AutorizarDesconto("V1", "10", "0001"))
            Dim bAutorizou As Boolean = True
            Passos.Executar(Sub() bAutorizou = Publicas.AutorizarDesconto("V1", "15", "0001"), Passos.Responde("Desconto Maior Que o Configurado !", "OK"))
            Assert.False(bAutorizou)
            Passos.Executar(Sub() bAutorizou = Publicas.AutorizarDesconto("V2", "1", "0001"), Passos.Responde("Usuário Não Tem Permissão Para Dar Desconto !", "OK"))
            Assert.False(bAutorizou)
        End Sub

        <Fact>
        Public Sub AcrescimoPorAtrasoContaSoOsDiasAlemDaCarencia()
            ' dPrazo starts at 1 and DiasPrazo sets it to 4 in both calls, whatever the grace
            ' days.
            Dim dPrazo As Decimal = 1, dDaVenda As Decimal
            Dim oDiversos As New Diversos
            ' 20 days late with 5 days of grace at 0,1% a day on 200,00: 15 × 0,1 × 200 / 100.
            oDiversos.DiasPrazo(dPrazo, 5, "20240430", New Date(2024, 4, 10), 0.1D, 200, dDaVenda)
            Assert.Equal(3D, dDaVenda)
            Assert.Equal(4D, dPrazo)
            ' This reset keeps a leftover 3 from passing as the second call's result.
            dDaVenda = 0
            ' With 30 days of grace the 20 days late fall inside it, so no surcharge is added.
            oDiversos.DiasPrazo(dPrazo, 30, "20240430", New Date(2024, 4, 10), 0.1D, 200, dDaVenda)
            Assert.Equal(0D, dDaVenda)
            Assert.Equal(4D, dPrazo)
        End Sub

        <Fact>
        Public Sub DebitosDoClienteEm40ColunasPorConsumidor()
            ' TKTDBCLI is marked at slot 7 of the report list.
            Dim lsLinhas As String() = Relatorio("TKTDBCLI", 7)
            Assert.Equal("TKTDBCLI-Débitos dos Clientes", lsLinhas(1).Trim)
            Assert.Equal("MERCADO BOM", lsLinhas(2).Trim)
            Assert.Equal(New String("-"c, 40), lsLinhas(4))
            ' The sale less the return of consumer 01, then the total.
            Assert.Equal("01 JOSE".PadRight(28) & "20,00".PadLeft(12), lsLinhas(6))
            ' Worked: sale 25,00 − return 5,00 = 20,00 for consumer 01. The open title 900 is not
            ' part of this total, and with a single consumer the total equals that line.
            Assert.Equal("Total:".PadRight(28) & "20,00".PadLeft(12), lsLinhas(8))
            ' The first nine lines must all fit 40 columns.
            Assert.True(lsLinhas.Take(9).All(Function(s) s.Length <= 40))
        End Sub

        <Fact>
        Public Sub VendaParceladaNaAlteracaoDeVencimentoSeCopiaParaOMesSeguinte()
            ' A source item for sale 000010 is needed so that Inserir_Itens_Venda has a row to
            ' copy.
            oLoja.Executa("DELETE FROM TB_ITENS_MOVIMENTACAO WHERE NRO_MOVIMENTACAO = '000010' " &
                          "INSERT INTO TB_ITENS_MOVIMENTACAO (FLG_MOVIMENTACAO, NRO_MOVIMENTACAO, DTA_MOVIMENTACAO, COD_LOJA, IDE_SEQFIS, COD_PRODUTO, QTD_PEDIDO, VLR_ITEM, STS_ITEM_MOVIMENTACAO) " &
                          "VALUES ('V', '000010', '20240410 10:00:00', '0001', 1, '1', 1, 25, 'A')")
            ' The second instalment of sale 000010, bound as 072 FormAltVct binds it.
            Dim aParametros As Object() = {"@DTAVENDA", "20240510 10:00:00", "@CODCLI", Cliente, "@NROVENDA", "000010", "@DTA", "20240410 10:00:00", "@PARCELAS", 2, "@VALORVENDA", 12.5D}
            ' The same parameter array binds all three commands. They copy the sale dated @DTA to
            ' @DTAVENDA, one month later, at @VALORVENDA.
            oLoja.Executa(ComandoTxt.Inserir_Venda(), aParametros)
            oLoja.Executa(ComandoTxt.Inserir_Itens_Venda(), aParametros)
            oLoja.Executa(ComandoTxt.Inserir_Formas_Pagamento(), aParametros)

            Dim dt As DataTable = oLoja.Ler("SELECT DTA_HRA_VENDA, VLR_VENDA FROM TB_VENDAS WHERE NRO_VENDA = '000010' ORDER BY DTA_HRA_VENDA")
            ' Both rows keep sale number 000010. Ordering by date puts the copy, dated 10/05 at
            ' 12,50, second.
            Assert.Equal(2, dt.Rows.Count)
            Assert.Equal(New Date(2024, 5, 10, 10, 0, 0), CDate(dt.Rows(1)("DTA_HRA_VENDA")))
            Assert.Equal(12.5D, CDec(dt.Rows(1)("VLR_VENDA")))
            Assert.Equal(2, oLoja.Ler("SELECT COD_CLIENTE FROM TB_DADOS_VENDAS WHERE NRO_VENDA = '000010' AND COD_CLIENTE = @C", "@C", Cliente).Rows.Count)
            ' The copied item gives the sale two item rows under the same number.
            Assert.Equal(2, oLoja.Ler("SELECT COD_PRODUTO FROM TB_ITENS_MOVIMENTACAO WHERE NRO_MOVIMENTACAO = '000010'").Rows.Count)
            dt = oLoja.Ler("SELECT VLR_PAGAMENTO FROM TB_PAGAMENTOS WHERE NRO_PAGAMENTO = '000010' ORDER BY DTA_HRA_MOVIMENTACAO")
            ' Payments are ordered by date: the original 25,00 comes first, then the copy's 12,50.
            Assert.Equal({25D, 12.5D}, dt.Rows.Cast(Of DataRow).Select(Function(r) CDec(r(0))).ToArray)
        End Sub

        <Fact>
        Public Sub BaixaDoTituloPeloBoletoQuitaAVendaEOsSeusDados()
            ' The sale of the paid title, as 040 FormBol001 adds it to the title's update.
            oLoja.Executa(ComandoTxt.Atualiza_Venda_Itens("B", Cliente, "1", "", "", "", "000010", "20240410 10:00:00", "V1", "0001"))
            ' Atualiza_Venda_Itens with "B" settles the sale in both TB_VENDAS and
            ' TB_DADOS_VENDAS, setting the status to Q.
            Assert.Equal("Q", oLoja.Ler("SELECT STS_VENDA FROM TB_VENDAS WHERE NRO_VENDA = '000010'").Rows(0)(0).ToString)
            Assert.Equal("Q", oLoja.Ler("SELECT STS_VENDA FROM TB_DADOS_VENDAS WHERE NRO_VENDA = '000010'").Rows(0)(0).ToString)
        End Sub

        <Fact>
        Public Sub ExtratoDoClienteTrazOTituloAntesDaVendaQueEleCobre()
            ' Title 900 covers sale 000010 of consumer 1, of one item.
            oLoja.Executa("DELETE FROM TB_TITULO_VENDA WHERE COD_CLIENTE = @C DELETE FROM TB_ITENS_MOVIMENTACAO WHERE NRO_MOVIMENTACAO = '000010' " &
                          "INSERT INTO TB_TITULO_VENDA (NRO_TITULO, DTA_GERACAO_TITULO, COD_CLIENTE, COD_CONSUMIDOR, NRO_VENDA, DTA_HRA_VENDA, COD_LOJA) VALUES ('900', '20240401', @C, '1', '000010', '20240410 10:00:00', '0001') " &
                          "INSERT INTO TB_ITENS_MOVIMENTACAO (FLG_MOVIMENTACAO, NRO_MOVIMENTACAO, DTA_MOVIMENTACAO, COD_LOJA, IDE_SEQFIS, COD_PRODUTO, DSC_PRODUTO, QTD_PEDIDO, VLR_ITEM, VLR_DESC_CAIXA, VLR_DESC_1, VLR_DESC_2, VLR_DESC_3, STS_ITEM_MOVIMENTACAO) " &
                          "VALUES ('V', '000010', '20240410 10:00:00', '0001', 1, '1', 'SABONETE', 1, 25, 0, 0, 0, 0, 'A')",
                          "@C", Cliente)
            ' EXTRATO is marked at slot 7 of the report list.
            Dim lsLinhas As String() = Relatorio("EXTRATO", 7)
            ' A title line starts with five spaces and the title number padded to ten. The first
            ' such line is taken.
            Dim iTitulo As Integer = Array.FindIndex(lsLinhas, Function(s) s.StartsWith(Space(5) & "900".PadRight(10)))
            ' On failure the message prints the whole report, so the layout can be seen.
            Assert.True(iTitulo >= 0, String.Join(vbCrLf, lsLinhas))
            Assert.Contains("TITULO".PadLeft(30) & " " & "40,00".PadLeft(8), lsLinhas(iTitulo))
            ' The line right after the title is the covered sale, with store and sale number,
            ' followed by its item's description.
            Assert.StartsWith("0001 000010", lsLinhas(iTitulo + 1))
            Assert.Contains("SABONETE", lsLinhas(iTitulo + 1))
        End Sub

        <Fact>
        Public Sub ExtratoPorProgramaExternoLhePassaPeriodoEOrdemNaSecaoDoExtrato()
            ' The statement program set for this customer; any program does, here true, reached from the store's folder.
            ProPublicas.Configuracao(Nothing, "RELATORIOS-EXTERNO", "EXTRATO-" & Cliente, "..\..\..\..\..\..\..\..\bin\true", ProPublicas.ConfiguracaoEnum.strTabela,
                                     String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SqlServer, "W")
            ' The shared customer and the period are set by hand here, because this fact calls
            ' GeraTxtRelatorio directly rather than through Relatorio.
            publica.oCliDataRow = oLoja.Ler("SELECT * FROM TB_CLIENTE WHERE COD_CLIENTE = @C", "@C", Cliente).Rows(0)
            publica.dateDe = New Date(2024, 4, 1)
            publica.dateAte = New Date(2024, 4, 30)
            For i As Integer = 0 To Publicas.ttRelatorio.Length - 1
                ' Only slot 0 is marked, so EXTRATO is the single report generated.
                Publicas.ttRelatorio(i) = New Publicas.tRelatorio With {.sCodigo = "EXTRATO", .bMarcado = (i = 0)}
            Next
            ' "DATA" is the order passed on. Before the external program is called,
            ' GeraTxtRelatorio writes the period and order into the EXTRATO configuration section.
            Publicas.GeraTxtRelatorio("V1", New DataGridView, Nothing, "DATA")
            ' The shared selection is cleared so later facts don't inherit this customer or
            ' period.
            publica.oCliDataRow = Nothing
            publica.dateDe = Nothing
            publica.dateAte = Nothing
            ' The keys are ordered by name, hence FIM, INICIO, ORDEM. The period is widened to
            ' 00:00:00 on the first day and 23:59:59 on the last.
            Assert.Equal({"FIM=20240430 23:59:59", "INICIO=20240401 00:00:00", "ORDEM=DATA"},
                         oLoja.Ler("SELECT DSC_CHAVE, DSC_VALOR FROM TB_CONFIGURACAO WHERE DSC_SECAO = 'EXTRATO' ORDER BY DSC_CHAVE").AsEnumerable.Select(Function(r) r(0) & "=" & r(1)).ToArray)
        End Sub

        <Fact>
        Public Sub LinhaDeAtualizacaoDaVendaLevaADataEHoraDaVenda()
            Dim sArquivo As String = Path.Combine(oLoja.Pasta, "ATUVDA.TXT")
            ' Using closes the stream, so the line is flushed before the file is read back.
            Using fs As New FileStream(sArquivo, FileMode.Create)
                Assert.True(Publicas.GravaTxtAtuVda(New Publicas.Venda With {.sCodConsumidor = "1", .sCodCliente = Cliente, .sNroVenda = "000010",
                                                    .sDtaHraVenda = "20240410 10:00:00", .sCodLoja = "0001", .sStatusVenda = "A"}, "I", fs))
            End Using
            ' Worked: consumer 1 is right-aligned to ten characters, and customer 000123 to seven.
            ' Sale number 000010 is padded right to seven, followed by the date and time, store
            ' 0001 and status A, each field ending in a bar.
            Assert.Equal("AI|         1| 000123|000010 |20240410 10:00:00|0001|A|" & vbCrLf, File.ReadAllText(sArquivo))
        End Sub

        ''' <summary>
        ''' The customer's output layout (Layout de Saída) as layout.ini beside the program sets it: a line of each sale's
        ''' fields where INICIO places them, then the footer, in the file that CAMINHO names.
        ''' </summary>
        <Fact>
        Public Sub LayoutDeSaidaGravaOsCamposDeCadaVendaEORodape()
            ' layout.ini is written beside the program, where GeraTxtLayout looks for it. Each
            ' Finally deletes it, so no other fact finds it.
            Dim sIni As String = Path.Combine(Application.StartupPath, "layout.ini")
            Dim sArquivo As String = Path.Combine(oLoja.Pasta, "LAYOUT.TXT")
            ' Worked: sale 25 becomes 00025,00, eight characters zero-filled from column 0, and
            ' its date 10042024 starts at column 10 after two spaces. Return 000011 gives 00005,00
            ' and 12042024. The footer total 25,0000 is padded to 08 characters as 025,0000.
            File.WriteAllLines(sIni, {"[" & Cliente & "-SAIDA-CORPO]", "01=VALOR BRUTO DA COMPRA|TAMANHO=8|INICIO=0|ZEROS=SIM|",
                                      "02=DATA DA COMPRA|DATA=DDMMAAAA|TAMANHO=8|INICIO=10|", "CAMINHO=" & sArquivo & "|",
                                      "[" & Cliente & "-SAIDA-RODAPE]", "01=TOTAL BRUTO DA COMPRA|TAMANHO=8|INICIO=0|ZEROS=SIM|"})
            Dim bGerou As Boolean
            Try
                Passos.Executar(Sub() bGerou = Publicas.GeraTxtLayout(Cliente, "DATA", New DataGridView))
            Finally
                File.Delete(sIni)
            End Try
            Assert.True(bGerou)
            ' The footer's total of the open sales goes as the database holds it, with four decimals.
            Assert.Equal({"00025,00  10042024", "00005,00  12042024", "025,0000"}, File.ReadAllText(sArquivo).Split({vbCrLf}, StringSplitOptions.None))

            ' TOTALIZA gives one line per dependent: sale 000013 of 10,00 joins dependent 01, and its discount
            ' of 1,00 and the 2,00 of sale 000010 make the line's discount.
            oLoja.Executa("DELETE FROM TB_ITENS_MOVIMENTACAO WHERE NRO_MOVIMENTACAO IN ('000010', '000013') " &
                          "INSERT INTO TB_CONSUMIDOR_PRINC (COD_CLIENTE, COD_CONSUMIDOR) VALUES (@C, '1') " &
                          "INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, VLR_VENDA) VALUES ('000013', '20240414 10:00:00', '0001', 'A', 10) " &
                          "INSERT INTO TB_DADOS_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, FLG_DADOS_VENDAS, COD_CLIENTE, COD_CONSUMIDOR) VALUES ('000013', '20240414 10:00:00', '0001', 'A', 'I', @C, '1') " &
                          "INSERT INTO TB_PAGAMENTOS (NRO_PAGAMENTO, COD_LOJA, DTA_HRA_MOVIMENTACAO, IDE_SEQFIS, COD_MEIO_PAGAMENTO, VLR_PAGAMENTO, COD_CLIENTE, COD_CONSUMIDOR) VALUES ('000013', '0001', '20240414 10:00:00', 1, 4, 10, @C, '1') " &
                          "INSERT INTO TB_ITENS_MOVIMENTACAO (FLG_MOVIMENTACAO, NRO_MOVIMENTACAO, DTA_MOVIMENTACAO, COD_LOJA, IDE_SEQFIS, COD_PRODUTO, QTD_PEDIDO, VLR_ITEM, VLR_DESC_CAIXA, VLR_DESC_1, VLR_DESC_2, VLR_DESC_3, STS_ITEM_MOVIMENTACAO) " &
                          "VALUES ('V', '000010', '20240410 10:00:00', '0001', 1, '1', 1, 25, 2, 0, 0, 0, 'A') " &
                          "INSERT INTO TB_ITENS_MOVIMENTACAO (FLG_MOVIMENTACAO, NRO_MOVIMENTACAO, DTA_MOVIMENTACAO, COD_LOJA, IDE_SEQFIS, COD_PRODUTO, QTD_PEDIDO, VLR_ITEM, VLR_DESC_CAIXA, VLR_DESC_1, VLR_DESC_2, VLR_DESC_3, STS_ITEM_MOVIMENTACAO) " &
                          "VALUES ('V', '000013', '20240414 10:00:00', '0001', 1, '1', 1, 10, 1, 0, 0, 0, 'A')",
                          "@C", Cliente)
            ' This layout has no RODAPE section, so the file holds only the totalled line. Worked:
            ' 2,00 + 1,00 = 3,00, zero-filled to eight as 00003,00, with no line break after it.
            File.WriteAllLines(sIni, {"[" & Cliente & "-SAIDA-CORPO]", "01=VALOR DO DESCONTO|TAMANHO=8|INICIO=0|ZEROS=SIM|TOTALIZA=S|",
                                      "CAMINHO=" & sArquivo & "|"})
            Try
                Passos.Executar(Sub() bGerou = Publicas.GeraTxtLayout(Cliente, "DATA", New DataGridView))
            Finally
                File.Delete(sIni)
            End Try
            Assert.True(bGerou)
            Assert.Equal("00003,00", File.ReadAllText(sArquivo))
        End Sub

        <Fact>
        Public Sub AnaliticoDeQuitacoesListaCadaItemUmaVezComDoisPagamentosAPrazo()
            ' Sale 000012, settled by title 901, paid half on credit (4) and half on current account (9).
            oLoja.Executa("DELETE FROM TB_TITULO_VENDA WHERE COD_CLIENTE = @C DELETE FROM TB_ITENS_MOVIMENTACAO WHERE NRO_MOVIMENTACAO = '000012' " &
                          "INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, VLR_VENDA) VALUES ('000012', '20240415 10:00:00', '0001', 'Q', 30) " &
                          "INSERT INTO TB_DADOS_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, FLG_DADOS_VENDAS, COD_CLIENTE, COD_CONSUMIDOR) VALUES ('000012', '20240415 10:00:00', '0001', 'Q', 'I', @C, '1') " &
                          "INSERT INTO TB_PAGAMENTOS (NRO_PAGAMENTO, COD_LOJA, DTA_HRA_MOVIMENTACAO, IDE_SEQFIS, COD_MEIO_PAGAMENTO, VLR_PAGAMENTO, COD_CLIENTE, COD_CONSUMIDOR) VALUES ('000012', '0001', '20240415 10:00:00', 1, 4, 15, @C, '1') " &
                          "INSERT INTO TB_PAGAMENTOS (NRO_PAGAMENTO, COD_LOJA, DTA_HRA_MOVIMENTACAO, IDE_SEQFIS, COD_MEIO_PAGAMENTO, VLR_PAGAMENTO, COD_CLIENTE, COD_CONSUMIDOR) VALUES ('000012', '0001', '20240415 10:00:00', 2, 9, 15, @C, '1') " &
                          "INSERT INTO TB_ITENS_MOVIMENTACAO (FLG_MOVIMENTACAO, NRO_MOVIMENTACAO, DTA_MOVIMENTACAO, COD_LOJA, IDE_SEQFIS, COD_PRODUTO, DSC_PRODUTO, QTD_PEDIDO, VLR_ITEM, STS_ITEM_MOVIMENTACAO) " &
                          "VALUES ('V', '000012', '20240415 10:00:00', '0001', 1, '1', 'SABONETE', 1, 30, 'Q') " &
                          "INSERT INTO TB_TITULO_FINANCEIRO (NRO_TITULO_FINANCEIRO, DTA_TITULO_FINANCEIRO, COD_RELACIONADO, VLR_TITULO, STS_TITULO_FINANCEIRO, FLG_TITULO_FINANCEIRO, COD_LOJA, NRO_PARCELA_ATUAL) " &
                          "VALUES ('901', '20240420', @C, 30, 'Q', 'C', '0001', 1) " &
                          "INSERT INTO TB_TITULO_VENDA (NRO_TITULO, DTA_GERACAO_TITULO, COD_CLIENTE, COD_CONSUMIDOR, NRO_VENDA, DTA_HRA_VENDA, COD_LOJA) VALUES ('901', '20240420', @C, '1', '000012', '20240415 10:00:00', '0001')",
                          "@C", Cliente)
            ' Sale 000012 has two instalment payments, so a join on payments could repeat its
            ' item. SABONETE must appear on exactly one line of PRA106.
            Assert.Equal(1, Relatorio("PRA106", 7).Count(Function(s) s.Contains("SABONETE")))
        End Sub

        <Fact>
        Public Sub ComprasDoClienteSomamOAcrescimoAoTotalGeral()
            ' Without grace days set there is no surcharge, and the report still comes out.
            Dim lsLinhas As String() = ComprasDoCliente(DBNull.Value)
            ' A NULL grace period gives no surcharge. Worked: 25,00 − 5,00 = 20,00, right-aligned
            ' to ten after 67 spaces.
            Assert.Equal("Total Geral: " & Space(67) & "20,00".PadLeft(10), lsLinhas.Last(Function(s) s.StartsWith("Total Geral:")))
            ' The return counts against the customer in every column, as in the subtotal.
            Assert.EndsWith("-5,00".PadLeft(9) & "0,00".PadLeft(7) & "-5,00".PadLeft(10) & "-5,00".PadLeft(10), lsLinhas.Single(Function(s) s.Contains("000011")))
            ' 0,1% a day up to the billing date (29/04): 19 days on 25,00 and 17 on 5,00 add 0,56.
            lsLinhas = ComprasDoCliente(0)
            ' Worked: 25,00 × 0,1% × 19 = 0,475 and 5,00 × 0,1% × 17 = 0,085. That sums to 0,56,
            ' giving 20,00 + 0,56 = 20,56.
            Assert.Equal("Total Geral: " & Space(67) & "20,56".PadLeft(10), lsLinhas.Last(Function(s) s.StartsWith("Total Geral:")))
        End Sub

        ''' <summary>PRA101, the customer's purchases, as the customer screen asks for it, at 0,1% a day.</summary>
        Private Function ComprasDoCliente(ByVal oCarencia As Object) As String()
            ' Bound to DBNull.Value, @D stores NULL grace days; bound to 0 it stores zero days.
            oLoja.Executa("UPDATE TB_CLIENTE SET JUROS_DIA = 0.1, DIAS_CARENCIA = @D WHERE COD_CLIENTE = @C", "@D", oCarencia, "@C", Cliente)
            ' PRA101 is marked at slot 0.
            Return Relatorio("PRA101", 0)
        End Function

        ''' <summary>
        ''' The report sCodigo, marked at iPosicao of the list, as the customer screen asks for it for this customer;
        ''' its lines.
        ''' </summary>
        Private Function Relatorio(ByVal sCodigo As String, ByVal iPosicao As Integer) As String()
            ' The customer row is read again here, so the report sees changes a fact made to
            ' TB_CLIENTE, such as JUROS_DIA.
            publica.oCliDataRow = oLoja.Ler("SELECT * FROM TB_CLIENTE WHERE COD_CLIENTE = @C", "@C", Cliente).Rows(0)
            ' Dependent and period are cleared so none is carried over from an earlier fact, and
            ' the report covers the whole customer.
            publica.oDepDataRow = Nothing
            publica.oDepDepDataRow = Nothing
            publica.dateDe = Nothing
            publica.dateAte = Nothing
            For i As Integer = 0 To Publicas.ttRelatorio.Length - 1
                ' Every other slot gets code L1 unmarked, so only the slot at iPosicao is marked
                ' for generation.
                Publicas.ttRelatorio(i) = New Publicas.tRelatorio With {.sCodigo = If(i = iPosicao, sCodigo, "L1"), .bMarcado = (i = iPosicao)}
            Next
            Dim sTexto As String = Nothing
            ' The step matches FormRelatorio by its name, copies the text, closes the form and
            ' returns True. For any other window it returns False, so the step waits for the
            ' report.
            Passos.Executar(Sub() Publicas.GeraTxtRelatorio("V1", New DataGridView, Nothing),
                            Function(f)
                                If f.Name <> "FormRelatorio" Then Return False
                                sTexto = Passos.Controle(Of TextBox)(f, "RelatorioTextBox").Text
                                f.Close()
                                Return True
                            End Function)
            ' The identified customer is shared by every screen: the next test starts without one.
            publica.oCliDataRow = Nothing
            ' The report file goes beside the program, as every report does.
            File.Delete(Path.Combine(Application.StartupPath, sCodigo & "V1.TXT"))
            ' If FormRelatorio never appeared, sTexto is still Nothing and this line throws.
            ' Otherwise the report is split on CRLF into its lines.
            Return sTexto.Split({vbCrLf}, StringSplitOptions.None)
        End Function

    End Class

End Namespace
