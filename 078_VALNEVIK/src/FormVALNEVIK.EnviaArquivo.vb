' Runs one send cycle that gathers a store's financial titles, sales with their items, payments
' and deliveries, and cash movements from the local database, then writes them to each configured
' server and to the optional integration. Settings come from web.cfg, online.ini and valnevik.ini,
' and the resume point (VDA and F6 sections) is written back after each cycle. On the first phase
' (_bDemanda false) it only checks that a sale exists on the billing date and then hands off to
' the CalcDemanda background thread. Later cycles pick a day range, either from the saved resume
' point, from an unfinished F6 range or from the dates on _frmData, and collect that range day by
' day into one list. The form-level fields _bDemanda, _f6Selected, _sFIla, _oComando,
' _oComandoGrava, _thEnviaDemanda and drEmpresa carry state between cycles and the threads that
' run them.
Imports System.Threading
Imports System.Data.SqlClient
Imports System.Text
Imports Conexao
Imports Auxiliares
Imports Almevik
Imports ImpressoraFiscal
Imports System.IO
Partial Public Class FormVALNEVIK
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every exit, including the early Exit Sub calls, passes through the Finally block. That block
    ''' either records the hand-off to the demand thread or disconnects, re-enables the timer and
    ''' clears the info line. Results leave only through GravaDados, EnviaIntegracao, occurrence
    ''' inserts and INI writes.
    ''' </summary>
    Private Sub EnviaArquivo()
        ' All working strings start empty, so empty-string tests further down mean "not read" or
        ' "not set yet".
        Dim sArquivo As New String(String.Empty), sDtVerEnvio As New String(String.Empty), sAte As New String(String.Empty), sDataIni As New String(String.Empty), sDataFim As New String(String.Empty), sAtePerdeu As New String(String.Empty)
        Dim sDataIniGrava As New String(String.Empty), sDataFimGrava As New String(String.Empty), sData As New String(String.Empty), sNroVenda As New String(String.Empty), sDataAte As New String(String.Empty), sDia As New String(String.Empty), sDtAnterior As New String(String.Empty)
        Dim sTitulo As New String(String.Empty), sDataAnt As New String(String.Empty), sPermite As New String(String.Empty), sEstoque As New String(String.Empty), sOrcamento As New String(String.Empty), sLimite As New String(String.Empty), sArquivoFila As New String(String.Empty)
        Dim sTimeOut As New String(String.Empty), sForca As New String(String.Empty), sFracionado As New String(String.Empty), sDtVerEnvioFim As New String(String.Empty), sQtdTimer As New String(String.Empty), sDataVendaAnt As New String(String.Empty), sHrVdaInt As New String(String.Empty)
        ' strEnvia is the batch sent by GravaDados: one Dados entry per title, sale or cash
        ' movement, rebuilt for each server and after each successful fractional flush.
        Dim sbTexto As New StringBuilder
        Dim strEnvia As New List(Of ClassEstrutura.Dados)
        Dim strEnvioWeb As ClassEstrutura.Dados
        Dim drVenda As New DataTable, drItemVenda As New DataTable, drAux As New DataTable, drTituloFinanceiro As New DataTable, drMovimentacao As New DataTable
        ' nLimite is the number of days to process. nPerdeu starts at -1, so the waiting message
        ' shows a count only when VerificaFila leaves it above zero.
        Dim nLimite As Integer, nPerdeu As Integer, nQtdTimer As Integer
        Dim oData As New Auxiliares.Data
        ' bDemanda is local and only marks that this call started the demand thread. Finally
        ' copies it into the _bDemanda field.
        Dim bAtiva As Boolean, bDemanda As Boolean, bApagaCaixa As Boolean
        Dim strServerLocal As Util.Server
        ' Collects every per-day start string used in the day loop, for VerificaFalEco after the
        ' loop.
        Dim drComprasAte As New List(Of String)
        Dim dra() As DataRow
        Try
            ' The timer stays off while a cycle runs so that cycles cannot overlap. Finally turns
            ' it back on, except on the demand hand-off.
            HabTimer(False)
            ' These presets are the values in place before the settings are read: batch size 100,
            ' queue order on, non-fractional sending and a timer multiplier of 5.
            nLimite = 0
            nPerdeu = -1
            sTitulo = "N"
            sPermite = "N"
            sLimite = "100"
            sArquivoFila = "S"
            sFracionado = "N"
            sQtdTimer = "5"
            ' The F6 section holds the state of an unfinished range resend: Nro (sale number),
            ' Stop (date reached), De (start) and Ate (end). A non-empty De is what later selects
            ' the "F6 not finished" branch.
            objINI.VarIni("F6", "Nro", sAte, String.Concat(CurDir, "\web.cfg"), "R")
            objINI.VarIni("F6", "Stop", sAtePerdeu, String.Concat(CurDir, "\web.cfg"), "R")
            objINI.VarIni("F6", "De", sDataIni, String.Concat(CurDir, "\web.cfg"), "R")
            objINI.VarIni("F6", "Ate", sDataFim, String.Concat(CurDir, "\web.cfg"), "R")
            ' Verifica = "S" makes the per-server loop print the bank, IP, user and web flag of
            ' each connection attempt.
            objINI.VarIni("Debug", "Verifica", sTitulo, String.Concat(CurDir, "\online.ini"), "RW")
            ' Permite = "S" lets a normal cycle go ahead when the gap to the billing date is more
            ' than 5 days, instead of stopping.
            objINI.VarIni("Debug", "Permite", sPermite, String.Concat(CurDir, "\online.ini"), "R")
            ' Envio settings: Qtd is the fractional batch size, ORDEMFILA turns the queue check on
            ' or off, Forca starts the demand phase without a sale, and Fracionado turns batch
            ' flushing on. QtdTimer multiplies the timeout to size the look-back window.
            objINI.VarIni("Envio", "Qtd", sLimite, String.Concat(CurDir, "\valnevik.ini"), "RW")
            objINI.VarIni("Envio", "ORDEMFILA", sArquivoFila, String.Concat(CurDir, "\valnevik.ini"), "R")
            objINI.VarIni("Envio", "Forca", sForca, String.Concat(CurDir, "\valnevik.ini"), "RW")
            objINI.VarIni("Envio", "Fracionado", sFracionado, String.Concat(CurDir, "\valnevik.ini"), "RW")
            objINI.VarIni("Envio", "QtdTimer", sQtdTimer, String.Concat(CurDir, "\valnevik.ini"), "RW")
            ' A non-numeric batch size is replaced by 100 and written back, so
            ' Convert.ToInt32(sLimite) in the fractional flush gets a number.
            If Not objAUX.TestNumero(sLimite) Then
                sLimite = "100"
                objINI.VarIni("Envio", "Qtd", sLimite, String.Concat(CurDir, "\valnevik.ini"), "RW")
                If objAUX.TestNumeroInt(sLimite) Then
                    sLimite = "100"
                End If
            End If
            Thread.Sleep(1000)
            GravaMsg("Conectando ao Banco", False, False)
            ' Fills _strServer, the list of target servers; Nothing there means no server is
            ' configured and ends in the message at the bottom.
            ClassFuncao.PegaDados(_strServer, _sWeb, _bFranquia)
            If Not _strServer Is Nothing Then
                _sCodLoja = ProPublicas.sCodLoja
                ' VDA/Data is the resume point saved after the last normal send. Its first eight
                ' characters are compared with DToS output, and it may carry a time part.
                ' VDA/Anterior holds the date of the cash register that was last open.
                objINI.VarIni("Vda", "Data", sData, String.Concat(CurDir, "\web.cfg"), "R")
                objINI.VarIni("Vda", "Anterior", sDataAnt, String.Concat(CurDir, "\web.cfg"), "R")
                ' Each server gets its own connection and its own batch. A connection failure
                ' leaves the loop, so later servers are skipped for this cycle.
                For Index As Integer = 0 To _strServer.Length - 1
                    Dim bBase As Boolean = False
                    ' A fresh GenericCommand per server holds the remote write connection used by
                    ' VerificaFila, GravaDados and the DeleteIxrovel cleanup.
                    _oComandoGrava = New GenericCommand
                    ' Opens the remote side (connection type 1). Only if that works is the local
                    ' side opened on _oComando (type 0), and bBase then reflects the local result.
                    ' sEstoque names the side that failed: "Local" after a remote success,
                    ' "ONLINE" otherwise.
                    bBase = ProPublicas.VerDadosInicial(Me, _strServer(Index), _oComandoGrava.Connection, True, False, ProPublicas.sCodLoja, True, False, False, CType(1, Auxiliar.TipoConexao), False)
                    If bBase Then
                        bBase = ProPublicas.VerDadosInicial(Me, strServerLocal, _oComando.Connection, False, False, ProPublicas.sCodLoja, False, False, False, CType(0, Auxiliar.TipoConexao), False)
                        sEstoque = "Local"
                    Else
                        sEstoque = "ONLINE"
                    End If
                    If sTitulo = "S" Then
                        GravaMsg(String.Concat("Banco: ", _strServer(Index).sBD, vbCrLf, " IP: ", _strServer(Index).sIP, vbCrLf, " Usuario: ", _strServer(Index).sUser, vbCrLf, " Web: ", _strServer(Index).sWeb, vbCrLf, " Conectado: ", CStr(bBase)), False, False)
                    End If
                    ' Work goes ahead only with both connections up and the store row drEmpresa
                    ' loaded. DTA_FATURAMENTO on that row is the billing date used throughout.
                    If bBase AndAlso Not drEmpresa Is Nothing Then
                        strEnvia = New List(Of ClassEstrutura.Dados)
                        ' The queue check is skipped when ORDEMFILA is "N" or while _sFIla is
                        ' still "N". _sFIla is set to "S" after the first completed send, so that
                        ' bypass happens at most once per run of the form.
                        If sArquivoFila = "N" OrElse _sFIla = "N" Then
                            bAtiva = True
                        Else
                            ' Decides whether this store may send now. It also gets nPerdeu, which
                            ' appears in the waiting message when positive.
                            bAtiva = VerificaFila(_oComandoGrava.Connection, _strServer(Index).sWeb.ToUpper, nPerdeu)
                        End If
                        If bAtiva Then
                            GravaMsg(String.Concat(vbCrLf, "Conectado", vbCrLf, "IP: ", _strServer(Index).sIP, " Banco: ", _strServer(Index).sBD), False, False)

                            GravaMsg("Verificando Caixa.", False, False)
                            ' First phase: nothing is sent yet. The cycle only looks for a sale on
                            ' the billing date and then starts the demand thread.
                            If Not _bDemanda Then
                                drVenda = New DataTable
                                ' For servers with web flag "N" the billing date is taken from the
                                ' row as is; otherwise it is formatted through DToS. Either way
                                ' its first eight characters form the 23:59:59 upper bound.
                                If _strServer(Index).sWeb = "N" Then
                                    sDtVerEnvio = drEmpresa("DTA_FATURAMENTO")
                                Else
                                    sDtVerEnvio = oData.DToS(drEmpresa("dta_faturamento"))
                                End If
                                drVenda = New DataTable
                                _oComando.CommandText = ClassCommand.ExisteVda(ProPublicas.sCodLoja, sDtVerEnvio, String.Concat(sDtVerEnvio.Substring(0, 8), " 23:59:59"))
                                ' Evaluated as (read succeeded And rows found) OrElse Forca = "S",
                                ' so the Forca setting starts the demand phase even when the read
                                ' fails or finds no sale.
                                If _adoSql.GenericReadSql(drVenda, _oComando, "Venda", Nothing, True) AndAlso drVenda.Rows.Count > 0 OrElse sForca.ToUpper = "S" Then
                                    bDemanda = True
                                    ' The periodic send timer stops, and any running demand thread
                                    ' is aborted, before a new one is created so that only one
                                    ' runs.
                                    EnvioTimer.Enabled = False
                                    If _thEnviaDemanda.IsAlive Then
                                        _thEnviaDemanda.Abort()
                                    End If
                                    Try
                                        ' Integration pre-send: purchases, then customers, then
                                        ' products, each starting from the matching valnevik.ini
                                        ' key. Exceptions are only logged so the demand thread
                                        ' still starts.
                                        If _bIntegracao Then
                                            sOrcamento = String.Empty
                                            objINI.VarIni("Integracao", "COMPRA", sOrcamento, String.Concat(CurDir, "\valnevik.ini"), "R")
                                            ' With no saved COMPRA start, purchases are taken from
                                            ' 00:00:00 of the previous billing date, or of the
                                            ' billing date minus one day when that column is null.
                                            ' The end is always 23:59:59 of the billing date, so
                                            ' billing day D gives at least D-1 00:00:00 to D
                                            ' 23:59:59.
                                            If sOrcamento = String.Empty Then
                                                If Not drEmpresa("DTA_FATURAMENTO_ANTERIOR") Is DBNull.Value Then
                                                    sOrcamento = String.Concat(_oData.DToS(drEmpresa("DTA_FATURAMENTO_ANTERIOR")), " 00:00:00")
                                                Else
                                                    sOrcamento = String.Concat(_oData.DToS(_oData.DToDT(drEmpresa("DTA_FATURAMENTO")).AddDays(-1)), " 00:00:00")
                                                End If
                                            End If
                                            EnviaIntegracao(OpeIntegracao.Compra, Nothing, sOrcamento, String.Concat(_oData.DToS(drEmpresa("DTA_FATURAMENTO")), " 23:59:59"))
                                            sOrcamento = String.Empty
                                            objINI.VarIni("Integracao", "CadCliente", sOrcamento, String.Concat(CurDir, "\valnevik.ini"), "R")
                                            EnviaIntegracao(OpeIntegracao.Cliente, Nothing, sOrcamento, String.Empty)
                                            sOrcamento = String.Empty
                                            objINI.VarIni("Integracao", "CadProduto", sOrcamento, String.Concat(CurDir, "\valnevik.ini"), "R")
                                            EnviaIntegracao(OpeIntegracao.Produto, Nothing, sOrcamento, String.Empty)
                                        End If
                                    Catch ex As Exception
                                        GravaMsg(String.Concat(ex.Message, " --> Integracao (EnvioArquivo)"), False, True)
                                    End Try
                                    ' CalcDemanda runs on a background thread, so it does not keep
                                    ' the process alive. The Exit Sub leaves bDemanda True, and
                                    ' Finally then stores _bDemanda = True without re-enabling the
                                    ' timer or disconnecting.
                                    _thEnviaDemanda = New Thread(Sub() CalcDemanda())
                                    _thEnviaDemanda.IsBackground = True
                                    _thEnviaDemanda.Start()
                                    Exit Sub
                                Else
                                    ' No sale yet on the billing date and no Forca: the cycle
                                    ' ends, and Finally disconnects and re-enables the timer so
                                    ' the check repeats.
                                    GravaMsg("Aguardando Primeira Venda!", False, False)
                                    Exit Sub
                                End If
                            End If
                            ' Choose the start date in sData and the day count nLimite. There are
                            ' three sources: the saved resume point, an F6 range left unfinished
                            ' in web.cfg, or a range just chosen on _frmData.
                            If _f6Selected = False Then
                                ' No pending F6 start, so a normal resume from VDA/Data and
                                ' VDA/Anterior.
                                If sDataIni = String.Empty Then
                                    ' Anterior is known but the resume point was lost: resend the
                                    ' whole Anterior day. The occurrence is only registered on web
                                    ' servers.
                                    If sDataAnt <> String.Empty AndAlso sData = String.Empty Then
                                        sData = sDataAnt
                                        GravaMsg(String.Concat("Reenviando Dados ", oData.SToC(sDataAnt), "." & vbCrLf), False, False)
                                        If _strServer(Index).sWeb.ToUpper = "S" Then
                                            Util.Registra_Ocor(String.Concat("Reenviando Dados ", oData.SToC(sDataAnt), "."), oData.DToS(drEmpresa("DTA_FATURAMENTO")), ProPublicas.sCodLoja, "U", ProPublicas.sCodLoja, "VALNEVIK", Nothing)
                                        End If
                                    ElseIf sData <> String.Empty AndAlso sDataAnt = String.Empty Then
                                        sDataAnt = sData.Substring(0, 8)
                                        objINI.VarIni("Vda", "Anterior", sDataAnt, String.Concat(CurDir, "\web.cfg"), "W")
                                    End If
                                    ' Nothing saved at all: start at the billing date, which makes
                                    ' nLimite 1.
                                    If sData = String.Empty Then
                                        sData = _oData.DToS(drEmpresa("DTA_FATURAMENTO"))
                                    Else
                                        If sData.Length >= 8 Then
                                            ' The saved point is stale when its date is not the
                                            ' billing date or not the Anterior date. The resume
                                            ' key is then deleted, the Anterior cash register is
                                            ' cleared through ApagaCaixa, bApagaCaixa is set and
                                            ' the whole Anterior day is resent.
                                            If sData.Substring(0, 8) <> oData.DToS(drEmpresa("DTA_FATURAMENTO")) OrElse sDataAnt <> sData.Substring(0, 8) Then
                                                objINI.DelChave("VDA", "Data", String.Concat(CurDir, "\web.cfg"))
                                                ApagaCaixa(sDataAnt)
                                                bApagaCaixa = True
                                                If sDataAnt <> sData.Substring(0, 8) OrElse sDataAnt <> oData.DToS(drEmpresa("DTA_FATURAMENTO")) Then
                                                    sData = sDataAnt
                                                    GravaMsg(String.Concat("Reenviando Dados ", oData.SToC(sDataAnt), " (Dif)." & vbCrLf), False, False)
                                                    If _strServer(Index).sWeb.ToUpper = "S" Then
                                                        Util.Registra_Ocor(String.Concat("Reenviando Dados ", oData.SToC(sDataAnt), "."), oData.DToS(drEmpresa("DTA_FATURAMENTO")), ProPublicas.sCodLoja, "U", ProPublicas.sCodLoja, "VALNEVIK", Nothing)
                                                    End If
                                                End If
                                            End If
                                        ElseIf sDataAnt.Length >= 8 Then
                                            sData = sDataAnt
                                            objINI.DelChave("VDA", "Data", String.Concat(CurDir, "\web.cfg"))
                                            ApagaCaixa(sDataAnt)
                                            bApagaCaixa = True
                                            GravaMsg(String.Concat("Reenviando Dados ", oData.SToC(sDataAnt), "." & vbCrLf), False, False)
                                            If _strServer(Index).sWeb.ToUpper = "S" Then
                                                Util.Registra_Ocor(String.Concat("Reenviando Dados ", oData.SToC(sDataAnt), "."), oData.DToS(drEmpresa("DTA_FATURAMENTO")), ProPublicas.sCodLoja, "U", ProPublicas.sCodLoja, "VALNEVIK", Nothing)
                                            End If
                                        End If
                                    End If
                                    ' Days from the start date to the billing date, counting both
                                    ' ends. A start two days before billing gives 2 + 1 = 3
                                    ' passes, and a start on the billing date gives 1.
                                    nLimite = (DateDiff(DateInterval.Day, _oData.SToD(sData), drEmpresa("DTA_FATURAMENTO")) + 1)
                                Else
                                    ' An F6 range left in web.cfg by an earlier run is resumed. It
                                    ' continues from Stop when that is set, otherwise from De, and
                                    ' runs up to Ate. Nro goes into sArquivo as the sale number to
                                    ' continue after.
                                    GravaMsg("Função F6 Não Finalizada." & vbCrLf, False, False)
                                    sData = sAtePerdeu
                                    sArquivo = sAte
                                    _f6Selected = True
                                    If sData = String.Empty Then sData = sDataIni
                                    GravaMsg(String.Concat("Função F6 de ", oData.SToC(sData), " ate ", oData.SToC(sDataFim), vbCrLf), False, False)
                                    Thread.Sleep(1000)
                                    nLimite = (DateDiff(DateInterval.Day, _oData.SToD(sData), _oData.SToD(sDataFim)) + 1)
                                End If
                            Else
                                ' An F6 range was just selected on _frmData. Its dates are saved
                                ' to the F6 section first, so an interrupted run is picked up by
                                ' the branch above on the next cycle.
                                sArquivo = String.Empty
                                sData = _frmData.sDtInicio
                                nLimite = DateDiff(DateInterval.Day, _oData.SToD(sData), _oData.SToD(_frmData.sDtFinal)) + 1
                                sDataIni = _frmData.sDtInicio
                                sDataFim = _frmData.sDtFinal
                                objINI.VarIni("F6", "De", sDataIni, String.Concat(CurDir, "\web.cfg"), "W")
                                objINI.VarIni("F6", "Ate", sDataFim, String.Concat(CurDir, "\web.cfg"), "W")
                            End If
                            ' The local connection may have closed during the checks above. It is
                            ' reopened once, and the cycle ends if that fails.
                            If _oComando.Connection.state = ConnectionState.Closed Then
                                If Not ProPublicas.VerDadosInicial(Me, strServerLocal, _oComando.Connection, False, False, ProPublicas.sCodLoja, False, False, False, CType(0, Auxiliar.TipoConexao), False) Then
                                    GravaMsg("Não Foi Possível Conectar no Banco Local", False, True)
                                    Exit Sub
                                End If
                            End If
                            ' A zero count becomes one pass. A negative count (start after end) is
                            ' left as is, so the day loop runs no passes.
                            If nLimite = 0 Then nLimite = 1
                            GravaMsg("Iniciando Envio de Venda", False, False)
                            ' Outside F6, a gap of more than 5 days is refused unless Permite =
                            ' "S". On web servers the refusal moves Anterior to the billing date
                            ' and clears that cash register, so the next cycle starts from the
                            ' billing date.
                            If nLimite > 5 AndAlso _f6Selected = False Then
                                GravaMsg("Vendas com diferença maior que 5 dias", False, True)
                                If sPermite.ToUpper <> "S" Then
                                    If _strServer(Index).sWeb.ToUpper = "S" Then
                                        Util.Registra_Ocor(String.Concat("Vendas com diferença maior que 5 dias ", oData.SToC(sDataAnt), "."), oData.DToS(drEmpresa("DTA_FATURAMENTO")), ProPublicas.sCodLoja, "U", ProPublicas.sCodLoja, "VALNEVIK", Nothing)
                                        sDataAnt = oData.DToS(drEmpresa("DTA_FATURAMENTO"))
                                        objINI.VarIni("Vda", "Anterior", sDataAnt, String.Concat(CurDir, "\web.cfg"), "W")
                                        ApagaCaixa(sDataAnt)
                                    End If
                                    ' This Exit Sub also skips the remaining servers and the F6
                                    ' cleanup after the loop.
                                    Exit Sub
                                Else
                                    Util.Registra_Ocor(String.Concat("Vendas com diferença maior que 5 dias ", oData.SToC(sDataAnt), " Com Permissão."), oData.DToS(drEmpresa("DTA_FATURAMENTO")), ProPublicas.sCodLoja, "U", ProPublicas.sCodLoja, "VALNEVIK", Nothing)
                                End If
                            End If
                            ' Timeout comes from WEB.CFG with 30 seconds as the fallback. It is
                            ' only used to size the look-back window, as a negative number of
                            ' seconds.
                            sTimeOut = "30"
                            objINI.VarIni("Geral", "Timeout", sTimeOut, String.Concat(CurDir, "\WEB.CFG"), "RW")
                            If Not objAUX.TestNumeroInt(sTimeOut) Then sTimeOut = "30"
                            ' Look-back in seconds: without PAF it is timeout × QtdTimer, so 30 ×
                            ' 5 gives -150. A non-numeric QtdTimer uses × 3, giving -90. With PAF
                            ' it is × 60, giving -1800.
                            If Not ProPublicas._bPaf Then
                                If objAUX.TestNumero(sQtdTimer) Then
                                    nQtdTimer = Convert.ToInt32(sTimeOut) * (Convert.ToInt32(sQtdTimer) * -1)
                                Else
                                    nQtdTimer = Convert.ToInt32(sTimeOut) * -3
                                End If
                            Else
                                nQtdTimer = Convert.ToInt32(sTimeOut) * -60
                            End If
                            ' Current time from Util.PegaData moved back by the window. This is
                            ' the latest resume point a normal send may save, so the next cycle
                            ' re-reads the last few minutes.
                            sDataVendaAnt = _oData.DToST(Util.PegaData().AddSeconds(nQtdTimer), False)
                            ' One pass per day. Each pass gets its own start string, sDtVerEnvio,
                            ' and appends that day's titles, sales and movements to the same
                            ' strEnvia.
                            For i As Integer = 0 To nLimite - 1
                                ' A single-day run on the billing date with a saved time restarts
                                ' a little before that time. For example, a saved 10:00:00 with a
                                ' -150 window gives 09:57:30. An earlier time returned by
                                ' VerificaVda replaces it.
                                If sData.Substring(0, 8) = oData.DToS(drEmpresa("DTA_FATURAMENTO")) AndAlso nLimite = 1 Then
                                    If _oData.SToDT(sData).Hour > 0 Then
                                        sDtVerEnvio = _oData.DToST(_oData.SToDT(sData).AddDays(i).AddSeconds(nQtdTimer), False)
                                        sHrVdaInt = VerificaVda(ProPublicas.sCodLoja, oData.DToS(drEmpresa("DTA_FATURAMENTO")), sDtVerEnvio)
                                        If sHrVdaInt <> String.Empty Then
                                            If _oData.SToDT(sHrVdaInt) < _oData.SToDT(sDtVerEnvio) Then
                                                sDtVerEnvio = sHrVdaInt
                                            End If
                                        End If
                                        sHrVdaInt = String.Empty
                                        GravaMsg("Iniciando Envio de Venda", False, False)
                                    Else
                                        ' A saved time in hour 0 (00:00 to 00:59) is not shifted
                                        ' back and is used as a full timestamp.
                                        sDtVerEnvio = _oData.DToST(_oData.SToDT(sData).AddDays(i), False)
                                    End If
                                Else
                                    ' Other days start from the plain date, so the whole day is
                                    ' read.
                                    sDtVerEnvio = _oData.DToS(_oData.SToD(sData).AddDays(i))
                                End If
                                drComprasAte.Add(sDtVerEnvio)
                                ' After a stale resume cleared a register, reaching the billing
                                ' date also clears the register of the day before it.
                                If bApagaCaixa AndAlso sDtVerEnvio = oData.DToS(drEmpresa("DTA_FATURAMENTO")) AndAlso nLimite >= 1 Then
                                    ApagaCaixa(_oData.DToS(_oData.SToD(sDtVerEnvio).AddDays(-1)))
                                End If
                                GravaMsg("Verificando Orçamentos", False, False)
                                ' Under F6 each day is bounded by its own 23:59:59. Otherwise
                                ' Orcamento gets no end.
                                If _f6Selected Then
                                    Orcamento(sDtVerEnvio, String.Concat(sDtVerEnvio.Substring(0, 8), " 23:59:59"))
                                Else
                                    Orcamento(sDtVerEnvio, String.Empty)
                                End If
                                ' ECF data and CFEC are processed for the day before its sales are
                                ' read.
                                SyncEcfData(sDtVerEnvio)
                                CFEC(sDtVerEnvio)
                                GravaInfo("Buscando Quitação", False)
                                ' Settled titles of the day. Each row becomes its own Dados with a
                                ' one-item title list, so titles and sales share one batch.
                                _oComando.CommandText = ClassCommand.BuscaQuitacao(sDtVerEnvio, ProPublicas.sCodLoja)
                                If _adoSql.GenericReadSql(drTituloFinanceiro, _oComando, "Quitado", Nothing, True) Then
                                    If drTituloFinanceiro.Rows.Count > 0 Then
                                        For jj As Integer = 0 To drTituloFinanceiro.Rows.Count - 1
                                            strEnvioWeb = New ClassEstrutura.Dados
                                            strEnvioWeb.strTitulo = New List(Of ClassEstrutura.TB_TITULO_FINANCEIRO)
                                            GravaInfo(String.Concat("Verificando Quitação: ", drTituloFinanceiro.Rows(jj).Item("NRO_TITULO_FINANCEIRO").ToString.Trim()), False)
                                            Dim strTit As New ClassEstrutura.TB_TITULO_FINANCEIRO
                                            strTit.sSTS_TITULO_FINANCEIRO = drTituloFinanceiro.Rows(jj).Item("STS_TITULO_FINANCEIRO").ToString
                                            strTit.sNRO_TITULO_FINANCEIRO = drTituloFinanceiro.Rows(jj).Item("NRO_TITULO_FINANCEIRO")
                                            strTit.sDSC_OBSERVACAO = drTituloFinanceiro.Rows(jj).Item("DSC_OBSERVACAO").ToString
                                            ' DTA_PAGAMENTO becomes a date-time string here. After
                                            ' a successful normal send it is one of the candidates
                                            ' for the saved resume point.
                                            strTit.sDTA_PAGAMENTO = _oData.DToST(drTituloFinanceiro.Rows(jj).Item("DTA_PAGAMENTO"), False)
                                            strTit.sCOD_RELACIONADO = drTituloFinanceiro.Rows(jj).Item("COD_RELACIONADO").ToString
                                            strTit.sFLG_TITULO_FINANCEIRO = drTituloFinanceiro.Rows(jj).Item("FLG_TITULO_FINANCEIRO")
                                            strTit.dVLR_PAGAMENTO = drTituloFinanceiro.Rows(jj).Item("VLR_PAGAMENTO")
                                            strTit.dVLR_DESCONTO = drTituloFinanceiro.Rows(jj).Item("VLR_DESCONTO")
                                            strTit.dVLR_ACRESCIMO = drTituloFinanceiro.Rows(jj).Item("VLR_ACRESCIMO")
                                            strTit.dVLR_JUROS = drTituloFinanceiro.Rows(jj).Item("VLR_JUROS")
                                            strTit.sCOD_LOJA = drTituloFinanceiro.Rows(jj).Item("COD_LOJA")
                                            strEnvioWeb.strTitulo.Add(strTit)
                                            strEnvia.Add(strEnvioWeb)
                                        Next
                                    End If
                                End If
                                GravaInfo("Buscando Sandgria", False)
                                ' Sangria titles of the day go into a new table and carry the full
                                ' title layout, including installments, due date, account plan and
                                ' cash register.
                                _oComando.CommandText = ClassCommand.TituloSangria(sDtVerEnvio, ProPublicas.sCodLoja)
                                drTituloFinanceiro = New DataTable
                                If _adoSql.GenericReadSql(drTituloFinanceiro, _oComando, "Sangria", Nothing, True) Then
                                    If drTituloFinanceiro.Rows.Count > 0 Then
                                        For jj As Integer = 0 To drTituloFinanceiro.Rows.Count - 1
                                            strEnvioWeb = New ClassEstrutura.Dados
                                            strEnvioWeb.strTitulo = New List(Of ClassEstrutura.TB_TITULO_FINANCEIRO)
                                            GravaInfo(String.Concat("Verificando Sandgria: ", drTituloFinanceiro.Rows(jj).Item("NRO_TITULO_FINANCEIRO").ToString.Trim()), False)
                                            Dim strTit As New ClassEstrutura.TB_TITULO_FINANCEIRO
                                            strTit.sSTS_TITULO_FINANCEIRO = drTituloFinanceiro.Rows(jj).Item("STS_TITULO_FINANCEIRO").ToString
                                            strTit.sNRO_TITULO_FINANCEIRO = drTituloFinanceiro.Rows(jj).Item("NRO_TITULO_FINANCEIRO")
                                            strTit.sDTA_PAGAMENTO = _oData.DToST(drTituloFinanceiro.Rows(jj).Item("DTA_PAGAMENTO"), False)
                                            strTit.sCOD_RELACIONADO = drTituloFinanceiro.Rows(jj).Item("COD_RELACIONADO").ToString
                                            strTit.sFLG_TITULO_FINANCEIRO = drTituloFinanceiro.Rows(jj).Item("FLG_TITULO_FINANCEIRO")
                                            strTit.dVLR_PAGAMENTO = drTituloFinanceiro.Rows(jj).Item("VLR_PAGAMENTO")
                                            strTit.sCOD_LOJA = drTituloFinanceiro.Rows(jj).Item("COD_LOJA")
                                            strTit.sDTA_TITULO_FINANCEIRO = oData.DToST(drTituloFinanceiro.Rows(jj).Item("DTA_TITULO_FINANCEIRO"), False)
                                            strTit.iNRO_PARCELA = drTituloFinanceiro.Rows(jj).Item("NRO_PARCELA")
                                            strTit.iNRO_PARCELA_ATUAL = drTituloFinanceiro.Rows(jj).Item("NRO_PARCELA_ATUAL")
                                            strTit.sNRO_TITULO_BANCARIO = drTituloFinanceiro.Rows(jj).Item("NRO_TITULO_BANCARIO")
                                            strTit.sDTA_VENCIMENTO = oData.DToST(drTituloFinanceiro.Rows(jj).Item("DTA_VENCIMENTO"), False)
                                            strTit.dVLR_TITULO = drTituloFinanceiro.Rows(jj).Item("VLR_TITULO")
                                            strTit.dVLR_JUROS = drTituloFinanceiro.Rows(jj).Item("VLR_JUROS")
                                            strTit.dVLR_DESCONTO = drTituloFinanceiro.Rows(jj).Item("VLR_DESCONTO")
                                            strTit.sDTA_EMISSAO = oData.DToST(drTituloFinanceiro.Rows(jj).Item("DTA_EMISSAO"), False)
                                            strTit.sNRO_DOCUMENTO = drTituloFinanceiro.Rows(jj).Item("NRO_DOCUMENTO")
                                            strTit.sCOD_PLANO_CONTAS = drTituloFinanceiro.Rows(jj).Item("COD_PLANO_CONTAS")
                                            strTit.sNRO_CGCPF = drTituloFinanceiro.Rows(jj).Item("NRO_CGCPF")
                                            strTit.sFLG_CTA = drTituloFinanceiro.Rows(jj).Item("FLG_CTA")
                                            strTit.sFLG_SERVICO = drTituloFinanceiro.Rows(jj).Item("FLG_SERVICO")
                                            strTit.sCOD_CAIXA = drTituloFinanceiro.Rows(jj).Item("COD_CAIXA")
                                            strEnvioWeb.strTitulo.Add(strTit)
                                            strEnvia.Add(strEnvioWeb)
                                        Next
                                    End If
                                End If
                                'VENDA
                                GravaInfo(String.Concat("Buscando Venda ", sDtVerEnvio, " - ", sArquivo), False)
                                ' For the billing date, sArquivo is cleared so BuscaVendaTeste
                                ' reads from the start time with no end. Earlier days use
                                ' BuscaVenda up to 23:59:59, starting after the sale number held
                                ' in sArquivo, such as the F6 Nro.
                                drVenda = New DataTable
                                If sDtVerEnvio.Substring(0, 8) = oData.DToS(drEmpresa("DTA_FATURAMENTO")) Then
                                    sArquivo = String.Empty
                                    _oComando.CommandText = ClassCommand.BuscaVendaTeste(sArquivo, sDtVerEnvio, ProPublicas.sCodLoja, String.Empty, True)
                                Else
                                    _oComando.CommandText = ClassCommand.BuscaVenda(sArquivo, sDtVerEnvio, ProPublicas.sCodLoja, String.Concat(sDtVerEnvio.Substring(0, 8), " 23:59:59"), False)
                                End If
                                ' The generated sale query is written to valnevik_debug_vendas.txt
                                ' in the current directory. The file is overwritten on every day
                                ' pass.
                                System.IO.File.WriteAllText("valnevik_debug_vendas.txt", _oComando.CommandText)
                                If _adoSql.GenericReadSql(drVenda, _oComando, "Venda", Nothing, True) Then
                                    If drVenda.Rows.Count > 0 Then
                                        GravaInfo(String.Concat("Buscando Item Venda ", sDtVerEnvio), False)
                                        drItemVenda = New DataTable
                                        ' Sorting by DTA_HRA_VENDA puts the earliest sale first.
                                        ' Its time is the lower bound of the item query, so one
                                        ' read covers the items of every sale found through the
                                        ' end of the day.
                                        dra = drVenda.Select("", "DTA_HRA_VENDA")
                                        sDtVerEnvioFim = oData.DToST(dra(0)("DTA_HRA_VENDA"), False)
                                        dra = Nothing
                                        _oComando.CommandText = ClassCommand.BuscaItem(String.Empty, sDtVerEnvioFim, ProPublicas.sCodLoja, String.Concat(sDtVerEnvio.Substring(0, 8), " 23:59:59"))
                                        System.IO.File.WriteAllText("valnevik_debug_vendasitens.txt", _oComando.CommandText)
                                        If _adoSql.GenericReadSql(drItemVenda, _oComando, "Itens", Nothing, True) Then
                                            If drItemVenda.Rows.Count > 0 Then
                                                sArquivo = String.Empty
                                                ' Each sale is matched with its items in memory.
                                                ' sArquivo tracks the current sale number for the
                                                ' progress text.
                                                For ii As Integer = 0 To drVenda.Rows.Count - 1
                                                    With drVenda.Rows(ii)
                                                        sArquivo = .Item("NRO_VENDA").ToString
                                                        GravaInfo(String.Concat("Verificando Venda: ", sArquivo, " ", oData.DToC(drVenda.Rows(ii).Item("DTA_HRA_VENDA"))), False)
                                                        strEnvioWeb = New ClassEstrutura.Dados
                                                        Dim sStatus As String = .Item("STS_VENDA").ToString
                                                        ' Venda fills the structure from the sale row. When
                                                        ' it returns False, the Dados is still added below
                                                        ' but without items, payment or delivery.
                                                        If Venda(drVenda.Rows(ii), strEnvioWeb) Then
                                                            Try
                                                                ' Items belong to a sale when NRO_MOVIMENTACAO
                                                                ' equals the sale number, DTA_MOV equals the sale
                                                                ' date in DToS form and COD_LOJA is this store.
                                                                dra = drItemVenda.Select("NRO_MOVIMENTACAO = '" & drVenda.Rows(ii).Item("NRO_VENDA") & "' AND DTA_MOV = '" & _oData.DToS(drVenda.Rows(ii).Item("DTA_HRA_VENDA")) & "' AND " & "COD_LOJA = '" & ProPublicas.sCodLoja & "'")
                                                            Catch ex As Exception
                                                                GravaMsg(ex.Message, False, True)
                                                            End Try
                                                            If dra.Length > 0 Then
                                                                For row As Integer = 0 To dra.Length - 1
                                                                    ' Each matching row is added to the item, item
                                                                    ' control, commission and item recipe lists of the
                                                                    ' same sale.
                                                                    PreencheItens(dra(row), strEnvioWeb.strItens, strEnvioWeb.strItensControl, strEnvioWeb.strComissao, strEnvioWeb.strItensReceita)
                                                                Next
                                                                ' When the sale has a loyalty customer, the points
                                                                ' equal the sale value.
                                                                If Not strEnvioWeb.strBrinde.sCod_Cliente Is Nothing AndAlso strEnvioWeb.strBrinde.sCod_Cliente <> String.Empty Then
                                                                    strEnvioWeb.strBrinde.dQtd_Ponto = strEnvioWeb.strVenda.dVLR_VENDA
                                                                End If
                                                            Else
                                                                GravaMsg(String.Concat("Não foi Possível Encontrar Produto(s) da Venda: ", .Item("NRO_VENDA").ToString.Trim(), " Data: ", _oData.DToS(drVenda.Rows(ii).Item("DTA_HRA_VENDA")), " Loja: ", ProPublicas.sCodLoja), False, True)
                                                            End If
                                                            ' Payment and delivery are filled after the items,
                                                            ' from the data already on strEnvioWeb.
                                                            Pagamento(strEnvioWeb)
                                                            Entrega(strEnvioWeb)
                                                        End If
                                                    End With
                                                    strEnvia.Add(strEnvioWeb)
                                                    ' With Fracionado = "S" the batch is flushed every
                                                    ' sLimite sales. With 100 this happens at ii = 100,
                                                    ' 200 and so on, so the first flush holds the day's
                                                    ' titles plus sales 0 to 100. Commission checks and
                                                    ' integration run before GravaDados.
                                                    If sFracionado.ToUpper = "S" AndAlso ii > 0 AndAlso ii Mod Convert.ToInt32(sLimite) = 0 Then
                                                        VerificaComissao(strEnvia)
                                                        Try
                                                            If _bIntegracao Then
                                                                GravaMsg("Iniciando Envio de Venda Integracao", False, False)
                                                                If Not EnviaIntegracao(OpeIntegracao.Venda, strEnvia, String.Empty, String.Empty) Then
                                                                    GravaMsg("Não foi Possível enviar Dados(Vendas) para Integração", False, True)
                                                                End If
                                                                If Not EnviaIntegracao(OpeIntegracao.Estoque, strEnvia, String.Empty, String.Empty) Then
                                                                    GravaMsg("Não foi Possível enviar Dados(Estoque) para Integração", False, True)
                                                                End If
                                                            End If
                                                        Catch ex As Exception
                                                            GravaMsg(String.Concat("Não foi Possível enviar Dados de Integração", vbCrLf, ex.Message), False, True)
                                                        End Try
                                                        ' The second argument tells GravaDados whether this
                                                        ' is the last server. A failure ends the cycle when
                                                        ' there are several servers. With one server the
                                                        ' list is kept and resent at the next flush.
                                                        If Not GravaDados(strEnvia, Index = _strServer.Length - 1, _strServer(Index).sWeb, sNroVenda, sDataAte, _oComandoGrava) Then
                                                            GravaMsg("Não foi Possível Gravar Todos os Dados", False, True)
                                                            If _strServer.Length > 1 Then Exit Sub
                                                        Else
                                                            strEnvia = New List(Of ClassEstrutura.Dados)
                                                        End If
                                                    End If
                                                Next
                                                ' The day's cash movements are added only when that
                                                ' day had sales with items, because this read is
                                                ' nested inside those checks.
                                                _oComando.CommandText = ClassCommand.BuscaMovimentacao(ProPublicas.sCodLoja, sDtVerEnvio)
                                                If _adoSql.GenericReadSql(drMovimentacao, _oComando, "Movimentacao", Nothing, True) Then
                                                    If drMovimentacao.Rows.Count > 0 Then
                                                        For jj As Integer = 0 To drMovimentacao.Rows.Count - 1
                                                            strEnvioWeb = New ClassEstrutura.Dados
                                                            strEnvioWeb.strMovCx = New ClassEstrutura.TB_VDA_MOVCAIXA
                                                            With strEnvioWeb.strMovCx
                                                                .sCOD_CLIENTE = drMovimentacao.Rows(jj).Item("COD_CLIENTE").ToString
                                                                .sCOD_LOJA = drMovimentacao.Rows(jj).Item("COD_LOJA").ToString
                                                                ' Dates and the amount go through the row's string
                                                                ' form with CDate and CDec, so they follow the
                                                                ' current culture's formats.
                                                                .sDTA_HRA_MOVCAIXA = _oData.DToST(CDate(drMovimentacao.Rows(jj).Item("DTA_HRA_MOVCAIXA").ToString), False)
                                                                .sDTA_HRA_VENDA = _oData.DToST(CDate(drMovimentacao.Rows(jj).Item("DTA_HRA_VENDA").ToString), False)
                                                                .sNRO_MOVCAIXA = drMovimentacao.Rows(jj).Item("NRO_MOVCAIXA").ToString
                                                                .sCOD_CAIXA = drMovimentacao.Rows(jj).Item("COD_CAIXA").ToString
                                                                .sDSC_MOVCAIXA = drMovimentacao.Rows(jj).Item("DSC_MOVCAIXA").ToString
                                                                .sTIPO_MOVCAIXA = drMovimentacao.Rows(jj).Item("TIPO_MOVCAIXA").ToString
                                                                .dVLR_MOVCAIXA = CDec(drMovimentacao.Rows(jj).Item("VLR_MOVCAIXA").ToString)
                                                                .sCOD_MEIO_PAGAMENTO = drMovimentacao.Rows(jj).Item("COD_MEIO_PAGAMENTO").ToString
                                                                .sCOD_RELACIONADO = drMovimentacao.Rows(jj).Item("COD_RELACIONADO").ToString
                                                                .sFLG_RELACIONADO = drMovimentacao.Rows(jj).Item("FLG_RELACIONADO").ToString
                                                            End With
                                                            strEnvia.Add(strEnvioWeb)
                                                        Next
                                                    End If
                                                End If
                                                ' Cleared so that the next day's BuscaVenda does not
                                                ' start after this day's last sale number.
                                                If sArquivo <> String.Empty Then sArquivo = String.Empty
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                            ' An empty batch still records the F6 range as an occurrence, so a
                            ' range with no data is logged.
                            If strEnvia Is Nothing OrElse strEnvia.Count = 0 Then
                                If _f6Selected Then
                                    _oComando.CommandText = ClassCommand.GravaOcorrencia(oData.DToS(drEmpresa("DTA_FATURAMENTO")), ProPublicas.sCodLoja, String.Concat("Função F6 de ", oData.SToC(_frmData.sDtInicio), " ate ", oData.SToC(_frmData.sDtFinal)))
                                    If Not _adoSql.GenericExecSqlNonQuery(_oComando, False, False, True, True) Then
                                        GravaMsg("Não Foi Possível Gravar Ocorrência.", False, False)
                                    End If
                                End If
                            Else
                                ' Remaining items are sent: commissions are checked, then the
                                ' integration, then GravaDados.
                                VerificaComissao(strEnvia)
                                GravaInfo("Verificando Integração.", False)
                                Try
                                    If _bIntegracao Then
                                        GravaMsg("Iniciando Envio de Venda Integracao", False, False)
                                        If Not EnviaIntegracao(OpeIntegracao.Venda, strEnvia, String.Empty, String.Empty) Then
                                            GravaMsg("Não foi Possível enviar Dados(Vendas) para Integração", False, True)
                                        End If
                                        If Not EnviaIntegracao(OpeIntegracao.Estoque, strEnvia, String.Empty, String.Empty) Then
                                            GravaMsg("Não foi Possível enviar Dados(Estoque) para Integração", False, True)
                                        End If
                                        ' Under F6 the integration also gets purchases for each
                                        ' day of the range, from 00:00:00 to 23:59:59.
                                        If _f6Selected = True Then
                                            GravaMsg("Iniciando Envio de Compra Integração", False, False)
                                            For ind As Integer = 0 To nLimite - 1
                                                sDtVerEnvio = _oData.DToS(_oData.SToD(sData).AddDays(ind))
                                                If Not EnviaIntegracao(OpeIntegracao.Compra, Nothing, String.Concat(sDtVerEnvio, " 00:00:00"), String.Concat(sDtVerEnvio, " 23:59:59")) Then
                                                    GravaMsg("Não Foi Possível Enviar Dados(Compras) de Integração!", False, True)
                                                End If
                                            Next
                                        End If
                                    End If
                                Catch ex As Exception
                                    GravaMsg(String.Concat("Não foi Possível enviar Dados de Integração !", vbCrLf, ex.Message), False, True)
                                End Try
                                GravaInfo("Enviando Dados.", False)
                                ' Final write for this server. As with the flushes, a failure ends
                                ' the cycle only when several servers are configured.
                                If Not GravaDados(strEnvia, Index = _strServer.Length - 1, _strServer(Index).sWeb, sNroVenda, sDataAte, _oComandoGrava) Then
                                    GravaMsg("Não foi Possível Gravar Todos os Dados", False, True)
                                    If _strServer.Length > 1 Then Exit Sub
                                ElseIf _f6Selected Then
                                    _oComando.CommandText = ClassCommand.GravaOcorrencia(oData.DToS(drEmpresa("DTA_FATURAMENTO")), ProPublicas.sCodLoja, String.Concat("Função F6 de ", oData.SToC(_frmData.sDtInicio), " ate ", oData.SToC(_frmData.sDtFinal)))
                                    If Not _adoSql.GenericExecSqlNonQuery(_oComando, False, False, True, True) Then
                                        GravaMsg("Não Foi Possível Gravar Ocorrência.", False, False)
                                    End If
                                Else
                                    If sData.Substring(0, 8) = oData.DToS(drEmpresa("DTA_FATURAMENTO")) Then
                                        sHrVdaInt = String.Empty
                                        For iEnv As Integer = 0 To strEnvia.Count - 1
                                            With strEnvia(iEnv)
                                                If Not .strTitulo Is Nothing Then
                                                    For iTit As Integer = 0 To .strTitulo.Count - 1
                                                        If Not .strTitulo(iTit).sDTA_PAGAMENTO Is Nothing Then
                                                            If sHrVdaInt = String.Empty Then sHrVdaInt = .strTitulo(iTit).sDTA_PAGAMENTO
                                                            If _oData.SToDT(.strTitulo(iTit).sDTA_PAGAMENTO) > _oData.SToDT(sHrVdaInt) Then sHrVdaInt = .strTitulo(iTit).sDTA_PAGAMENTO
                                                        End If
                                                    Next
                                                End If
                                                If Not .strMovCx.sDTA_HRA_VENDA Is Nothing Then
                                                    If sHrVdaInt = String.Empty Then sHrVdaInt = .strMovCx.sDTA_HRA_VENDA
                                                    If _oData.SToDT(.strMovCx.sDTA_HRA_VENDA) > _oData.SToDT(sHrVdaInt) Then sHrVdaInt = .strMovCx.sDTA_HRA_VENDA
                                                End If
                                                If Not .strVenda.sDTA_HRA_VENDA Is Nothing Then
                                                    If sHrVdaInt = String.Empty Then sHrVdaInt = .strVenda.sDTA_HRA_VENDA
                                                    If _oData.SToDT(.strVenda.sDTA_HRA_VENDA) > _oData.SToDT(sHrVdaInt) Then sHrVdaInt = .strVenda.sDTA_HRA_VENDA
                                                End If
                                            End With
                                        Next
                                    End If
                                    ' The saved point is the earlier of "now minus the window" and
                                    ' the latest time sent. For example, a window point of
                                    ' 09:57:30 and a last sale at 09:50:00 saves 09:50:00.
                                    If sHrVdaInt <> String.Empty Then
                                        If _oData.SToDT(sDataVendaAnt) > _oData.SToDT(sHrVdaInt) Then
                                            sDataVendaAnt = sHrVdaInt
                                        End If
                                    End If
                                    ' When the run did not start on the billing date, sHrVdaInt is
                                    ' empty and the window point is saved.
                                    objINI.VarIni("VDA", "Data", sDataVendaAnt, String.Concat(CurDir, "\web.cfg"), "W")
                                End If
                            End If
                            ' Receives every day string used in this cycle.
                            VerificaFalEco(drComprasAte)
                            ' sNroVenda and sDataAte start empty, and only GravaDados receives
                            ' them. When both are set, they replace VDA/Data with a date only and
                            ' store the sale number in VDA/Nro.
                            If sNroVenda <> String.Empty AndAlso sDataAte <> String.Empty Then
                                objINI.VarIni("VDA", "Data", sDataAte.Substring(0, 8), String.Concat(CurDir, "\web.cfg"), "W")
                                objINI.VarIni("VDA", "Nro", sNroVenda, String.Concat(CurDir, "\web.cfg"), "W")
                            End If
                            ' The DeleteIxrovel command for this store runs on the write
                            ' connection after every cycle that got past the queue check. Finally
                            ' repeats it when bAtiva is set.
                            _oComandoGrava.CommandText = ClassCommand.DeleteIxrovel(ProPublicas.sCodLoja, "UP")
                            _adoSql.GenericExecSqlNonQuery(_oComandoGrava, True, False, True, True)
                            GravaMsg("Envio de Venda Finalizado." & vbCrLf & objSTR.PadL("-", 20, "-"c) & vbCrLf, False, False)
                            ' After the first completed send, later cycles go through VerificaFila
                            ' when ORDEMFILA allows.
                            If _sFIla = "N" Then
                                _sFIla = "S"
                            End If
                        Else
                            ' The queue refused the send. An F6 range chosen on the form is saved
                            ' to web.cfg so that it is resumed once the queue allows.
                            If (_f6Selected AndAlso _frmData.sDtInicio <> String.Empty AndAlso _frmData.sDtFinal <> String.Empty) Then
                                sDataIni = _frmData.sDtInicio
                                sDataFim = _frmData.sDtFinal
                                objINI.VarIni("F6", "De", sDataIni, String.Concat(CurDir, "\web.cfg"), "W")
                                objINI.VarIni("F6", "Ate", sDataFim, String.Concat(CurDir, "\web.cfg"), "W")
                            End If
                            If nPerdeu > 0 Then
                                GravaMsg("( " & nPerdeu & " )" & vbCrLf & "Aguardando" & vbCrLf & objSTR.PadL("-", 20, "-"c) & vbCrLf, False, False)
                            Else
                                GravaMsg("Aguardando" & vbCrLf & objSTR.PadL("-", 20, "-"c) & vbCrLf, False, False)
                            End If
                        End If
                    Else
                        ' A connection failure ends the server loop, and sEstoque names the side
                        ' that failed.
                        GravaMsg(String.Concat("Não Foi Possível Conectar Ao Banco ", sEstoque, vbCrLf), False, True)
                        Exit For
                    End If
                Next
                ' The F6 flag is cleared after every pass. The saved F6 section is deleted only
                ' when the queue was active, so a refused range stays in web.cfg for the next
                ' cycle.
                If _f6Selected Then
                    _f6Selected = False
                    If bAtiva Then
                        objINI.DelSecao("F6", String.Concat(CurDir, "\web.cfg"))
                    End If
                End If
            Else
                GravaMsg("Não Existe Dados de Banco Configurado.", False, True)
            End If
        Catch ex As ThreadAbortException
            Exit Sub
        Catch ex As Exception
            GravaMsg(String.Concat("Erro EnviaArquivo", vbCrLf, ex.Message), False, True)
        Finally
            ' On the demand hand-off, only the field is set: the timer stays off and the
            ' connections stay open for the demand thread. Every other exit cleans up the write
            ' connection, disconnects, re-enables the timer and clears the info line.
            If Not _bDemanda AndAlso bDemanda Then
                _bDemanda = bDemanda
            Else
                If bAtiva Then
                    _oComandoGrava.CommandText = ClassCommand.DeleteIxrovel(ProPublicas.sCodLoja, "UP")
                    _adoSql.GenericExecSqlNonQuery(_oComandoGrava, True, False, True, True)
                End If
                ProPublicas.DesconectarBase(GenericCommand.GenericConnection)
                HabTimer(True)
                GravaInfo("", True)
            End If
        End Try
    End Sub
End Class
