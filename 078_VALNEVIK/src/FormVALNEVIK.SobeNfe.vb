' Implements four background-job tasks and one helper for the integration form: copying NF-e rows
' between connections, switching timers and worker threads on or off, passing a date range to the
' integration object, ranking a line's products into ABC bands, and loading one sale into a
' transfer structure. SobeNfe reads rows over the connection that VerDadosInicial supplies and
' inserts each row through GenericCommand.GenericConnection. It keeps its last run date in the
' NFE/DATA configuration entry. Each method catches failures and rethrows a new Exception whose
' message starts with the method's name, so callers get only that text.
Imports System.Data.SqlClient
Imports System.Threading

Imports Auxiliares.Util
Imports Auxiliares.Publicas
Imports Auxiliares.Auxiliar
Imports Integracao.ClassEstrutura
Imports Conexao
Imports Almevik.ProPublicas

Imports clseCommerce
Partial Public Class FormVALNEVIK
    Inherits System.Windows.Forms.Form

#Region " Declarações "

#End Region

#Region " Métodos "

    Private Sub SobeNfe()

        Dim oComando As New Conexao.GenericCommand
        Dim dtNFE As New DataTable
        Dim oServer As Conexao.Util.Server
        Dim oTrAdo As Object = New Object
        Dim bRetorno As Boolean = False
        Dim sDataNFe As String = New String("")

        Try

            ' With no company row there is nothing to filter by, so the method returns quietly and
            ' neither reads nor writes anything.
            If drEmpresa Is Nothing Then

                Exit Sub

            End If

            ' Work continues only when VerDadosInicial returns True; the oTrAdo it supplies then
            ' becomes the connection for the read.
            If Almevik.ProPublicas.VerDadosInicial(Me, oServer, oTrAdo, False, False, Almevik.ProPublicas.sCodLoja, False, False, False, Auxiliar.TipoConexao.Servidor, False) Then

                'Buscar a data da auditoria na tb_Configuracao
                Call Almevik.ProPublicas.Configuracao(Me, "NFE", "DATA", sDataNFe, Almevik.ProPublicas.ConfiguracaoEnum.Alfa, String.Empty, Almevik.ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "RW")

                oComando.Connection = oTrAdo

                ' bRetorno is True when the company has a billing date. It picks the query variant
                ' from SelecionaNfe and decides whether @DTAULTALTERACAO is sent at all.
                bRetorno = (drEmpresa("dta_faturamento") IsNot DBNull.Value)

                oComando.CommandText = ClassCommand.SelecionaNfe(bRetorno)
                With oComando.Parameters
                    .Clear()
                    .AddWithValue("@CODLOJA", sCodLoja)
                    If bRetorno Then
                        ' The stored configuration date wins when it is non-empty and differs from
                        ' the billing date. If it is empty or equal, the billing date is used.
                        If sDataNFe <> String.Empty AndAlso sDataNFe <> _oData.DToS(drEmpresa("dta_faturamento")) Then
                            .AddWithValue("@DTAULTALTERACAO", sDataNFe)
                        Else
                            .AddWithValue("@DTAULTALTERACAO", _oData.DToS(drEmpresa("dta_faturamento")))
                        End If
                    End If
                End With

                If Me._adoSql.GenericReadSql(dtNFE, oComando, "nfe", Nothing, True) Then
                    If dtNFE.Rows.Count > 0 Then
                        ' The read is done, so the command switches to the generic connection for
                        ' the inserts. The insert text is set once, and clearing the parameters on
                        ' each pass makes every row bind only its own six values.
                        oComando.Connection = Conexao.GenericCommand.GenericConnection
                        oComando.CommandText = ClassCommand.InserirNfe
                        For i As Integer = 0 To dtNFE.Rows.Count - 1
                            With oComando.Parameters
                                .Clear()
                                .AddWithValue("@NRONFE", dtNFE.Rows(i).Item("NRO_NFE"))
                                .AddWithValue("@CODLOJA", dtNFE.Rows(i).Item("COD_LOJA"))
                                .AddWithValue("@STSNFE", dtNFE.Rows(i).Item("STS_NFE"))
                                .AddWithValue("@NROSERIE", dtNFE.Rows(i).Item("NRO_SERIE"))
                                .AddWithValue("@NROMODELO", dtNFE.Rows(i).Item("NRO_MODELO"))
                                .AddWithValue("@CODUSUARIOSISTEMA", dtNFE.Rows(i).Item("COD_USUARIO_SISTEMA"))
                            End With
                            Me._adoSql.GenericExecSqlNonQuery(oComando, True, False, True, True)
                        Next
                        ' The stored date moves forward to the billing date only after at least
                        ' one row was read and inserted, so the next run filters from that date.
                        If bRetorno Then
                            sDataNFe = _oData.DToS(drEmpresa("dta_faturamento"))

                            'gravar a data da auditoria  tb_Configuracao
                            Call Almevik.ProPublicas.Configuracao(Me, "NFE", "DATA", sDataNFe, Almevik.ProPublicas.ConfiguracaoEnum.Alfa, String.Empty, Almevik.ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "W")
                        End If

                    End If
                End If
            End If

        Catch ex As Exception
            Throw New Exception("SobeNfe" & ControlChars.NewLine & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' bStop True stops the timers and worker threads; False restarts them. _bMesmoBco chooses
    ''' between driving only IntegracaoTimer and driving EnvioTimer as well.
    ''' </summary>
    Private Sub StopThreads(ByVal bStop As Boolean)

        Try

            If _bMesmoBco Then

                If Not bStop Then

                    ' On restart, the integration timer runs only when _sTipo is not blank.
                    Me.IntegracaoTimer.Enabled = Not Me._sTipo.Trim = String.Empty

                Else

                    Me.IntegracaoTimer.Enabled = False

                End If

                If Me.IntegracaoTimer.Enabled Then

                    ' A 100 ms interval makes the first tick come almost at once after the timer
                    ' is enabled.
                    Me.IntegracaoTimer.Interval = 100

                End If

            Else

                If bStop Then

                    Me.EnvioTimer.Enabled = False
                    Me.IntegracaoTimer.Enabled = False

                Else

                    ' The restart path here enables only EnvioTimer; IntegracaoTimer is turned off
                    ' on stop but is not turned back on in this branch.
                    Me.EnvioTimer.Interval = 100
                    Me.EnvioTimer.Enabled = True

                End If

            End If

            If bStop Then

                ' Other threads are paused with "P" before the send and integration threads are
                ' aborted.
                Me.PauseResumeStopOutrasTH("P")

                If Not _bMesmoBco Then

                    If _thEnviaDados.IsAlive Then _thEnviaDados.Abort()

                    If _thEnviaDemanda.IsAlive Then _thEnviaDemanda.Abort()

                    'Envio segundo plano
                    If _thIntegracao.IsAlive Then _thIntegracao.Abort()

                Else

                    'Envio segundo plano
                    If Me._thIntegracao.IsAlive Then Me._thIntegracao.Abort()

                End If

            Else

                ' On restart the other threads are started again once the timers are set.
                Me.IniciarOutrasTH()

            End If

        Catch ex As Exception
            Throw New Exception("Erro StopThreads" & ControlChars.NewLine & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The range is passed on only when at least one date is non-empty and both the thread and the
    ''' integration object exist; otherwise the call does nothing.
    ''' </summary>
    Private Sub THSetarData(ByVal sDtInicio As String, ByVal sDtFim As String)

        If (sDtInicio <> String.Empty OrElse sDtFim <> String.Empty) AndAlso _thIntegracoes IsNot Nothing AndAlso _oIntegracoes IsNot Nothing Then

            _oIntegracoes.SetarKeyF6Datas(sDtInicio, sDtFim)

        End If

    End Sub

    ''' <summary>
    ''' Ranks the products of one line into ABC classes. drVlr holds the class bands in order, each
    ''' with its own share PER_ABC and a flag FLG_ABC. dTotal is the line's total sold value.
    ''' The SQL that updates the line's curve is appended to sbLinha.
    ''' </summary>
    Private Sub Valor(ByRef dtResult As DataTable, ByRef sbLinha As Text.StringBuilder, ByVal drProd() As DataRow, ByVal drVlr() As DataRow, ByVal dTotal As Decimal, ByVal sQtd As String, ByVal sVlr As String, ByVal sCodLinha As String)

        ' dVlrV is the running sold value inside the current band, and dPercSoma is that value as
        ' a percentage of dTotal. iInd indexes the current band in drVlr.
        Dim dVlrV As Decimal = 0.0
        Dim iInd As Integer = 0
        Dim dPerc As Decimal
        Dim dPercAux As Decimal
        Dim dPercSoma As Decimal
        Dim sFlgAbc As String = New String("")
        Dim dSoma As Decimal = 0


        Try

            ' The loop ends at the first product with zero sold value, so any product after it
            ' gets no class.
            For iProd As Integer = 0 To drProd.Length - 1

                'Somente aqueles itens que constam com valor vendido
                If drProd(iProd).Item("VLR_VENDIDO") = 0 Then Exit For

                dPerc = CDec(drVlr(iInd).Item("PER_ABC"))
                sFlgAbc = drVlr(iInd).Item("FLG_ABC")

                dVlrV += drProd(iProd).Item("VLR_VENDIDO")

                ' dPercAux keeps the previous share so the code can tell whether this product is
                ' the one that crosses the band limit.
                dPercAux = dPercSoma
                ' A zero dTotal is replaced by 1, so the share becomes 100 times the raw value.
                dPercSoma = (100 * dVlrV) / IIf(dTotal = 0, 1, dTotal)

                ' The share is clamped to the limit only on the step that crosses it. Example:
                ' PER_ABC 80, dTotal 1000, 700 summed so far (70%), a product of 150 gives 85%,
                ' which is clamped to 80 and keeps the product in this band. On the next product,
                ' dPercAux is already 80, so the crossing sends it to the next band.
                If dPercSoma > dPerc AndAlso dPercAux < dPerc Then

                    dPercSoma = dPerc

                End If

                ' A share of exactly 100 marks the last product. It gets the class and position in
                ' both slots, the line's curve update with "999999" is appended, and ranking
                ' stops. This is the only place that writes to sbLinha.
                If dPercSoma = 100 Then

                    Call Me.AdicionaProd(dtResult, drProd(iProd).Item("COD_PRODUTO"), sCodLoja, sFlgAbc, CStr(iProd + 1), sFlgAbc, CStr(iProd + 1), sCodLinha)

                    sbLinha.AppendLine(ClassCommand.UpdateCurvaLinha(sQtd, "999999", sVlr, "999999", sCodLinha, sCodLoja))

                    Exit For

                ElseIf dPercSoma <= dPerc OrElse dSoma = drProd(iProd).Item("VLR_VENDIDO") Then

                    'Buscar novo valor
                    dSoma = drProd(iProd).Item("VLR_VENDIDO")

                    ' Products that are not last get empty values in the first class and position
                    ' slots, plus the band flag and their 1-based position.
                    Me.AdicionaProd(dtResult, drProd(iProd).Item("COD_PRODUTO"), sCodLoja, String.Empty, String.Empty, sFlgAbc, iProd + 1, sCodLinha)

                Else

                    'Buscar novo valor e verificar se iInd  for menor do que o tamanho de drVlr
                    If iInd < drVlr.Length - 1 Then
                        iInd += 1
                    Else
                        iInd = iInd
                    End If
                    ' The running sum restarts from this product alone, so each band's share
                    ' counts from where that band begins, not from the top of the list.
                    dVlrV = 0

                    dPerc = CDec(drVlr(iInd).Item("PER_ABC"))
                    sFlgAbc = drVlr(iInd).Item("FLG_ABC")

                    dVlrV += drProd(iProd).Item("VLR_VENDIDO")

                    dPercSoma = (100 * dVlrV) / IIf(dTotal = 0, 1, dTotal)

                    'Controle anterior ao valor da soma do percentual
                    dSoma = drProd(iProd).Item("VLR_VENDIDO")

                    Me.AdicionaProd(dtResult, drProd(iProd).Item("COD_PRODUTO"), sCodLoja, String.Empty, String.Empty, sFlgAbc, iProd + 1, sCodLinha)

                End If

            Next

        Catch ex As Exception
            Throw New Exception("Valor" & ControlChars.NewLine & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Fills strvda from one sale row drCxm. strVenda is replaced on every call, strDados is
    ''' created only if missing and then added to, and strBrinde is set only under the mileage
    ''' conditions below and is never cleared. The function returns True whenever it returns,
    ''' because any failure is rethrown.
    ''' </summary>
    Private Function Venda(ByVal drCxm As DataRow, ByRef strvda As ClassEstrutura.Dados) As Boolean

        Dim sDadosVendas As String = New String("")
        Dim sKeyCliente As String = New String("")
        Dim sCodConsum As String = New String("")
        Dim dtConsult As New DataTable
        Dim dtVenda As New DataTable
        Dim strDados As New ClassEstrutura.TB_DADOS_VENDAS
        Dim bRet As Boolean
        Dim sFlagMilh As String = New String("")

        Try

            bRet = False
            sFlagMilh = "N"

            If strvda.strDados Is Nothing Then

                strvda.strDados = New List(Of ClassEstrutura.TB_DADOS_VENDAS)

            End If

            strvda.strVenda = New ClassEstrutura.TB_VENDAS

            With strvda.strVenda

                ' These three columns are read only when the row's table has them. Every other
                ' column is required, and a missing one raises an error that is rethrown.
                If drCxm.Table.Columns.IndexOf("KEY_ACESSO") >= 0 Then
                    .sKEY_ACESSO = drCxm("KEY_ACESSO").ToString()
                End If
                If drCxm.Table.Columns.IndexOf("NRO_FABRICACAO") >= 0 Then
                    .sNRO_FABRICACAO = drCxm("NRO_FABRICACAO").ToString()
                End If
                If drCxm.Table.Columns.IndexOf("NRO_CONTROLE") >= 0 Then
                    .sNRO_CONTROLE = drCxm("NRO_CONTROLE").ToString()
                End If
                ' The sale counts as a return when either STS_VENDA or STS_DEVOLUCAO is "D".
                If drCxm("STS_VENDA").ToString().Trim() = "D" OrElse drCxm("STS_DEVOLUCAO").ToString().Trim() = "D" Then
                    .sSTS_DEVOLUCAO = "D"
                Else
                    .sSTS_DEVOLUCAO = String.Empty
                End If
                .dVLR_TROCO = drCxm("VLR_TROCO")
                .dPER_DSC_CAIXA = CDec(drCxm("PER_DSC_CAIXA"))
                .dPER_FATURA = drCxm("PER_FATURA")
                ' CCF and COO are converted from trimmed text, so a blank or non-numeric value
                ' fails the whole sale.
                .iCCF = CInt(drCxm("CCF").ToString().Trim())
                .iCOO = CInt(drCxm("COO").ToString().Trim())
                .sCOD_CAIXA = drCxm("COD_CAIXA").ToString().Trim()
                .sCOD_ENTREGADOR = drCxm("COD_ENTREGADOR").ToString().Trim()
                .sCOD_CAIXA = drCxm("COD_CAIXA").ToString().Trim()
                .sCOD_LOJA = drCxm("COD_LOJA").ToString().Trim()
                .sDTA_HRA_VENDA = _oData.DToST(drCxm("DTA_HRA_VENDA"), False)
                .sFLG_COMISSAO = drCxm("FLG_COMISSAO").ToString().Trim()
                .sFLG_NOTA = drCxm("FLG_NOTA").ToString().Trim()
                .sFLG_TIPO = drCxm("FLG_TIPO").ToString().Trim()
                .sNRO_VENDA = drCxm("NRO_VENDA").ToString().Trim()
                .sSTS_VENDA = drCxm("STS_VENDA").ToString().Trim()
                .dVLR_TROCA = drCxm("VLR_TROCA")
                .dVLR_VENDA = CDec(drCxm("VLR_VENDA"))
                .sCOD_TERMINAL = drCxm("COD_TERMINAL").ToString().Trim()
                .sNRO_ORCAMENTO = drCxm("NRO_ORCAMENTO").ToString().Trim()

                ' Null optional dates become an empty string instead of a formatted date.
                If drCxm("DTA_ORCAMENTO") IsNot DBNull.Value Then
                    .sDTA_ORCAMENTO = _oData.DToST(drCxm("DTA_ORCAMENTO"), False)
                Else
                    .sDTA_ORCAMENTO = String.Empty
                End If
                If drCxm("DTA_LIBERADO") IsNot DBNull.Value Then
                    .sDTA_LIBERADO = _oData.DToST(drCxm("DTA_LIBERADO"), False)
                Else
                    .sDTA_LIBERADO = String.Empty
                End If
                If drCxm("DTA_RECEBIDO") IsNot DBNull.Value Then
                    .sDTA_RECEBIDO = _oData.DToST(drCxm("DTA_RECEBIDO"), False)
                Else
                    .sDTA_RECEBIDO = String.Empty
                End If
                .sCOD_USUARIO_LIBERADO = drCxm("COD_USUARIO_LIBERADO").ToString().Trim()
                .sCOD_USUARIO_RECEBIDO = drCxm("COD_USUARIO_RECEBIDO").ToString().Trim()
                .dVLR_FRETE = CDec(drCxm("VLR_FRETE"))
                .dPER_SERVICO = CDec(drCxm("PER_SERVICO"))
                .dVLR_SERVICO = CDec(drCxm("VLR_SERVICO"))
                .sCOD_TIPO_FRETE = drCxm("COD_TIPO_FRETE").ToString().Trim()
                .sFLG_TIPO_SERVICO = drCxm("FLG_TIPO_SERVICO").ToString().Trim()
                .iNRO_DIAS_PRAZO = CInt(drCxm("NRO_DIAS_PRAZO"))
                .iNRO_DIAS_ENTREGA = CInt(drCxm("NRO_DIAS_ENTREGA"))
                .dVLR_IMPOSTO = CDec(drCxm("VLR_IMPOSTO"))


                ' Note data is loaded only when IDE_NOTA is non-null and not blank. PreencheNota
                ' fills strNota and strItensNota.
                If drCxm("IDE_NOTA") IsNot DBNull.Value AndAlso CStr(drCxm("IDE_NOTA").ToString().Trim()) <> String.Empty Then

                    PreencheNota(CInt(drCxm("IDE_NOTA").ToString().Trim()), drCxm("COD_LOJA").ToString().Trim(), strvda.strNota, strvda.strItensNota)

                End If

            End With

            ' The command object shared by the form is reused here. The query filters by the
            ' form's sCodLoja, not by the row's COD_LOJA.
            _oComando.CommandText = ClassCommand.BuscaDados(drCxm("NRO_VENDA").ToString().Trim(), _oData.DToST(drCxm("DTA_HRA_VENDA"), False), sCodLoja, drCxm("STS_VENDA").ToString().Trim())

            If Me._adoSql.GenericReadSql(dtVenda, _oComando, "Dados", Nothing, True) Then

                If dtVenda.Rows.Count > 0 Then

                    For iv As Integer = 0 To dtVenda.Rows.Count - 1
                        strDados = New ClassEstrutura.TB_DADOS_VENDAS

                        ' Only rows flagged "I" decide the mileage flag. Rows with a consumer use
                        ' FLAG_MILHAGEM; rows without one use MILHA_PRINC.
                        If dtVenda.Rows(iv).Item("FLG_DADOS_VENDAS") = "I" Then

                            'Atribuir o valor de Milhagem
                            If dtVenda.Rows(iv).Item("COD_CONSUMIDOR").ToString() <> String.Empty Then

                                sFlagMilh = dtVenda.Rows(iv).Item("FLAG_MILHAGEM").ToString()

                            Else

                                sFlagMilh = dtVenda.Rows(iv).Item("MILHA_PRINC").ToString()

                            End If

                            'Somente a que for prinicipal da milhagem
                            sCodConsum = dtVenda.Rows(iv).Item("COD_CONSUMIDOR_RELAC").ToString()

                            ' A reward record is created only when mileage is "S" and _bFidelidade
                            ' is off. When several rows qualify, the last one overwrites the
                            ' earlier ones.
                            If sFlagMilh = "S" AndAlso Not _bFidelidade Then
                                'O tipo brinde é somente para o credito de milhagem
                                strvda.strBrinde = New ClassEstrutura.TB_BRINDE
                                strvda.strBrinde.sCod_Cliente = dtVenda.Rows(iv).Item("COD_CLIENTE").ToString().Trim()
                                strvda.strBrinde.sCod_Consumidor = sCodConsum
                            End If

                        End If

                        ' Every data row is added to strDados, whatever its flag.
                        strDados.sCOD_CLIENTE = dtVenda.Rows(iv).Item("COD_CLIENTE").ToString().Trim()
                        strDados.sCOD_CONSUMIDOR = dtVenda.Rows(iv).Item("COD_CONSUMIDOR").ToString().Trim()
                        strDados.sCOD_LOJA = dtVenda.Rows(iv).Item("COD_LOJA").ToString().Trim()
                        strDados.sDTA_HRA_VENDA = _oData.DToST(dtVenda.Rows(iv).Item("DTA_HRA_VENDA"), False)
                        strDados.sFLG_DADOS_VENDAS = dtVenda.Rows(iv).Item("FLG_DADOS_VENDAS").ToString().Trim()
                        strDados.sNRO_VENDA = dtVenda.Rows(iv).Item("NRO_VENDA").ToString().Trim()
                        strDados.sSTS_VENDA = dtVenda.Rows(iv).Item("STS_VENDA").ToString().Trim()
                        strDados.sNRO_CGCPF = dtVenda.Rows(iv).Item("NRO_CGCPF").ToString().Trim()

                        strvda.strDados.Add(strDados)

                    Next

                End If

            End If

            bRet = True

        Catch ex As Exception
            Throw New Exception("Erro Venda" & ControlChars.NewLine & ex.Message)
        End Try

        Return bRet

    End Function


#End Region


End Class
