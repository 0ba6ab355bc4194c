' Runs the store's database jobs against the test server the class fixture provides, each test
' from a fresh start. The constructor structures the database, makes a temporary folder the
' current directory, writes Dados.cfg and online.ini into it and resets the TB_EMPRESAS rows of
' stores 0001 and 0002. Tests that need the program's own connection call Conectar, which fills
' shared state (sCodLoja, drEmpresa, GenericCommand.GenericConnection). Dispose clears that state
' and restores the directory, so no test sees another's. Executa and Ler open separate short-lived
' connections to seed rows and check results, and dialogs are answered through Tela.Durante.
Imports System.IO
Imports System.Windows.Forms
Imports Almevik
Imports Auxiliares.Publicas
Imports Conexao
Imports Xunit

Namespace P003

    ''' <summary>
    ''' The part's database jobs as a store runs them: connecting from the store's Dados.cfg
    ''' (VerDadosInicial), the settings table (Configuracao), the store picker, the entry cost, the
    ''' daily closing and the licence expiry, against the SQL Server stand-in started for the run.
    ''' Each test works in a folder of its own holding the store's settings files.
    ''' </summary>
    Public Class LojaTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        ''' <summary>
        ''' One fixture instance serves every test in the class, so rows left by one test persist;
        ''' each test deletes or guards its own seed rows for that reason.
        ''' </summary>
        Private ReadOnly oBanco As P021Banco.StandIn
        Private ReadOnly sPasta As String
        ''' <summary>
        ''' Captured before the constructor changes the current directory, so Dispose can put it
        ''' back.
        ''' </summary>
        Private ReadOnly sAnterior As String = Environment.CurrentDirectory
        Private ReadOnly oSql As New ADOSeven.GenericSql
        ''' <summary>
        ''' The billing day each test starts from; the closing test expects it moved one day on, and
        ''' the cash report file name Caixa20240429 follows from it.
        ''' </summary>
        Private ReadOnly dtFaturamento As Date = New Date(2024, 4, 29)

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oBanco = oFixture
            ' Cleared so the store row a test checks comes from its own Conectar call, not from
            ' the previous test's.
            drEmpresa = Nothing
            Assert.True(oBanco.Estruturar())
            ' The "N" format gives 32 hex digits with no dashes, so each test gets a folder no
            ' other run shares.
            sPasta = Path.Combine(Path.GetTempPath(), "loja_" & Guid.NewGuid.ToString("N"))
            Directory.CreateDirectory(sPasta)
            ' The program finds Dados.cfg and online.ini, and writes its Fechamento reports, in
            ' the current directory; deleting sPasta\Dados.cfg is how two tests take the database
            ' away.
            Environment.CurrentDirectory = sPasta
            ' Local and online databases are the same, as in a single store.
            Dim sDados As String = Path.Combine(sPasta, "Dados.cfg")
            For Each sSecao As String In {"IXROVEL", "Online"}
                ' Both sections get the same keys, so local and online point at one server; IP
                ' carries the SQL Server "host,port" form, and every value goes through
                ' objAUX.Cript before it is written.
                For Each aChave As String() In {({"IP", "127.0.0.1," & oBanco.Porta}), ({"Porta", CStr(oBanco.Porta)}), ({"User", "sa"}), ({"Senha", "senha"}), ({"Banco", P021Banco.StandIn.Loja})}
                    objINI.VarIni(sSecao, aChave(0), objAUX.Cript(aChave(1), "X"c), sDados, "W")
                Next
            Next
            ' The store code that VerDadosInicial reads into sCodLoja; DadosDaLojaLidosNaConexao
            ' empties sCodLoja first and expects "0001" from here.
            objINI.VarIni("Contrato", "Loja", "0001", sDados, "W")
            objINI.VarIni("PING", "Verifica", "N", Path.Combine(sPasta, "online.ini"), "W")
            objINI.VarIni("CONTRATO", "IP", "127.0.0.1", Path.Combine(sPasta, "online.ini"), "W")
            ProPublicas.sUser = "ADMIN"
            ' The inserts only run when the row is missing, since the database outlives the test.
            ' The UPDATE has no WHERE, so both stores are reset: no previous billing day, no
            ' closing flag, 3 quantity decimals, and 30 licence days counted from now, which keeps
            ' the licence in force until a test ages DTA_SENHA.
            Executa("IF NOT EXISTS (SELECT COD_LOJA FROM TB_EMPRESAS WHERE COD_LOJA = '0001') " &
                    "INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, UF) VALUES ('0001', 'CENTRO', 'M', 'SP') " &
                    "IF NOT EXISTS (SELECT COD_LOJA FROM TB_EMPRESAS WHERE COD_LOJA = '0002') " &
                    "INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, UF) VALUES ('0002', 'BAIRRO', 'F', 'SP') " &
                    "UPDATE TB_EMPRESAS SET DTA_FATURAMENTO = @DATA, DTA_FATURAMENTO_ANTERIOR = NULL, FLG_FECHAMENTO = NULL, " &
                    "IDE_CASAS_QUANTIDADE = 3, IDE_CASAS_VALOR = 2, QTD_DIAS = 30, DTA_SENHA = GETDATE()", "@DATA", dtFaturamento)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Only a test that ran Conectar leaves a SqlConnection there; others skip the
            ' disconnect.
            If TypeOf GenericCommand.GenericConnection Is Data.SqlClient.SqlConnection Then oSql.GenericDisconnect(GenericCommand.GenericConnection)
            drEmpresa = Nothing
            ' Shared with the program, so it is emptied to keep the next test from inheriting a
            ' store code.
            ProPublicas.sCodLoja = String.Empty
            Environment.CurrentDirectory = sAnterior
            ' An IOException from the delete is swallowed, so cleanup never fails a test; the
            ' folder then stays in the temp path.
            Try
                Directory.Delete(sPasta, True)
            Catch ex As IOException
            End Try
        End Sub

        Private Sub Executa(ByVal sTexto As String, ParamArray aParametros() As Object)
            ' A connection of its own, disposed after the statement, so seeding never touches the
            ' program's shared connection.
            Using oCn = oBanco.Conectar(P021Banco.StandIn.Loja)
                Dim oCmd As New GenericCommand(sTexto, oCn)
                For i As Integer = 0 To aParametros.Length - 1 Step 2
                    oCmd.Parameters.AddWithValue(CStr(aParametros(i)), aParametros(i + 1))
                Next
                oSql.GenericExecSqlNonQuery(oCmd, False, False, True, False)
            End Using
        End Sub

        ''' <summary>
        ''' Reads into a fresh table on its own connection, so results are checked as stored,
        ''' independently of the program's cached rows.
        ''' </summary>
        Private Function Ler(ByVal sTexto As String) As DataTable
            Dim dt As New DataTable
            Using oCn = oBanco.Conectar(P021Banco.StandIn.Loja)
                oSql.GenericReadSql(dt, New GenericCommand(sTexto, oCn), "Tabela")
            End Using
            Return dt
        End Function

        ''' <summary>The program's start: the shared connection opened from Dados.cfg, with the store row read.</summary>
        Private Sub Conectar()
            Dim oServer As New Util.Server
            ' On success the tests find sCodLoja set, drEmpresa holding the store's TB_EMPRESAS
            ' row and the shared connection open.
            Assert.True(ProPublicas.VerDadosInicial(Nothing, oServer, GenericCommand.GenericConnection, False, False, ProPublicas.sCodLoja, True))
        End Sub

        <Fact>
        Public Sub DadosDaLojaLidosNaConexao()
            ' Emptied so the "0001" asserted below can only come from the Contrato key in
            ' Dados.cfg.
            ProPublicas.sCodLoja = String.Empty
            Conectar()
            Assert.Equal("0001", ProPublicas.sCodLoja)
            Assert.Equal("CENTRO", drEmpresa("DSC_LOJA").ToString)
            Assert.Equal(dtFaturamento, CDate(drEmpresa("DTA_FATURAMENTO")))
            ' IDE_CASAS_QUANTIDADE = 3 from the constructor's reset.
            Assert.Equal(3, ProPublicas.iCasasQtd)
            Assert.Equal(ConnectionState.Open, CType(GenericCommand.GenericConnection, Data.SqlClient.SqlConnection).State)
        End Sub

        <Fact>
        Public Sub ConexaoSemBancoConfiguradoNaoAbre()
            ' Without the file there is no server to reach, and VerDadosInicial returns False
            ' instead of throwing.
            File.Delete(Path.Combine(sPasta, "Dados.cfg"))
            Dim oServer As New Util.Server
            Assert.False(ProPublicas.VerDadosInicial(Nothing, oServer, GenericCommand.GenericConnection, False, False, ProPublicas.sCodLoja, True))
        End Sub

        <Fact>
        Public Sub ConfiguracaoGravadaEVoltaNaLeitura()
            Dim sValor As String = "S"
            ' Written with upper-case section and key and terminal "01", then read back with mixed
            ' case and no terminal; getting "S" shows that for Apotheke neither case nor terminal
            ' splits the value.
            ProPublicas.Configuracao(Nothing, "FECHAMENTO", "AUTOMATICO", sValor, ProPublicas.ConfiguracaoEnum.Apotheke, "01", "0001", Auxiliares.Auxiliar.TipoConexao.Local, "W")
            Dim sLido As String = "N"
            ProPublicas.Configuracao(Nothing, "Fechamento", "Automatico", sLido, ProPublicas.ConfiguracaoEnum.Apotheke, String.Empty, "0001", Auxiliares.Auxiliar.TipoConexao.Local, "R")
            Assert.Equal("S", sLido)
            ' Another store has its own value, and a missing one keeps the default.
            Dim sOutra As String = "N"
            ' Store 0002 has no row, so the value passed in is left as it was.
            ProPublicas.Configuracao(Nothing, "FECHAMENTO", "AUTOMATICO", sOutra, ProPublicas.ConfiguracaoEnum.Apotheke, String.Empty, "0002", Auxiliares.Auxiliar.TipoConexao.Local, "R")
            Assert.Equal("N", sOutra)
        End Sub

        <Fact>
        Public Sub ConfiguracaoLeEGravaORestoDaSecao()
            ' "RW" stores the default when the key is missing and gives back what is stored when it is there.
            Dim sValor As String = "10"
            ' The first "RW" stores "10". The second passes "99" and gets "10" back, because the
            ' key now exists.
            ProPublicas.Configuracao(Nothing, "Email", "Validade da Proposta", sValor, ProPublicas.ConfiguracaoEnum.Apotheke, String.Empty, "0001", Auxiliares.Auxiliar.TipoConexao.Local, "RW")
            sValor = "99"
            ProPublicas.Configuracao(Nothing, "Email", "Validade da Proposta", sValor, ProPublicas.ConfiguracaoEnum.Apotheke, String.Empty, "0001", Auxiliares.Auxiliar.TipoConexao.Local, "RW")
            Assert.Equal("10", sValor)
            ' Per terminal only for the SeteShop type.
            Dim sTerminal As String = "BALCAO"
            ' Written for terminal "02" and read for "03": the empty result shows SeteShop values
            ' are kept per terminal.
            ProPublicas.Configuracao(Nothing, "CODIGO DE BARRA", "TIPO DE BARRA", sTerminal, ProPublicas.ConfiguracaoEnum.SeteShop, "02", "0001", Auxiliares.Auxiliar.TipoConexao.Local, "W")
            Dim sOutro As String = String.Empty
            ProPublicas.Configuracao(Nothing, "CODIGO DE BARRA", "TIPO DE BARRA", sOutro, ProPublicas.ConfiguracaoEnum.SeteShop, "03", "0001", Auxiliares.Auxiliar.TipoConexao.Local, "R")
            Assert.Equal(String.Empty, sOutro)
            ' The key is looked up in upper case although it was given mixed case, so the stored
            ' key is upper-cased.
            Dim dt As DataTable = ProPublicas.ConfiguracaoSecao(Nothing, "Email", ProPublicas.ConfiguracaoEnum.Apotheke, String.Empty, "0001", Auxiliares.Auxiliar.TipoConexao.Local)
            Assert.Equal("10", dt.Select("DSC_CHAVE = 'VALIDADE DA PROPOSTA'")(0)("DSC_VALOR").ToString)
            Dim dtSecao As DataTable = Nothing
            ' Fills dtSecao by reference with the same section content that ConfiguracaoSecao
            ' returns.
            ProPublicas.LerSecao(Nothing, "Email", dtSecao, ProPublicas.ConfiguracaoEnum.Apotheke, String.Empty, "0001", Auxiliares.Auxiliar.TipoConexao.Local)
            Assert.Equal("10", dtSecao.Select("DSC_CHAVE = 'VALIDADE DA PROPOSTA'")(0)("DSC_VALOR").ToString)
        End Sub

        <Fact>
        Public Sub ConfiguracaoSemBancoFalhaComOTipoDaConexao()
            ' With no Dados.cfg the read throws, and the message names the connection type, hence
            ' "Local.".
            File.Delete(Path.Combine(sPasta, "Dados.cfg"))
            Dim sValor As String = String.Empty
            Dim ex = Assert.ThrowsAny(Of Exception)(Sub() ProPublicas.Configuracao(Nothing, "CUSTO", "Custo Ponderado", sValor, ProPublicas.ConfiguracaoEnum.Apotheke, String.Empty, "0001", Auxiliares.Auxiliar.TipoConexao.Local, "R"))
            Assert.Contains("Local.", ex.Message)
        End Sub

        ''' <summary>40 units at 1.00 in stock, 5 boxes of 12 coming in at 24.00 a box.</summary>
        <Theory>
        <InlineData("N", 1.6)>
        <InlineData("S", 1.75)>
        Public Sub CustoMedioDaEntradaSegueOCustoPonderado(ByVal sPonderado As String, ByVal dCusto As Decimal)
            ' The program's connection is opened before the cost is computed.
            Conectar()
            ' The "N" case matches the weighted mean: 40 × 1.00 plus 60 units at 24/12 = 2.00
            ' gives 160 over 100 units, 1.60.
            ProPublicas.Configuracao(Nothing, "CUSTO", "Custo Ponderado", sPonderado, ProPublicas.ConfiguracaoEnum.Apotheke, String.Empty, "0001", Auxiliares.Auxiliar.TipoConexao.Local, "W")
            Dim sErro As String = Nothing
            ' Any form that opens during PMU has its caption stored and is closed, so the Null
            ' check below requires that no message box appeared.
            Dim dPmu As Decimal = Tela.Durante(Function() CalcImposto.PMU(Nothing, 24D, 5D, 12D, "1102", 0D, 0D, 0D, "7891", "0001", 40D, 12D, 12D, 0D, Auxiliares.Auxiliar.TipoConexao.Local),
                                               Sub(f)
                                                   sErro = f.Text
                                                   f.Close()
                                               End Sub)
            Assert.Null(sErro)
            Assert.Equal(dCusto, dPmu)
        End Sub

        ''' <summary>
        ''' The surcharge dialogs: 150% refused with F9, then the dialog left without confirming (Alt+F4); the caller
        ''' reads back the surcharge it had set, not the refused one.
        ''' </summary>
        <Theory>
        <InlineData(GetType(FormAcrescimo))>
        <InlineData(GetType(FormAcrescimoBKP))>
        Public Sub AcrescimoRecusadoNaoVoltaAoFechar(ByVal tTela As Type)
            Conectar()
            ' Built from the type so one test covers both forms; being As Object, the field
            ' accesses below are late-bound.
            Dim oForm As Object = Activator.CreateInstance(tTela)
            ' The surcharge the caller had set, and the one expected back after the refusal.
            oForm._dAcrescimo = 5D
            oForm._bAutori = True
            Dim sErro As String = Nothing
            Tela.Durante(Function() oForm.ShowDialog(),
                         Sub(f)
                             ' A second dialog, such as a message raised by the refusal, records
                             ' its caption and fails the Null check.
                             If f IsNot oForm Then sErro = f.Text
                             If f Is oForm Then
                                 ' Typed with a decimal comma, as the form parses it.
                                 Tela.Controle(Of TextBox)(f, "AcrescimoTextBox").Text = "150,00"
                                 Tela.Tecla(f, Keys.F9)
                             End If
                             ' Every form is closed without confirming, oForm included, which
                             ' leaves the dialog as Alt+F4 would.
                             f.Close()
                         End Sub)
            Assert.Null(sErro)
            Assert.Equal(5D, CDec(oForm._dAcrescimo))
        End Sub

        ''' <summary>Two and a half units received on a new lot, as the receiving screens record it: the lot and its entry keep the fraction.</summary>
        <Fact>
        Public Sub LoteRecebidoGuardaAQuantidadeFracionada()
            ' Clears earlier runs' lot and stock rows for LOT1, then gives it a stock row at zero.
            Executa("DELETE FROM TB_LOTE WHERE COD_PRODUTO = 'LOT1' DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = 'LOT1' " &
                    "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, STATUS_PRODUTO, QTA_ESTOQUE) VALUES ('LOT1', '0001', 'A', 0)")
            ' InsertLote returns the SQL text, which Executa runs; the quantity is 2.5.
            Executa(StringConexao.InsertLote("L1", "LOT1", "A", 2.5D, New Date(2030, 12, 31), Nothing, "0001", "77", "20240429", "1", False))
            Dim drLote As DataRow = Ler("SELECT QTA_LOTE, QTA_ENTRADA FROM TB_LOTE WHERE COD_PRODUTO = 'LOT1'").Rows(0)
            Assert.Equal({2.5D, 2.5D}, {CDec(drLote("QTA_LOTE")), CDec(drLote("QTA_ENTRADA"))})
        End Sub

        ''' <summary>A selection by expiry month (saved as yyyyMM) lists the store's products with a lot expiring in that month, and no other.</summary>
        <Fact>
        Public Sub SelecaoPorVencimentoTrazOsLotesDoMes()
            Const sApaga As String = "DELETE FROM TB_LOTE WHERE COD_PRODUTO IN ('VEN1', 'VEN2') DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO IN ('VEN1', 'VEN2') " &
                                     "DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO IN ('VEN1', 'VEN2') "
            ' VEN1 has an April lot in store 0001. VEN2 has a May lot there and an April lot only
            ' in store 0002, so a store-0001 selection for "202404" must exclude it on both
            ' counts.
            Executa(sApaga & "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO) VALUES ('VEN1', 'VENCE EM ABRIL') " &
                    "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO) VALUES ('VEN2', 'VENCE EM MAIO') " &
                    "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, STATUS_PRODUTO) SELECT COD_PRODUTO, '0001', 'A' FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO IN ('VEN1', 'VEN2') " &
                    "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, STATUS_PRODUTO) VALUES ('VEN2', '0002', 'A') " &
                    "INSERT INTO TB_LOTE (COD_LOJA, COD_PRODUTO, NRO_LOTE, QTA_LOTE, STATUS_LOTE, NRO_MOVIMENTACAO, DTA_MOVIMENTACAO, DTA_VENCIMENTO) VALUES ('0001', 'VEN1', 'A1', 5, 'A', '1', '20240301', '20240415') " &
                    "INSERT INTO TB_LOTE (COD_LOJA, COD_PRODUTO, NRO_LOTE, QTA_LOTE, STATUS_LOTE, NRO_MOVIMENTACAO, DTA_MOVIMENTACAO, DTA_VENCIMENTO) VALUES ('0001', 'VEN2', 'M1', 5, 'A', '1', '20240301', '20240510') " &
                    "INSERT INTO TB_LOTE (COD_LOJA, COD_PRODUTO, NRO_LOTE, QTA_LOTE, STATUS_LOTE, NRO_MOVIMENTACAO, DTA_MOVIMENTACAO, DTA_VENCIMENTO) VALUES ('0002', 'VEN2', 'A2', 5, 'A', '1', '20240301', '20240420')")
            Try
                Using oCn = oBanco.Conectar(P021Banco.StandIn.Loja)
                    ' The command has empty text and only carries the connection PsqProduto works
                    ' on; codes are trimmed so padding does not affect the comparison.
                    Dim dt = ProPublicas.PsqProduto(New ProPublicas.PadraoSelecao With {.sVencimento = "202404"}, New GenericCommand(String.Empty, oCn), "0001")
                    Assert.Equal({"VEN1"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r("COD_PRODUTO").ToString.Trim).ToArray)
                End Using
            Finally
                ' In Finally, so the seeded products are removed even when the assertion fails.
                Executa(sApaga)
            End Try
        End Sub

        ''' <summary>
        ''' The user ticks stores through the display: Space on CENTRO's name, then clicks on BAIRRO's box and on
        ''' CENTRO's; each box shows the mark it was given (True or False, as the grid draws it), no name is typed
        ''' over, and F12 hands the ticked store to the caller.
        ''' </summary>
        <Fact>
        Public Sub SeletorDeLojasDevolveAMarcada()
            Conectar()
            Dim oForm As New FormLoja With {.bUnico = True}
            Dim lPassos As New List(Of Object())
            Tela.Durante(Function() oForm.ShowDialog(),
                         Sub(f)
                             Dim oGrade = Tela.Controle(Of DataGridView)(f, "LojasDataGridView")
                             ' Finds a grid row by its trimmed cod_loja, so each step addresses a
                             ' store rather than a row position.
                             Dim Linha = Function(sLoja As String) oGrade.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells("cod_loja").Value.ToString.Trim = sLoja)
                             ' Clicks inside the cell's displayed rectangle, the way a user's
                             ' mouse would reach it.
                             Dim Clica = Sub(sLoja As String, sColuna As String) Teclado.Clica(oGrade, oGrade.GetCellDisplayRectangle(oGrade.Columns(sColuna).Index, Linha(sLoja).Index, False))
                             ' Records, after each step, BAIRRO's box, CENTRO's box and CENTRO's
                             ' name, in that order.
                             Dim Anota = Sub() lPassos.Add({Linha("0002").Cells("check").Value, Linha("0001").Cells("check").Value, Linha("0001").Cells("dsc_loja").Value})
                             Clica("0001", "dsc_loja")
                             Teclado.Tecla(f, "space")
                             Anota()
                             Clica("0002", "check")
                             Anota()
                             Clica("0001", "check")
                             Anota()
                             Tela.Tecla(f, Keys.F12)
                         End Sub)
            ' Space on the name ticks CENTRO, leaving BAIRRO's box Nothing. BAIRRO's click sets it
            ' True, and CENTRO's click clears CENTRO to False, so only BAIRRO is ticked at F12.
            ' The name never changes.
            Assert.Equal({New Object() {Nothing, True, "CENTRO"}, New Object() {True, True, "CENTRO"}, New Object() {True, False, "CENTRO"}}, lPassos)
            Assert.False(oForm.bSair)
            ' The ticked store comes back alone, with its name at the same index in arrDscLojas.
            Assert.Equal({"0002"}, oForm.arrCodLojas.Cast(Of String).ToArray)
            Assert.Equal("BAIRRO", oForm.arrDscLojas(0))
        End Sub

        <Fact>
        Public Sub FechamentoFechaOsCaixasEPassaOFaturamento()
            ' Empties the register table, then adds users LOJA and 01 only when they are missing.
            Executa("DELETE FROM TB_DADOS_CAIXA " &
                    "IF NOT EXISTS (SELECT COD_USUARIO_SISTEMA FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA = 'LOJA') " &
                    "INSERT INTO TB_USUARIO_SISTEMA (COD_USUARIO_SISTEMA, DSC_USUARIO_SISTEMA, ST_REG) VALUES ('LOJA', 'LOJA', 'A') " &
                    "IF NOT EXISTS (SELECT COD_USUARIO_SISTEMA FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA = '01') " &
                    "INSERT INTO TB_USUARIO_SISTEMA (COD_USUARIO_SISTEMA, DSC_USUARIO_SISTEMA, ST_REG) VALUES ('01', 'CAIXA UM', 'A')")
            Executa(CommandFechamentoDiario.InsertCaixa("0001", "01"))
            ' Register 01 opens with 100 in cash sales, 50 in cheques and 20 taken out in cash,
            ' the latter also logged as one SANGRIA movement on the billing day.
            Executa("UPDATE TB_DADOS_CAIXA SET STS_CAIXA = 'A', VLR_DINHEIRO_VENDAS = 100, VLR_CHEQUE_VENDAS = 50, VLR_DINHEIRO_SAIDA = 20 " &
                    "DELETE FROM TB_CAIXA " &
                    "INSERT INTO TB_CAIXA (COD_LOJA, DTA_HRA_VENDA, DTA_HRA_MOVCAIXA, COD_CAIXA, DSC_MOVCAIXA, TIPO_MOVCAIXA, VLR_MOVCAIXA, COD_MEIO_PAGAMENTO) " &
                    "VALUES ('0001', '20240429 10:00:00', '20240429 10:00:00', '01', 'SANGRIA', 'S', 20, 1)")
            Conectar()
            Dim oForm As New FormFechamentoDiario With {.bAutomatico = True}
            ' The stand-in makes no database backups; the closing goes on without one, as asked.
            Tela.Durante(Function() oForm.ShowDialog(), AddressOf Continuar)
            ' The closing ran to its end.
            Assert.True(oForm.bFezFechamento)

            Dim drLoja As DataRow = Ler("SELECT DTA_FATURAMENTO, DTA_FATURAMENTO_ANTERIOR, ISNULL(FLG_FECHAMENTO, '') AS FLG FROM TB_EMPRESAS WHERE COD_LOJA = '0001'").Rows(0)
            ' The billing day moves one day on, the old day becomes the previous one, and the
            ' closing flag is left empty.
            Assert.Equal(dtFaturamento.AddDays(1), CDate(drLoja("DTA_FATURAMENTO")))
            Assert.Equal(dtFaturamento, CDate(drLoja("DTA_FATURAMENTO_ANTERIOR")))
            Assert.Equal(String.Empty, drLoja("FLG").ToString)
            ' The shared store row is refreshed too, not only the table.
            Assert.Equal(dtFaturamento.AddDays(1), CDate(drEmpresa("DTA_FATURAMENTO")))
            Dim dtCaixas As DataTable = Ler("SELECT COD_USUARIO_SISTEMA, STS_CAIXA, VLR_DINHEIRO_VENDAS, VLR_DINHEIRO_ENTRADA, VLR_CHEQUE_ENTRADA, VLR_SALDO FROM TB_DADOS_CAIXA WHERE COD_LOJA = '0001'")
            Dim drCaixa As DataRow = dtCaixas.Select("COD_USUARIO_SISTEMA = '01'")(0)
            ' Register 01 is closed ("F") and its cash sales zeroed.
            Assert.Equal("F", drCaixa("STS_CAIXA").ToString)
            Assert.Equal(0D, CDec(drCaixa("VLR_DINHEIRO_VENDAS")))
            Dim drCofre As DataRow = dtCaixas.Select("COD_USUARIO_SISTEMA = 'LOJA'")(0)
            ' LOJA receives the register's money: 100 cash less 20 out gives 80, plus 50 in
            ' cheques, for a balance of 130.
            Assert.Equal(80D, CDec(drCofre("VLR_DINHEIRO_ENTRADA")))
            Assert.Equal(50D, CDec(drCofre("VLR_CHEQUE_ENTRADA")))
            Assert.Equal(130D, CDec(drCofre("VLR_SALDO")))
            ' The day's cash report lists the register's movements.
            Dim sRelatorio As String = File.ReadAllText(Path.Combine(sPasta, "Fechamento", "Caixa20240429.html"))
            Assert.Contains("SANGRIA", sRelatorio)
            Assert.Contains("29/04/2024", sRelatorio)
            ' "SubTotal" followed by exactly 48 spaces, so the report's column layout is checked
            ' as well as its content.
            Assert.Contains("SubTotal" & Space(48), sRelatorio)
        End Sub

        <Fact>
        Public Sub FechamentoEmOutraMaquinaNaoDeixaFecharDeNovo()
            ' A flag already set means a closing is under way elsewhere, so the form must refuse
            ' and leave both the date and the flag as they are.
            Executa("UPDATE TB_EMPRESAS SET FLG_FECHAMENTO = 'OUTRA' WHERE COD_LOJA = '0001'")
            Conectar()
            Dim oForm As New FormFechamentoDiario With {.bAutomatico = True}
            Tela.Durante(Function() oForm.ShowDialog(), AddressOf Continuar)
            Assert.False(oForm.bFezFechamento)
            Dim drLoja As DataRow = Ler("SELECT DTA_FATURAMENTO, FLG_FECHAMENTO FROM TB_EMPRESAS WHERE COD_LOJA = '0001'").Rows(0)
            Assert.Equal(dtFaturamento, CDate(drLoja("DTA_FATURAMENTO")))
            Assert.Equal("OUTRA", drLoja("FLG_FECHAMENTO").ToString)
        End Sub

        ''' <summary>
        ''' The closing frees the quotes left in use up to the billing day, with their items and prescriptions; a later
        ''' quote under the same number keeps its own.
        ''' </summary>
        <Fact>
        Public Sub FechamentoLiberaOOrcamentoEmUsoEGuardaOOutroDeMesmoNumero()
            ' Two quotes share number 5: the one dated the 28th is in use ("U"), the one dated the
            ' 30th is open ("O"), and each has one item and one prescription line.
            Executa("DELETE FROM TB_ORCAMENTOS DELETE FROM TB_ITENS_ORCAMENTO DELETE FROM TB_ITENS_RECEITA " &
                    "INSERT INTO TB_ORCAMENTOS (NRO_ORCAMENTO, DTA_ORCAMENTO, COD_LOJA, STS_ORCAMENTO) VALUES ('5', '20240428 10:00', '0001', 'U'), ('5', '20240430 09:00', '0001', 'O') " &
                    "INSERT INTO TB_ITENS_ORCAMENTO (NRO_ORCAMENTO, DTA_ORCAMENTO, COD_LOJA, COD_PRODUTO, IDE_SEQFIS) VALUES ('5', '20240428 10:00', '0001', 'A', 1), ('5', '20240430 09:00', '0001', 'B', 1) " &
                    "INSERT INTO TB_ITENS_RECEITA (NRO_ORCAMENTO, DTA_ORCAMENTO, COD_LOJA, COD_PRODUTO, DTA_RECEITA, IDE_SEQFIS) VALUES ('5', '20240428 10:00', '0001', 'A', '20240428', 1), ('5', '20240430 09:00', '0001', 'B', '20240428', 1)")
            ' The cutoff is the end of the billing day, so only the quote dated the 28th falls on
            ' or before it.
            Executa(CommandFechamentoDiario.DeletaOrcamentoUso("0001", "20240429 23:59:59"))
            ' Only the later quote is left, along with its product B rows in both item tables.
            Assert.Equal("O", Ler("SELECT STS_ORCAMENTO FROM TB_ORCAMENTOS").Rows.Cast(Of DataRow).Single()(0).ToString)
            For Each sTabela As String In {"TB_ITENS_ORCAMENTO", "TB_ITENS_RECEITA"}
                Assert.Equal("B", Ler("SELECT COD_PRODUTO FROM " & sTabela).Rows.Cast(Of DataRow).Single()(0).ToString)
            Next
        End Sub

        ''' <summary>
        ''' Answers Yes to a question and OK to a notice, so the closing carries on after the backup
        ''' the stand-in cannot make.
        ''' </summary>
        Private Shared Sub Continuar(ByVal f As Form)
            ' Prefers Yes and falls back to OK; If returns the first result that is not Nothing.
            Dim oBotao As Button = If(Tela.Botao(f, DialogResult.Yes), Tela.Botao(f, DialogResult.OK))
            ' The closing form itself is never clicked, so the answer only acknowledges the
            ' questions and notices it raises.
            If oBotao IsNot Nothing AndAlso Not TypeOf f Is FormFechamentoDiario Then oBotao.PerformClick()
        End Sub

        <Fact>
        Public Sub LicencaVencidaBloqueiaQuandoNaoRenova()
            ' 30 days granted 40 days ago leaves none, so QTD_FALTA, read on connecting, is
            ' expected at or below zero.
            Executa("UPDATE TB_EMPRESAS SET QTD_DIAS = 30, DTA_SENHA = DATEADD(DAY, -40, GETDATE()) WHERE COD_LOJA = '0001'")
            Conectar()
            Assert.True(CInt(drEmpresa("QTD_FALTA")) <= 0)
            Dim bBloqueado As Boolean = False
            Dim sPergunta As String = Nothing
            ' Only a dialog with a No button is answered, and its caption is kept; refusing to
            ' renew must leave the store blocked.
            Dim bLiberado As Boolean = Tela.Durante(Function() ProPublicas.VerificaSenha(Nothing, bBloqueado),
                                                    Sub(f)
                                                        Dim oNao As Button = Tela.Botao(f, DialogResult.No)
                                                        If oNao IsNot Nothing Then
                                                            sPergunta = f.Text
                                                            oNao.PerformClick()
                                                        End If
                                                    End Sub)
            Assert.Equal("Atenção", sPergunta)
            Assert.False(bLiberado)
            Assert.True(bBloqueado)
        End Sub

        <Fact>
        Public Sub ContratoSemServidorDeLicencaFicaBloqueado()
            ' Either outcome counts as blocked: VerificaBloqueio returning True after its notices
            ' are acknowledged, or throwing with a message that starts "Erro VerificaBloqueio".
            Conectar()
            Dim bBloqueado As Boolean
            Try
                ' The licence server isn't reached: the program reports it and counts the store blocked.
                bBloqueado = Tela.Durante(Function() ProPublicas.VerificaBloqueio(), AddressOf Continuar)
            Catch ex As Exception
                Assert.StartsWith("Erro VerificaBloqueio", ex.Message)
                bBloqueado = True
            End Try
            Assert.True(bBloqueado)
        End Sub

    End Class

End Namespace
