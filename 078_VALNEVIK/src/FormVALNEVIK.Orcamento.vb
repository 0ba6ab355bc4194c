' Coordinates two background workers, an e-commerce worker and an integrations worker, and copies
' open quotes (orçamentos) from one database connection to another. The pause, resume and stop
' logic drives each worker through shared flags or a shared status field, then spins on the UI
' thread with DoEvents until the worker reports the requested state. The display handlers route
' worker messages into the form's logging methods. The quote copy runs in a fixed order: read the
' enabling setting, verify the write connection and then the read connection, select the quotes,
' and for each quote build one batch of INSERT statements from its header, items and prescription
' rows. Each batch is executed separately on the write command, so a failure in one quote does not
' stop the others.
Imports System.Text
Imports Integracao
Imports Almevik
Imports Conexao
Imports Auxiliares

Partial Public Class FormVALNEVIK
    Inherits System.Windows.Forms.Form

#Region "Pause / Resume / Stop"

    ''' <summary>
    ''' Applies one control code to each worker: "A" abort, "P" pause, "R" resume, "S" stop, and any
    ''' other value clears the pause and stop requests or sets the status back to on-line. Each
    ''' worker is touched only when both its object and its thread exist. The waiting loops have no
    ''' timeout. They end only when the worker's status changes, and they call DoEvents so the form
    ''' keeps processing messages, including re-entrant events, while it waits.
    ''' </summary>
    Private Sub PauseResumeStopOutrasTH(ByVal sState As String)

        Try

            '************************************************************************************************************
            If Not _oeCommerce Is Nothing Then

                If Not _theCommerce Is Nothing Then

                    Select Case sState
                        Case "A" 'Abort()

                            ' The abort is sent straight to the e-commerce thread object. No flag
                            ' is set and the code does not wait for the thread.
                            _theCommerce.Abort()

                        Case "P" 'Suspend()

                            ' bSuspend is a shared member reached through the type, so every
                            ' e-commerce instance sees this request.
                            clseCommerce.eCommerce.bSuspend = True

                            ' A worker that is already Stopped skips the wait; otherwise the loop
                            ' waits for Suspended, or leaves early if the worker stops while it
                            ' waits.
                            If Not _oeCommerce._tsStatus = clseCommerce.eCommerce.ThreadStatus.Stopped Then
                                While Not _oeCommerce._tsStatus = clseCommerce.eCommerce.ThreadStatus.Suspended
                                    System.Windows.Forms.Application.DoEvents()

                                    If _oeCommerce._tsStatus = clseCommerce.eCommerce.ThreadStatus.Stopped Then
                                        Exit While
                                    End If
                                End While
                            End If

                        Case "R" 'Resume()

                            ' Resuming only clears the shared flag and returns without waiting for
                            ' the worker to run again.
                            clseCommerce.eCommerce.bSuspend = False

                        Case "S" 'Stop

                            ' Stop raises both shared flags. The wait below ends when the worker
                            ' reports Suspended or Stopped, so control can return before the
                            ' worker has fully stopped.
                            clseCommerce.eCommerce.bSuspend = True
                            clseCommerce.eCommerce.bTerminar = True

                            If Not _oeCommerce._tsStatus = clseCommerce.eCommerce.ThreadStatus.Stopped Then
                                While Not _oeCommerce._tsStatus = clseCommerce.eCommerce.ThreadStatus.Suspended
                                    System.Windows.Forms.Application.DoEvents()

                                    If _oeCommerce._tsStatus = clseCommerce.eCommerce.ThreadStatus.Stopped Then
                                        Exit While
                                    End If
                                End While
                            End If

                        Case Else

                            ' An unrecognised code clears both requests, which has the same effect
                            ' on this worker as a resume.
                            clseCommerce.eCommerce.bSuspend = False
                            clseCommerce.eCommerce.bTerminar = False

                    End Select

                End If

            End If

            '************************************************************************************************************
            If Not _oIntegracoes Is Nothing Then
                ' The integrations worker is controlled through tsStatus, which this code writes
                ' as a command and then reads back as the worker's reported state.
                If Not _thIntegracoes Is Nothing Then

                    Select Case sState
                        ' Code "A" has no effect on the integrations worker.
                        Case "A" 'Abort()

                        Case "P" 'Suspend()

                            ' Writing Off_Line requests the pause; the loop then waits for the
                            ' worker to answer with Supenso_Offline.
                            _oIntegracoes.tsStatus = ClassIntegracoes.ThreadStatus.Off_Line

                            'Ini controle de Thread
                            While _oIntegracoes.tsStatus <> ClassIntegracoes.ThreadStatus.Supenso_Offline
                                ' The exit relies on the enum's numeric order: any status at or
                                ' above Evento_Executando ends the wait at once, whatever was
                                ' requested.
                                If _oIntegracoes.tsStatus >= ClassIntegracoes.ThreadStatus.Evento_Executando Then
                                    Exit While
                                End If

                                System.Windows.Forms.Application.DoEvents()

                                ' If the worker reports Sincronizado during the wait, the Off_Line
                                ' request is written again, so the pause is repeated until the
                                ' worker confirms it.
                                If _oIntegracoes.tsStatus = ClassIntegracoes.ThreadStatus.Sincronizado Then
                                    _oIntegracoes.tsStatus = ClassIntegracoes.ThreadStatus.Off_Line
                                End If

                                If _oIntegracoes.tsStatus = ClassIntegracoes.ThreadStatus.Supenso_Offline Then
                                    Exit While
                                End If
                            End While
                            'Fim controle de Thread

                        Case "R" 'Resume()

                            ' Writing On_Line requests the resume; the wait ends at Sincronizado,
                            ' or at any status at or above Evento_Executando.
                            _oIntegracoes.tsStatus = ClassIntegracoes.ThreadStatus.On_Line

                            'Ini controle de Thread
                            While _oIntegracoes.tsStatus <> ClassIntegracoes.ThreadStatus.Sincronizado
                                If _oIntegracoes.tsStatus >= ClassIntegracoes.ThreadStatus.Evento_Executando Then
                                    Exit While
                                End If

                                System.Windows.Forms.Application.DoEvents()
                            End While
                            'Fim controle de Thread

                        Case "S" 'Stop

                            ' Finalizando_Programa asks the worker to shut down; the wait ends
                            ' when it reports Programa_Finalizado or any status at or above
                            ' Evento_Executando.
                            _oIntegracoes.tsStatus = ClassIntegracoes.ThreadStatus.Finalizando_Programa

                            While Not _oIntegracoes.tsStatus = ClassIntegracoes.ThreadStatus.Programa_Finalizado
                                If _oIntegracoes.tsStatus >= ClassIntegracoes.ThreadStatus.Evento_Executando Then
                                    Exit While
                                End If

                                System.Windows.Forms.Application.DoEvents()
                            End While

                        Case Else

                            ' Any other code sets the worker back to On_Line and does not wait.
                            _oIntegracoes.tsStatus = ClassIntegracoes.ThreadStatus.On_Line

                    End Select

                End If
            End If


            '************************************************************************************************************

        Catch ex As Exception
            ' The error is rethrown with the state code added. Only the original message is
            ' carried over, not the inner exception.
            Throw New Exception("Erro PauseResumeStopOutrasTH(" & sState & ")" & vbNewLine & ex.Message)
        End Try

    End Sub

#End Region

#Region "Display"

    ''' <summary>
    ''' Handles e-commerce display events. Errors and debug-mode text go to GravaMsg unchanged.
    ''' Other text goes to the e-commerce log on a single line.
    ''' </summary>
    Private Sub onEventDisplay(ByVal sTexto As String, ByVal bErro As Boolean)
        Try

            ' When bErro is True, OrElse short-circuits and the debug flag is not read.
            If bErro OrElse _oeCommerce._bDebugDSV = True Then
                Me.GravaMsg(sTexto, False, False)
            Else
                ' On this path line feeds become spaces and carriage returns are removed, for
                ' example "Linha1" & CR & LF & "Linha2" becomes "Linha1 Linha2".
                Me.GravaEcommerce(If(_oeCommerce._bDebugDSV, sTexto, sTexto.Replace(Microsoft.VisualBasic.ChrW(10), " ").Replace(Microsoft.VisualBasic.ChrW(13), "")), False)
            End If

        Catch ex As Exception
            Throw New Exception("Erro onEventDisplay" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Integrations events are shown only when they are errors; any other text is dropped.
    ''' </summary>
    Private Sub onEventDisplayIntegracoes(ByVal sTexto As String, ByVal bErro As Boolean)
        Try

            If bErro Then
                Me.GravaMsg(sTexto, False, bErro)
            End If

        Catch ex As Exception
            Throw New Exception("Erro onEventDisplayIntegracoes" & vbNewLine & ex.Message)
        End Try
    End Sub

