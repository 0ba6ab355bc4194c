Imports System.Threading
Imports Almevik
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Conexao

''' <summary>
''' The form's start and its cycle: the send timer runs EnviaArquivo on its own thread (sales,
''' cash, titles and quotes from the store's database up to the online one); after the first
''' sale of the day the demand and then the monthly curves run, and the timer is turned on again.
''' With the same database on both sides only the integration timer runs.
''' </summary>
Partial Public Class FormVALNEVIK

    Friend WithEvents RelatórioToolStripMenuItem As ToolStripMenuItem

    Private Delegate Sub _Info(ByVal sTexto As String, ByVal bClear As Boolean)

    ''' <summary>The product API's integrations, as the back office's setting INTEGRACAO/TIPO numbers them.</summary>
    Public Enum TipoIntegracao
        IntegraFarma = 1
    End Enum

    Public Enum OpeIntegracao
        Cliente
        Compra
        Estoque
        Produto
        Venda
    End Enum

    ''' <summary>The commission settings, read once (bVerifica) and kept for the following items.</summary>
    Public Structure Comissao
        Dim bVerifica As Boolean
        Dim sQtd As String
        Dim sTaxa As String
        Dim sCartao As String
        Dim sResponsavel As String
        Dim sSobre As String
        Dim sPagamento As String
        Dim sMargem As String
        Dim sDiferenciada As String
        Dim sEndereco As String
        Dim dtMargem As DataTable
        Dim dtDesconto As DataTable
        Dim dtEndereco As DataTable
    End Structure

    Public Class strTimer
    End Class

    Private Sub FormVALNEVIK_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim strServerLocal As Util.Server = Nothing
        Try
            GravaMsg("Iniciando VALNEVIK.", False, False)
            If Not ProPublicas.VerDadosInicial(Me, strServerLocal, GenericCommand.GenericConnection, False, False, ProPublicas.sCodLoja, True, False, False, Auxiliar.TipoConexao.Local, False) Then
                GravaMsg("Não Foi Possível Conectar no Banco Local", False, True)
            End If
            _bMesmoBco = ProPublicas.VerBancos()
            ProPublicas.Configuracao(Me, "INTEGRACAO", "TIPO", _sTipo, ProPublicas.ConfiguracaoEnum.Valnevik, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "R")
            _bIntegracao = _sTipo.Trim <> String.Empty
            objINI.VarIni("Ecommerce", "ATIVO", _sEcommerce, CurDir() & "\Web.cfg", "R")
            TempoTimer.Enabled = True
            StopThreads(False)
        Catch ex As Exception
            GravaMsg(ex.Message & " - Load", False, True)
        End Try
    End Sub

    Private Sub EnvioTimer_Tick(sender As Object, e As EventArgs) Handles EnvioTimer.Tick
        EnvioTimer.Enabled = False
        If Not _thEnviaDados.IsAlive Then
            _thEnviaDados = New Thread(AddressOf EnviaArquivo)
            _thEnviaDados.IsBackground = True
            _thEnviaDados.Start()
        End If
    End Sub

    Private Sub IntegracaoTimer_Tick(sender As Object, e As EventArgs) Handles IntegracaoTimer.Tick
        IntegracaoTimer.Enabled = False
        If Not _thIntegracao.IsAlive Then
            _thIntegracao = New Thread(AddressOf Integracao)
            _thIntegracao.IsBackground = True
            _thIntegracao.Start()
        End If
    End Sub

    Private Sub TempoTimer_Tick(sender As Object, e As EventArgs) Handles TempoTimer.Tick
        HoraLabel.Text = Date.Now.ToString("HH:mm:ss")
    End Sub

    Private Sub SairToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SairToolStripMenuItem.Click
        Sair()
    End Sub

    Private Sub RelatórioToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RelatórioToolStripMenuItem.Click
        Relatorio()
    End Sub

    ''' <summary>Minimised, the window leaves the task bar for the tray icon, whose double click brings it back.</summary>
    Private Sub FormVALNEVIK_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If WindowState = FormWindowState.Minimized Then Hide()
    End Sub

    Private Sub VerificaState()
        Show()
        WindowState = FormWindowState.Normal
        Activate()
    End Sub

    ''' <summary>Closing asks for a user allowed to; the timers and threads stop before the form closes.</summary>
    Private Function Fechar() As Boolean
        Dim bConectou As Boolean
        If Autorizacao("Fechar o VALNEVIK.", True, bConectou) Then
            StopThreads(True)
            PauseResumeStopOutrasTH("S")
            Return True
        End If
        Return False
    End Function

    ''' <summary>With the same database on both sides, only the integration's sends run.</summary>
    Private Sub Integracao()
        Dim sDtaIni As String = String.Empty
        Try
            If _bIntegracao AndAlso drEmpresa IsNot Nothing Then
                objINI.VarIni("Integracao", "COMPRA", sDtaIni, String.Concat(CurDir, "\valnevik.ini"), "R")
                If sDtaIni = String.Empty Then sDtaIni = String.Concat(_oData.DToS(_oData.DToDT(drEmpresa("DTA_FATURAMENTO")).AddDays(-1)), " 00:00:00")
                EnviaIntegracao(OpeIntegracao.Compra, Nothing, sDtaIni, String.Concat(_oData.DToS(drEmpresa("DTA_FATURAMENTO")), " 23:59:59"))
                sDtaIni = String.Empty
                objINI.VarIni("Integracao", "CadCliente", sDtaIni, String.Concat(CurDir, "\valnevik.ini"), "R")
                EnviaIntegracao(OpeIntegracao.Cliente, Nothing, sDtaIni, String.Empty)
                sDtaIni = String.Empty
                objINI.VarIni("Integracao", "CadProduto", sDtaIni, String.Concat(CurDir, "\valnevik.ini"), "R")
                EnviaIntegracao(OpeIntegracao.Produto, Nothing, sDtaIni, String.Empty)
            End If
        Catch ex As ThreadAbortException
        Catch ex As Exception
            GravaMsg(ex.Message & " --> Integracao", False, True)
        End Try
        ' Not reached when StopThreads aborts the thread: the abort goes on past its Catch, so the timer stays off.
        NaTela(Sub() IntegracaoTimer.Enabled = True)
    End Sub

    Private Sub IniciarOutrasTH()
        Try
            If _theCommerce Is Nothing OrElse Not _theCommerce.IsAlive Then
                _theCommerce = Nothing
                _oeCommerce = Nothing
                If eCommerce_Ativo() Then
                    _theCommerce = New Thread(AddressOf _oeCommerce.Executar)
                    _theCommerce.IsBackground = True
                End If
            End If
            If _thIntegracoes Is Nothing OrElse Not _thIntegracoes.IsAlive Then
                _thIntegracoes = Nothing
                _oIntegracoes = Nothing
                If Integracoes_Ativas() Then
                    _thIntegracoes = New Thread(AddressOf _oIntegracoes.Executar)
                    _thIntegracoes.IsBackground = True
                End If
            End If
            PauseResumeStopOutrasTH("")
            If _theCommerce IsNot Nothing AndAlso Not _theCommerce.IsAlive Then _theCommerce.Start("U")
            If _thIntegracoes IsNot Nothing AndAlso Not _thIntegracoes.IsAlive Then _thIntegracoes.Start("U")
        Catch ex As Exception
            GravaMsg(ex.Message & " --> IniciarOutrasTH", False, True)
        End Try
    End Sub

    ''' <summary>Runs on the screen's thread what a worker thread asks of the screen.</summary>
    Private Sub NaTela(ByVal oAcao As MethodInvoker)
        If IsDisposed Then Return
        If InvokeRequired Then
            BeginInvoke(oAcao)
        Else
            oAcao()
        End If
    End Sub

    Private Sub HabTimer(ByVal bHabilita As Boolean)
        NaTela(Sub() EnvioTimer.Enabled = bHabilita)
    End Sub

    ''' <summary>After the demand the monthly curves run on their own thread.</summary>
    Private Sub FinalizaDemanda(ByVal bHabilita As Boolean)
        If Not _thEnviaMensal.IsAlive Then
            _thEnviaMensal = New Thread(AddressOf Curvas)
            _thEnviaMensal.IsBackground = True
            _thEnviaMensal.Start()
        End If
    End Sub

    ''' <summary>After the monthly curves the send timer runs again.</summary>
    Private Sub FinalizaMensal(ByVal bHabilita As Boolean)
        HabTimer(bHabilita)
    End Sub

    ''' <summary>Adds the text to the messages, in red for an error; bClear empties them first.</summary>
    Private Sub GravaMsg(ByVal sTexto As String, Optional ByVal bClear As Boolean = False, Optional ByVal bErro As Boolean = False)
        Try
            If InvokeRequired Then
                Invoke(New Action(Of String, Boolean, Boolean)(AddressOf GravaMsg), sTexto, bClear, bErro)
            Else
                If bClear Then InfoRichTextBox.Clear()
                InfoRichTextBox.SelectionStart = InfoRichTextBox.TextLength
                InfoRichTextBox.SelectionColor = If(bErro, Color.Red, InfoRichTextBox.ForeColor)
                InfoRichTextBox.AppendText(sTexto & vbCrLf)
            End If
        Catch ex As ThreadAbortException
        Catch ex As ObjectDisposedException
        Catch ex As InvalidOperationException
        End Try
    End Sub

    ''' <summary>Shows the step in progress below the messages; bClear empties it first.</summary>
    Private Sub GravaInfo(ByVal sTexto As String, ByVal bClear As Boolean)
        Try
            If InvokeRequired Then
                Invoke(New _Info(AddressOf GravaInfo), sTexto, bClear)
            Else
                If bClear Then InfoLabel.Text = String.Empty
                InfoLabel.Text = sTexto
            End If
        Catch ex As ThreadAbortException
        Catch ex As ObjectDisposedException
        Catch ex As InvalidOperationException
        End Try
    End Sub

    ''' <summary>The registers (COD_CAIXA as CAIXA) that sold on the day sData (yyyyMMdd).</summary>
    Private Sub PegaCaixa(ByVal sData As Object, ByRef dtCaixa As DataTable)
        _oComando.CommandText = ClassCommand.VerificaCaixa(ProPublicas.sCodLoja, sData.ToString)
        _adoSql.GenericReadSql(dtCaixa, _oComando, "Caixa", Nothing, True)
    End Sub

    ''' <summary>The fiscal printer's serial number of the terminal, from the terminals read (COD_TERMINAL, NRO_SERIE).</summary>
    Private Function PegaSerie(ByVal sTerminal As String, ByVal dtSerie As DataTable) As String
        If dtSerie IsNot Nothing AndAlso dtSerie.Columns.Contains("COD_TERMINAL") Then
            For Each dr As DataRow In dtSerie.Rows
                If dr("COD_TERMINAL").ToString.Trim = sTerminal.Trim Then Return dr("NRO_SERIE").ToString.Trim
            Next
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' The earliest sale of the billing day changed since sDesde, so that a sale altered after it
    ''' was sent (a cancellation) is read again; empty when there is none.
    ''' </summary>
    Private Function VerificaVda(ByVal sCodLoja As String, ByVal sDia As String, ByVal sDesde As String) As String
        Dim dt As New DataTable
        Try
            _oComando.CommandText = ClassCommand.VendaAlterada()
            _oComando.Parameters.Clear()
            _oComando.Parameters.AddWithValue("@CODLOJA", sCodLoja)
            _oComando.Parameters.AddWithValue("@DIA", _oData.SToD(sDia))
            _oComando.Parameters.AddWithValue("@DESDE", _oData.SToDT(sDesde))
            If _adoSql.GenericReadSql(dt, _oComando, "Venda", Nothing, True) AndAlso dt.Rows.Count > 0 AndAlso dt.Rows(0)(0) IsNot DBNull.Value Then
                Return _oData.DToST(CDate(dt.Rows(0)(0)), False)
            End If
        Finally
            _oComando.Parameters.Clear()
        End Try
        Return String.Empty
    End Function

    ''' <summary>The sale's payments (same store, number and time as the sale) added to strVda.strPag.</summary>
    Private Sub Pagamento(ByRef strVda As ClassEstrutura.Dados)
        Dim dt As New DataTable
        Dim strPag As ClassEstrutura.TB_PAGAMENTOS
        If strVda.strPag Is Nothing Then strVda.strPag = New List(Of ClassEstrutura.TB_PAGAMENTOS)
        Try
            _oComando.CommandText = ClassCommand.PagamentoVenda()
            _oComando.Parameters.Clear()
            _oComando.Parameters.AddWithValue("@CODLOJA", strVda.strVenda.sCOD_LOJA)
            _oComando.Parameters.AddWithValue("@NROVENDA", strVda.strVenda.sNRO_VENDA)
            _oComando.Parameters.AddWithValue("@DTAHRAVENDA", _oData.SToDT(strVda.strVenda.sDTA_HRA_VENDA))
            If _adoSql.GenericReadSql(dt, _oComando, "Pagamento", Nothing, True) Then
                For Each dr As DataRow In dt.Rows
                    strPag = New ClassEstrutura.TB_PAGAMENTOS
                    strPag.sNRO_PAGAMENTO = dr("NRO_PAGAMENTO").ToString
                    strPag.sCOD_LOJA = dr("COD_LOJA").ToString
                    strPag.sDTA_HRA_MOVIMENTACAO = _oData.DToST(CDate(dr("DTA_HRA_MOVIMENTACAO")), False)
                    strPag.sCOD_MEIO_PAGAMENTO = dr("COD_MEIO_PAGAMENTO").ToString
                    strPag.sCOD_CLIENTE = dr("COD_CLIENTE").ToString
                    strPag.sCOD_CONSUMIDOR = dr("COD_CONSUMIDOR").ToString
                    strPag.sCOD_USUARIO_SISTEMA = dr("COD_USUARIO_SISTEMA").ToString
                    strPag.sSTS_PAGAMENTO = dr("STS_PAGAMENTO").ToString
                    strPag.sCOD_RELACIONADO = dr("COD_RELACIONADO").ToString
                    strPag.sFLG_RELACIONADO = dr("FLG_RELACIONADO").ToString
                    strPag.sTEF_COD_TEF = dr("TEF_COD_TEF").ToString
                    strPag.sTEF_NOME_PRODUTO = dr("TEF_NOME_PRODUTO").ToString
                    strPag.sTEF_NRO_NSU = dr("TEF_NRO_NSU").ToString
                    strPag.sTEF_FINALIZACAO = dr("TEF_FINALIZACAO").ToString
                    strPag.sTEF_NRO_AUTORIZACAO = dr("TEF_NRO_AUTORIZACAO").ToString
                    strPag.dVLR_PAGAMENTO = If(dr("VLR_PAGAMENTO") Is DBNull.Value, 0D, CDec(dr("VLR_PAGAMENTO")))
                    strPag.iIDE_SEQFIS = If(dr("IDE_SEQFIS") Is DBNull.Value, 0, CInt(dr("IDE_SEQFIS")))
                    strPag.iQTD_PARCELAS = If(dr("QTD_PARCELAS") Is DBNull.Value, 0, CInt(dr("QTD_PARCELAS")))
                    strVda.strPag.Add(strPag)
                Next
            End If
        Finally
            _oComando.Parameters.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' The lot command of a sold item: a lot not given on the item is looked up on the store's
    ''' database; the lot's stock goes down on a sale and back up on a cancellation or return.
    ''' </summary>
    Private Sub MontaLote(ByVal sSts As String, ByVal sCodLoja As String, ByVal sCodProd As String, ByVal dQtd As Decimal, ByVal sNroMov As String, ByVal sDtMov As String, ByVal iSeqFis As Integer, ByVal sWeb As String, ByVal sNroLote As String, ByRef sLote As String, ByVal sDtVenc As String, ByVal sDtFab As String)
        Dim dt As New DataTable
        If String.IsNullOrEmpty(sNroLote) Then
            _oComando.CommandText = ClassCommand.PegaLote(sCodProd, sNroMov, sCodLoja, iSeqFis, sDtMov)
            If _adoSql.GenericReadSql(dt, _oComando, "Lote", Nothing, True) AndAlso dt.Rows.Count > 0 AndAlso dt.Rows(0)("NRO_LOTE").ToString.Trim <> String.Empty Then
                sNroLote = dt.Rows(0)("NRO_LOTE").ToString.Trim
                If dt.Rows(0)("DTA_VENCIMENTO") IsNot DBNull.Value Then sDtVenc = _oData.DToS(CDate(dt.Rows(0)("DTA_VENCIMENTO")))
                If dt.Rows(0)("DTA_FABRICACAO") IsNot DBNull.Value Then sDtFab = _oData.DToS(CDate(dt.Rows(0)("DTA_FABRICACAO")))
            End If
        End If
        If Not String.IsNullOrEmpty(sNroLote) Then
            sLote = ClassCommand.UpdateLote(sSts = "C" OrElse sSts = "D", dQtd, sCodLoja, sCodProd, sNroLote, String.Empty, sDtFab, sDtVenc, String.Empty)
        End If
    End Sub

End Class