#End Region

#Region "Orcamento"

    ''' <summary>
    ''' Copies open quotes in the date range sDtaIni to sDtaFinal, reading with _oComando and
    ''' writing with _oComandoGrava. Unlike the methods above, this one logs its exceptions and does
    ''' not rethrow them.
    ''' </summary>
    Private Sub Orcamento(ByVal sDtaIni As String, ByVal sDtaFinal As String)

        Dim dt As New DataTable
        Dim dti As New DataTable
        Dim sHAUTO As New String(String.Empty)
        Dim sExpedicao As New String(String.Empty)
        Dim sSQL As New StringBuilder
        Dim oOrcamento As New Almevik.ClassEstrutura.TB_ORCAMENTOS
        Dim oItensOrc As New Almevik.ClassEstrutura.TB_ITENS_ORCAMENTO
        Dim bOk As Boolean
        Dim bOkConn As Boolean
        Dim oSRServer As Conexao.Util.Server = Nothing

        Dim oItensReceita As ClassEstrutura.TB_ITENS_RECEITA

        Try

            ' Reads the "GERAL" / "Grava Orcamento" setting for the current store into sHAUTO.
            ' Only "S", in either case, enables the copy.
            Call ProPublicas.Configuracao(Me, "GERAL", "Grava Orcamento", sHAUTO, ProPublicas.ConfiguracaoEnum.Fronte, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.ADOSeven, "R")

            If sHAUTO.ToUpper = "S" Then

                GravaInfo("Verificando Conexao Orcamento.", False)
                ' The write connection is checked first; the read connection is checked only if
                ' that check succeeds.
                bOkConn = ProPublicas.VerDadosInicial(Me, oSRServer, _oComandoGrava.Connection, True, False, ProPublicas.sCodLoja, True, False, False, Auxiliares.Auxiliar.TipoConexao.ADOAuto, False)

                If bOkConn = True Then
                    ' oSRServer is cleared so the second check starts without the server data from
                    ' the first.
                    oSRServer = Nothing
                    bOkConn = ProPublicas.VerDadosInicial(Me, oSRServer, _oComando.Connection, False, False, ProPublicas.sCodLoja, False, False, False, Auxiliares.Auxiliar.TipoConexao.ADOSeven, False)
                End If

                If bOkConn Then
                    GravaInfo("Verificando Orçamento.", False)

                    ' An empty start date falls back to the company's DTA_FATURAMENTO, converted
                    ' by DToST; sDtaFinal is passed through as given.
                    If sDtaIni = String.Empty Then
                        sDtaIni = _oData.DToST(Publicas.drEmpresa("DTA_FATURAMENTO"), False)
                    End If

                    'PEGA OS DADOS DO ARQUIVO INI PARA SABER SE INCLUI UM ORCAMENTO POR EXPEDICAO
                    Publicas.objINI.VarInis("Orcamento", "Expedicao", sExpedicao, CurDir() & "\valnevik.ini", "R")

                    'VERIFICA SE EXISTE ORCAMENTOS EM ABERTO PARA A DATA INFORMADA
                    _oComando.CommandText = ClassCommand.SelectOrcamento(ProPublicas.sCodLoja, sDtaIni, sDtaFinal, sExpedicao)
                    ' A failed read and an empty result both lead to the "no open quote" message
                    ' below.
                    If _adoSql.GenericReadSql(dt, _oComando, "Orcamento", Nothing, True) AndAlso dt.Rows.Count > 0 Then

                        'PERCORRE TODOS OS ORCAMENTOS REGISTRADO NA TAB. DE ORC.
                        For i As Integer = 0 To dt.Rows.Count - 1

                            ' The progress index is zero-based, so the first quote is shown as
                            ' "Orçamento 0".
                            GravaInfo("Orçamento " & i, False)

                            ' A fresh header object for each quote keeps values from the previous
                            ' row from leaking into this one.
                            bOk = False
                            oOrcamento = New Almevik.ClassEstrutura.TB_ORCAMENTOS

                            With dt.Rows(i)
                                oOrcamento.sCOD_ATENDENTE = .Item("COD_ATENDENTE").ToString
                                oOrcamento.sCOD_CLIENTE = .Item("COD_CLIENTE").ToString
                                oOrcamento.sCOD_DEPENDENTE = .Item("COD_DEPENDENTE").ToString
                                oOrcamento.sCOD_ENTREGADOR = .Item("COD_ENTREGADOR").ToString
                                oOrcamento.sCOD_LOJA = .Item("COD_LOJA").ToString
                                oOrcamento.sCOD_PBM = .Item("COD_PBM").ToString
                                oOrcamento.sCOD_TERMINAL = .Item("COD_TERMINAL").ToString
                                oOrcamento.sCOD_TIPO_DESCONTO = .Item("COD_TIPO_DESCONTO").ToString
                                oOrcamento.sDSC_ARQUIVO = .Item("DSC_ARQUIVO").ToString
                                oOrcamento.sDSC_COMPROVANTE = .Item("DSC_COMPROVANTE").ToString
                                oOrcamento.sDSC_MAQUINA = .Item("DSC_MAQUINA").ToString
                                oOrcamento.sDSC_OBSERVACAO = .Item("DSC_OBSERVACAO").ToString
                                oOrcamento.sDSC_REFERENCIA = .Item("DSC_REFERENCIA").ToString
                                oOrcamento.sDSC_VEICULO = .Item("DSC_VEICULO").ToString
                                ' DTA_DOWN may be null and then becomes an empty string.
                                ' DTA_ORCAMENTO is converted without a null check.
                                If .Item("DTA_DOWN") Is DBNull.Value Then
                                    oOrcamento.sDTA_DOWN = String.Empty
                                Else
                                    oOrcamento.sDTA_DOWN = _oData.DToST(.Item("DTA_DOWN"), False)
                                End If
                                oOrcamento.sDTA_ORCAMENTO = _oData.DToST(.Item("DTA_ORCAMENTO"), False)
                                oOrcamento.sFLG_EXPEDICAO = .Item("FLG_EXPEDICAO").ToString
                                oOrcamento.sFLG_IMPRESSAO = .Item("FLG_IMPRESSAO").ToString
                                oOrcamento.sNRO_AUTORIZACAO = .Item("NRO_AUTORIZACAO").ToString
                                oOrcamento.sNRO_CARTAO = .Item("NRO_CARTAO").ToString
                                oOrcamento.sNRO_DAV = .Item("NRO_DAV").ToString
                                oOrcamento.sNRO_GERADO = .Item("NRO_GERADO").ToString
                                oOrcamento.sNRO_ORCAMENTO = .Item("NRO_ORCAMENTO").ToString
                                oOrcamento.sNRO_PEDIDO = .Item("NRO_PEDIDO").ToString
                                oOrcamento.sPBM_AUX1 = .Item("PBM_AUX1").ToString
                                oOrcamento.sPBM_AUX2 = .Item("PBM_AUX2").ToString
                                oOrcamento.sSTS_ORCAMENTO = .Item("STS_ORCAMENTO").ToString
                                oOrcamento.sTIP_PAGAMENTO = .Item("TIP_PAGAMENTO").ToString
                                ' These numeric fields are assigned directly from the row. A
                                ' DBNull in any of them raises a conversion error, which the outer
                                ' handler catches, and that ends the whole run, not just this
                                ' quote.
                                oOrcamento.dPER_DESCONTO = .Item("PER_DESCONTO")
                                oOrcamento.dPER_SERVICO = .Item("PER_SERVICO")
                                oOrcamento.dVLR_SERVICO = .Item("VLR_SERVICO")
                                oOrcamento.dVLR_ORCAMENTO = .Item("VLR_ORCAMENTO")
                                oOrcamento.dVLR_TROCA = .Item("VLR_TROCA")
                                oOrcamento.dVLR_TROCO = .Item("VLR_TROCO")
                                oOrcamento.iCCF = .Item("CCF")
                                oOrcamento.iCOO = .Item("COO")
                                oOrcamento.iNRO_DIAS_PRAZO = .Item("NRO_DIAS_PRAZO")
                                oOrcamento.iNRO_DIAS_ENTREGA = .Item("NRO_DIAS_ENTREGA")

                            End With

                            'CRIA ARQUIVO DE COMANDO PARA GRAVACAO
                            sSQL.Clear()
                            ' The builder is cleared before this, so each quote gets its own
                            ' batch, and the header insert comes first, ahead of its item and
                            ' prescription inserts.
                            sSQL.AppendLine(ClassCommand.InsertOrcamentos(oOrcamento))

                            'PEGA O PRODUTOS DO ORCAMENTO
                            _oComando.CommandText = ClassCommand.SelectItensOrc(oOrcamento.sCOD_LOJA, oOrcamento.sNRO_ORCAMENTO, oOrcamento.sDTA_ORCAMENTO)
                            ' A new table is used so rows from the previous quote's read don't
                            ' accumulate.
                            dti = New DataTable
                            If _adoSql.GenericReadSql(dti, _oComando, "Itens", Nothing, True) Then
                                ' The batch is executed only inside this branch, so a quote whose
                                ' item read fails or returns no rows is not written at all, header
                                ' included.
                                If dti.Rows.Count > 0 Then

                                    For x As Integer = 0 To dti.Rows.Count - 1
                                        oItensOrc = New Almevik.ClassEstrutura.TB_ITENS_ORCAMENTO

                                        With dti.Rows(x)

                                            oItensOrc.dPER_DESC_1 = .Item("PER_DESC_1")
                                            oItensOrc.dPER_DESC_2 = .Item("PER_DESC_2")
                                            oItensOrc.dPER_DESC_3 = .Item("PER_DESC_3")
                                            oItensOrc.dQTD_ATENDIDO = .Item("QTD_ATENDIDO")
                                            oItensOrc.dQTD_PEDIDO = .Item("QTD_PEDIDO")
                                            oItensOrc.dVLR_DESC_1 = .Item("VLR_DESC_1")
                                            oItensOrc.dVLR_DESC_2 = .Item("VLR_DESC_2")
                                            oItensOrc.dVLR_DESC_3 = .Item("VLR_DESC_3")
                                            oItensOrc.dVLR_ITEM = .Item("VLR_ITEM")
                                            oItensOrc.dVLR_LIMITE = .Item("VLR_LIMITE")
                                            oItensOrc.dVLR_LIQUIDO = .Item("VLR_LIQUIDO")
                                            oItensOrc.dVLR_REEMBOLSO = .Item("VLR_REEMBOLSO")
                                            oItensOrc.sCOD_ADMINISTRADOR = .Item("COD_ADMINISTRADOR").ToString
                                            oItensOrc.sCOD_LOJA = .Item("COD_LOJA").ToString
                                            oItensOrc.sCOD_PRODUTO = .Item("COD_PRODUTO").ToString
                                            oItensOrc.sCOD_PROMOCAO = .Item("COD_PROMOCAO").ToString
                                            oItensOrc.sCOD_VENDEDOR = .Item("COD_VENDEDOR").ToString
                                            oItensOrc.sDSC_ADMINISTRACAO = .Item("DSC_ADMINISTRACAO").ToString
                                            oItensOrc.sDSC_OPERADORA = .Item("DSC_OPERADORA").ToString
                                            oItensOrc.sDSC_PRODUTO = .Item("DSC_PRODUTO").ToString
                                            ' Each optional item date becomes an empty string when
                                            ' the column is null; otherwise it is converted with
                                            ' DToST.
                                            If .Item("DTA_DURACAO") IsNot DBNull.Value Then
                                                oItensOrc.sDTA_DURACAO = _oData.DToST(.Item("DTA_DURACAO"), False)
                                            Else
                                                oItensOrc.sDTA_DURACAO = String.Empty
                                            End If
                                            If .Item("DTA_FABRICACAO") IsNot DBNull.Value Then
                                                oItensOrc.sDTA_FABRICACAO = _oData.DToST(.Item("DTA_FABRICACAO"), False)
                                            Else
                                                oItensOrc.sDTA_FABRICACAO = String.Empty
                                            End If
                                            If .Item("DTA_ORCAMENTO") IsNot DBNull.Value Then
                                                oItensOrc.sDTA_ORCAMENTO = _oData.DToST(.Item("DTA_ORCAMENTO"), False)
                                            Else
                                                oItensOrc.sDTA_ORCAMENTO = String.Empty
                                            End If
                                            If .Item("DTA_TRANSACAO") IsNot DBNull.Value Then
                                                oItensOrc.sDTA_TRANSACAO = _oData.DToST(.Item("DTA_TRANSACAO"), False)
                                            Else
                                                oItensOrc.sDTA_TRANSACAO = String.Empty
                                            End If
                                            If .Item("DTA_TROCA") IsNot DBNull.Value Then
                                                oItensOrc.sDTA_TROCA = _oData.DToST(.Item("DTA_TROCA"), False)
                                            Else
                                                oItensOrc.sDTA_TROCA = String.Empty
                                            End If
                                            If .Item("DTA_VENCIMENTO") IsNot DBNull.Value Then
                                                oItensOrc.sDTA_VENCIMENTO = _oData.DToST(.Item("DTA_VENCIMENTO"), False)
                                            Else
                                                oItensOrc.sDTA_VENCIMENTO = String.Empty
                                            End If
                                            oItensOrc.sFLG_OPERACAO = .Item("FLG_OPERACAO").ToString
                                            oItensOrc.sIDE_SEQFIS = .Item("IDE_SEQFIS").ToString
                                            oItensOrc.sNRO_AUTORIZACAO = .Item("NRO_AUTORIZACAO").ToString
                                            oItensOrc.sNRO_CARTAO = .Item("NRO_CARTAO").ToString
                                            oItensOrc.sNRO_LOTE = .Item("NRO_LOTE").ToString
                                            oItensOrc.sNRO_NSU = .Item("NRO_NSU").ToString
                                            oItensOrc.sNRO_ORCAMENTO = .Item("NRO_ORCAMENTO").ToString
                                            oItensOrc.sNRO_TROCA = .Item("NRO_TROCA").ToString
                                            oItensOrc.sSTS_ITEM_ORCAMENTO = .Item("STS_ITEM_ORCAMENTO").ToString
                                            oItensOrc.sSTS_PBM = .Item("STS_PBM").ToString

                                        End With

                                        'CRIA ARQUIVO DE COMANDO PARA GRAVACAO (ITENS)
                                        sSQL.AppendLine(ClassCommand.InsertItensOrc(oItensOrc))

                                    Next

                                    'PEGA DADOS DA RECEITA
                                    _oComando.CommandText = ClassCommand.SelectItensReceita(oOrcamento.sCOD_LOJA, oOrcamento.sNRO_ORCAMENTO, oOrcamento.sDTA_ORCAMENTO)
                                    dti = New DataTable
                                    If _adoSql.GenericReadSql(dti, _oComando, "Itens", Nothing, True) Then
                                        If dti.Rows.Count > 0 Then

                                            For x As Integer = 0 To dti.Rows.Count - 1

                                                With dti.Rows(x)

                                                    ' A null DTA_RECEITA converts to an empty string, so
                                                    ' rows without a prescription date add no insert to
                                                    ' the batch.
                                                    If .Item("DTA_RECEITA").ToString = String.Empty Then
                                                        Continue For
                                                    End If

                                                    oItensReceita = New ClassEstrutura.TB_ITENS_RECEITA

                                                    oItensReceita.sBAIRRO = .Item("BAIRRO").ToString
                                                    oItensReceita.sCOD_CID = .Item("COD_CID").ToString
                                                    oItensReceita.sCOD_CLIENTE = .Item("COD_CLIENTE").ToString
                                                    oItensReceita.sCOD_DEPENDENTE = .Item("COD_DEPENDENTE").ToString
                                                    oItensReceita.sCOD_LOJA = .Item("COD_LOJA").ToString
                                                    oItensReceita.sCOD_ORGAO = .Item("COD_ORGAO").ToString
                                                    oItensReceita.sCOD_PRODUTO = .Item("COD_PRODUTO").ToString
                                                    oItensReceita.sCOD_TIPO_DOCUMENTO = .Item("COD_TIPO_DOCUMENTO").ToString
                                                    oItensReceita.sCOD_UF = .Item("COD_UF").ToString
                                                    oItensReceita.sDSC_COMPRADOR = .Item("DSC_COMPRADOR").ToString
                                                    oItensReceita.sDSC_NOTIFICACAO = .Item("DSC_NOTIFICACAO").ToString
                                                    oItensReceita.sDSC_OBSERVACAO = .Item("DSC_OBSERVACAO").ToString
                                                    oItensReceita.sDSC_PACIENTE = .Item("DSC_PACIENTE").ToString
                                                    oItensReceita.sDTA_ORCAMENTO = _oData.DToST(.Item("DTA_ORCAMENTO"), False)
                                                    oItensReceita.sDTA_RECEITA = _oData.DToST(.Item("DTA_RECEITA"), False)
                                                    oItensReceita.sFLG_PROLONGADO = .Item("FLG_PROLONGADO").ToString
                                                    oItensReceita.sFLG_SEXO = .Item("FLG_SEXO").ToString
                                                    oItensReceita.sMUNICIPIO = .Item("MUNICIPIO").ToString
                                                    oItensReceita.sNOME_LOGRADOURO = .Item("NOME_LOGRADOURO").ToString
                                                    oItensReceita.sNRO_CEP = .Item("NRO_CEP").ToString
                                                    oItensReceita.sNRO_CRM = .Item("NRO_CRM").ToString
                                                    oItensReceita.sNRO_DOCUMENTO = .Item("NRO_DOCUMENTO").ToString
                                                    oItensReceita.sNRO_FONE = .Item("NRO_FONE").ToString
                                                    oItensReceita.sNRO_IDADE = .Item("NRO_IDADE").ToString
                                                    oItensReceita.sNRO_IMOVEL = .Item("NRO_IMOVEL").ToString
                                                    oItensReceita.sNRO_ORCAMENTO = .Item("NRO_ORCAMENTO").ToString
                                                    ' As with the header, these numeric columns are
                                                    ' assigned directly, so a DBNull here also ends the
                                                    ' run through the outer handler.
                                                    oItensReceita.dQTD_RECEITA = .Item("QTD_RECEITA")
                                                    oItensReceita.iIDE_RECEITA = .Item("IDE_RECEITA")
                                                    oItensReceita.iIDE_SEQFIS = .Item("IDE_SEQFIS")

                                                End With

                                                'CRIA ARQUIVO DE COMANDO PARA GRAVACAO (ITENS RECEITA)
                                                sSQL.AppendLine(ClassCommand.InsertItensReceita(oItensReceita))

                                            Next

                                        End If
                                    End If


                                    'EXECUTA O COMANDO DE GRAVACAO
                                    If Not sSQL.ToString = String.Empty Then
                                        ' The whole batch, one header insert followed by its item
                                        ' and prescription inserts, goes to the write connection
                                        ' as a single command text.
                                        _oComandoGrava.CommandText = sSQL.ToString & vbNewLine
                                        If Not _adoSql.GenericExecSqlNonQuery(_oComandoGrava, True, bOk, True, True) Then
                                            ' A failed write is logged with the quote number, and
                                            ' the loop moves on to the next quote.
                                            Me.GravaMsg("Não Foi Possivel Gravar Orcamento " & oOrcamento.sNRO_ORCAMENTO, False, True)
                                        End If
                                    End If

                                End If
                            End If

                        Next

                    Else
                        Me.GravaMsg("Não Existe Orçamento em Aberto.", False, True)
                        ' When no quote is found, the calling thread is paused for one second
                        ' before the run continues to the final message.
                        System.Threading.Thread.Sleep(1000)
                    End If

                End If

                ' This message is written whenever the setting is "S", including when a connection
                ' check failed and no quotes were read.
                Me.GravaMsg("Orçamento Finalizado.", False, False)

            End If


        Catch ex As Exception
            ' Any exception, including a column conversion error, ends the run at the quote being
            ' processed, and only its message is logged.
            Me.GravaMsg("Erro Orcamento" & vbNewLine & ex.Message, False, True)
        End Try

    End Sub

#End Region

End Class
