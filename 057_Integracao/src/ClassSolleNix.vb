' Sends a store's sales items, purchase items, payables and stock to a remote API as JSON batches,
' and records in an INI file which records were delivered so they are not sent again. Executar is
' called repeatedly; a private due time decides whether anything runs, and for the upload role
' ExecutarUP runs UP_Vendas, UP_Compras, UP_ContasPagar and UP_Estoque in that order. Each UP_
' method picks a day range, clears or prunes INI markers through VerificarControleDiario, queries
' rows, and skips rows whose key ControlarINI reports as "O". It hands each batch to an Enviar
' method, which posts it and writes "O" for every key sent. The date range fields are shared: a
' manual range from the owning ClassIntegracoes list is kept for all four steps and cleared
' afterwards; otherwise each step narrows the range to its own last movement day.
Imports Auxiliares.Publicas
Imports Integracao.Integracoes.ClassPublicas

Public Class ClassSolleNix
    ''' <summary>
    ''' Default upload interval in seconds (7200 s, two hours), written into
    ''' oIntegracoesDados.TimeOutUP by IniciarNovoTimer when that value is zero.
    ''' </summary>
    Private Const cstiTimeOutUP As Integer = 7200
    ''' <summary>
    ''' Default download interval in seconds, applied the same way to TimeOutDN.
    ''' </summary>
    Private Const cstiTimeOutDN As Integer = 30

    Private oClassIntegracoes As ClassIntegracoes
    Private oIntegracoesDados As ClassIntegracoes.IntegracoesAtivas
    Private oIntegracoesDadosProdutos As List(Of ClassIntegracoes.IntegracoesDadosProdutos)
    ''' <summary>
    ''' Performs the actual post of the JSON built in the Enviar methods; it is created once in the
    ''' constructor from the same integration record.
    ''' </summary>
    Private oClassSolleNixAPI As ClassSolleNixAPI
    Private oJSON As Auxiliares.clsXMLJSonClass
    ''' <summary>
    ''' Path of the INI holding one section per kind of data and day with the keys already sent,
    ''' plus a "Geral" section listing those sections; ControlarINI, the Enviar methods and
    ''' VerificarControleDiario all read or write it.
    ''' </summary>
    Private FileINIInt As String
    Private FileClientesTXT As String
    ''' <summary>
    ''' "U" selects the upload path in Executar, IsTimeOut and IniciarNovoTimer, and "D" the
    ''' download path; any other value is treated as download by Executar and IsTimeOut, but
    ''' IniciarNovoTimer never moves its due time forward.
    ''' </summary>
    Private sQuemChama As String
    ''' <summary>
    ''' Moment after which the next run is due; IsTimeOut compares it with the clock.
    ''' </summary>
    Private dTimerTH As Date
    ''' <summary>
    ''' Day strings in objDATA.DToS form; ExecutarUP and the UP_ methods read and overwrite them in
    ''' turn, so their values depend on call order.
    ''' </summary>
    Private prDtMovimento As String
    Private prDtInicio As String
    Private prDtFim As String

    ''' <summary>
    ''' Overwritten by UP_Vendas, UP_Compras and UP_ContasPagar with the movement day each one
    ''' found, so after a run it holds the value from the last of them that reached that step.
    ''' </summary>
    Public Property DtMovimento As String
        Get
            Return prDtMovimento
        End Get
        Set(value As String)
            prDtMovimento = value
        End Set
    End Property

    Public Property DtInicio As String
        Get
            Return prDtInicio
        End Get
        Set(value As String)
            prDtInicio = value
        End Set
    End Property

    Public Property DtFim As String
        Get
            Return prDtFim
        End Get
        Set(value As String)
            prDtFim = value
        End Set
    End Property

    ''' <summary>
    ''' Stores the shared integration objects, builds the API client and derives both file paths
    ''' from PathIntegracao and the integration's Descricao. The due time starts at the current
    ''' moment, so the first Executar call normally finds it passed and runs at once when the
    ''' matching interval is positive.
    ''' </summary>
    Public Sub New(psQuemChama As String, poClassIntegracoes As ClassIntegracoes, poIntegracaoDados As ClassIntegracoes.IntegracoesAtivas, poIntegracoesDadosProdutos As List(Of ClassIntegracoes.IntegracoesDadosProdutos))
        sQuemChama = psQuemChama
        oClassIntegracoes = poClassIntegracoes
        oIntegracoesDados = poIntegracaoDados
        oIntegracoesDadosProdutos = poIntegracoesDadosProdutos
        oClassSolleNixAPI = New ClassSolleNixAPI(oClassIntegracoes, oIntegracoesDados)
        FileINIInt = IO.Path.Combine(oClassIntegracoes.PathIntegracao, oIntegracoesDados.Descricao) + ".ini"
        FileClientesTXT = IO.Path.Combine(oClassIntegracoes.PathIntegracao, oIntegracoesDados.Descricao) + "_ClientesTXT.txt"
        prDtMovimento = ""
        prDtInicio = ""
        prDtFim = ""
        dTimerTH = Date.Now
    End Sub

    ''' <summary>
    ''' Returns an item's commission value from its DataRow and hands back the applied percentage
    ''' through dPer_Comissao. The first matching rule wins: flg_produto_quantidade "S"; a positive
    ''' per_responsavel; flg_sobre_promocao "N" with a positive per_desc_3 (zero commission); a
    ''' positive per_endereco; a positive per_margem; a positive per_desconto; and finally
    ''' vl_perc_comissao alone. Any failure is rethrown with the method name prefixed to the
    ''' message.
    ''' </summary>
    Private Function CalcularComissao(oRow As DataRow, ByRef dPer_Comissao As Double) As Double
        Dim dVlr_LiquidoItem As Double = 0, dVlr_Comissao As Double = 0, dPer_Desconto As Double
        dPer_Comissao = 0
        Try
            dVlr_LiquidoItem = oRow("vlr_liquido")
            dPer_Comissao = oRow("vl_perc_comissao")
            dPer_Desconto = oRow("per_desconto")
            Dim iQtd_Pedido As Integer = oRow("qtd_pedido")
            If oRow("flg_produto_quantidade").ToString.Trim = "S" Then
                ' Straight percentage of the net value: vlr_liquido 50 at 10 percent gives 5.
                dVlr_Comissao = (dVlr_LiquidoItem * dPer_Comissao) / 100
            ElseIf oRow("per_responsavel") > 0 Then
                dPer_Comissao = oRow("per_responsavel")
                dVlr_Comissao = (dVlr_LiquidoItem * dPer_Comissao) / 100
            ElseIf oRow("flg_sobre_promocao").ToString.Trim = "N" AndAlso oRow("per_desc_3") > 0 Then
                dVlr_Comissao = 0
            ElseIf oRow("per_endereco") > 0 Then
                dPer_Comissao = oRow("per_endereco")
                ' Dividing by iQtd_Pedido and multiplying back gives the same value as vlr_liquido
                ' * percent / 100: net 50, quantity 2 and per_endereco 10 give 25 * 10 / 100 * 2 =
                ' 5.
                dVlr_Comissao = ((((dVlr_LiquidoItem / iQtd_Pedido) * oRow("per_endereco")) / 100) * iQtd_Pedido)
            ElseIf oRow("per_margem") > 0 Then
                dPer_Comissao = oRow("per_margem")
                dVlr_Comissao = ((((dVlr_LiquidoItem / iQtd_Pedido) * oRow("per_margem")) / 100) * iQtd_Pedido)
            ElseIf dPer_Desconto > 0 Then
                ' The plain commission is reduced by per_desconto percent of itself: net 50,
                ' quantity 2, percentage 10 and discount 20 give 5 - 1 = 4.
                dVlr_Comissao = (((dVlr_LiquidoItem / iQtd_Pedido) * (dPer_Comissao)) / 100) * iQtd_Pedido - (((((dVlr_LiquidoItem / iQtd_Pedido) * (dPer_Comissao)) / 100) * iQtd_Pedido) * dPer_Desconto) / 100
            Else
                dVlr_Comissao = (((dVlr_LiquidoItem / iQtd_Pedido) * (dPer_Comissao)) / 100) * iQtd_Pedido
            End If
        Catch ex As Exception
            Throw New Exception("CalcularComissao: " & vbNewLine & ex.Message)
        Finally
            ' Runs on every exit, including a throw, so a zero or negative commission, such as the
            ' promotional exclusion, always reports percentage 0; UP_Vendas then sends neither
            ' commission field.
            If dVlr_Comissao <= 0 Then dPer_Comissao = 0
        End Try
        Return dVlr_Comissao
    End Function

    ''' <summary>
    ''' Reads, through objINI.VarInis in RW mode, the value under sChave in the section "sFuncao
    ''' sSecao", with sRet starting as sDefault. Callers pass the movement day as sSecao and treat
    ''' "O" as already sent. The first call also records that section name as a key in "Geral" with
    ''' value "V", and VerificarControleDiario walks that list to prune or delete sections. A null
    ''' result is returned as "".
    ''' </summary>
    Public Function ControlarINI(sSecao As String, sFuncao As String, sChave As String, sDefault As String) As String
        Dim sRet As String = sDefault
        objINI.VarInis("Geral", sFuncao & " " & sSecao, "V", Me.FileINIInt, "RW")
        objINI.VarInis(sFuncao & " " & sSecao, sChave, sRet, Me.FileINIInt, "RW")
        Return If(sRet, "")
    End Function

    ''' <summary>
    ''' Serializes the purchase batch and posts it. Only when PostDados returns True is each
    ''' id_compra written as "O" in the section "sSecao sData", which is the same section and key
    ''' UP_Compras checked through ControlarINI. A failed or empty post therefore leaves the rows
    ''' unmarked, to be tried again on the next run. Errors are displayed, not rethrown.
    ''' </summary>
    Public Sub EnviarDadosCompra(oEnvio_dados_compras As ClassEnvioSolleNix.Dados_Compras, sSecao As String, sData As String)
        Dim sJSON As String
        Try
            sJSON = oEnvio_dados_compras.ToJson
            sJSON = If(sJSON, "")
            If sJSON <> String.Empty Then
                If oClassSolleNixAPI.PostDados(sJSON) Then
                    ' Marking happens after the whole batch is accepted, so a batch is either
                    ' fully marked or not marked at all.
                    For Each oDado As ClassEnvioSolleNix.Dados_Compras.Dado In oEnvio_dados_compras.dados
                        objINI.VarInis(sSecao & " " & sData, oDado.id_compra, "O", Me.FileINIInt, "W")
                    Next
                End If
            End If
        Catch ex As Exception
            oClassIntegracoes.onDisplayMessageClasses("SolleNix-EnviarDadosCompra:  " & vbNewLine & ex.Message, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same post-then-mark flow for payables; the key written is IdControleWelsarel, which
    ''' UP_ContasPagar builds from the status plus the title key, matching the sID2 it checks.
    ''' </summary>
    Public Sub EnviarDadosContasPagar(oEnvio_dados_contaspagar As ClassEnvioSolleNix.Dados_Contas_Pagar, sSecao As String, sData As String)
        Dim sJSON As String
        Try
            sJSON = oEnvio_dados_contaspagar.ToJson
            sJSON = If(sJSON, "")
            If sJSON <> String.Empty Then
                If oClassSolleNixAPI.PostDados(sJSON) Then
                    For Each oDado As ClassEnvioSolleNix.Dados_Contas_Pagar.Dado In oEnvio_dados_contaspagar.dados
                        objINI.VarInis(sSecao & " " & sData, oDado.IdControleWelsarel, "O", Me.FileINIInt, "W")
                    Next
                End If
            End If
        Catch ex As Exception
            oClassIntegracoes.onDisplayMessageClasses("SolleNix-EnviarDadosContasPagar:  " & vbNewLine & ex.Message, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow for stock; the key is cod_barra, which UP_Estoque fills with cod_produto, the key
    ''' it checks per product for the day in sDtFatat.
    ''' </summary>
    Public Sub EnviarDadosEstoque(oEnvio_dados_estoque As ClassEnvioSolleNix.Dados_Estoque, sSecao As String, sDtFatat As String)
        Dim sJSON As String
        Try
            sJSON = oEnvio_dados_estoque.ToJson
            sJSON = If(sJSON, "")
            If sJSON <> String.Empty Then
                If oClassSolleNixAPI.PostDados(sJSON) Then
                    For Each oDado As ClassEnvioSolleNix.Dados_Estoque.Dado In oEnvio_dados_estoque.dados
                        objINI.VarInis(sSecao & " " & sDtFatat, oDado.cod_barra, "O", Me.FileINIInt, "W")
                    Next
                End If
            End If
        Catch ex As Exception
            oClassIntegracoes.onDisplayMessageClasses("SolleNix-EnviarDadosEstoque:  " & vbNewLine & ex.Message, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow for sales; the key is id_vendas, equal to the sID UP_Vendas built and checked for
    ''' that row.
    ''' </summary>
    Public Sub EnviarDadosVenda(oEnvio_dados_venda As ClassEnvioSolleNix.Dados_Venda, sSecao As String, sData As String)
        Dim sJSON As String
        Try
            sJSON = oEnvio_dados_venda.ToJson
            sJSON = If(sJSON, "")
            If sJSON <> String.Empty Then
                If oClassSolleNixAPI.PostDados(sJSON) Then
                    For Each oDado As ClassEnvioSolleNix.Dados_Venda.Dado In oEnvio_dados_venda.dados
                        objINI.VarInis(sSecao & " " & sData, oDado.id_vendas, "O", Me.FileINIInt, "W")
                    Next
                End If
            End If
        Catch ex As Exception
            oClassIntegracoes.onDisplayMessageClasses("SolleNix-EnviarDadosVenda:  " & vbNewLine & ex.Message, True)
        End Try
    End Sub

    ''' <summary>
    ''' Entry point called repeatedly by the owner. When IsTimeOut reports that the due time has
    ''' passed and the role's interval is positive, it runs the upload or download path and then
    ''' sets the next due time. The new due time is taken after the work finishes, so a long run
    ''' pushes the next one further away.
    ''' </summary>
    Public Sub Executar()
        If IsTimeOut() Then
            If sQuemChama = "U" Then
                oClassIntegracoes.onDisplayMessageClasses("Executando SolleNix-Envio", oClassIntegracoes.bDebugDSV)
                Me.ExecutarUP()
            Else
                oClassIntegracoes.onDisplayMessageClasses("Executando SolleNix-Retorno", oClassIntegracoes.bDebugDSV)
                Me.ExecutarDN()
            End If
            Me.IniciarNovoTimer()
        Else
            ' Between runs only the current time is shown, and only as a debug message.
            oClassIntegracoes.onDisplayMessageClasses("Timer: " & Date.Now.ToString("HH:mm:ss"), oClassIntegracoes.bDebugDSV)
        End If
    End Sub

    Private Sub ExecutarDN()
    End Sub

    ''' <summary>
    ''' Runs the four upload steps for the current billing day. It first looks for a manual date
    ''' range registered for this integration's Codigo. When one is present, a missing end or start
    ''' is copied from the other, the steps resend that whole range, and the Finally block clears
    ''' the range so it applies to one run only. Without a range, iPosKeyF6Datas stays -1 and each
    ''' step picks its own day.
    ''' </summary>
    Private Sub ExecutarUP()
        Dim sData As String
        Dim iPosKeyF6Datas As Integer = -1
        Try
            iPosKeyF6Datas = oClassIntegracoes.FindIndexKeyF6Datas(oIntegracoesDados.Codigo)
            ' Stores the billing date in the shared drEmpresa row; sData is its DToS form and is
            ' passed to each step as the reference day.
            drEmpresa("dta_faturamento") = GetDataFaturamento(CType(0, Auxiliares.Auxiliar.TipoConexao))
            sData = objDATA.DToS(drEmpresa("dta_faturamento"))

            ' With both ends empty the range stays empty, and the steps that rely on it find no
            ' days to query.
            If iPosKeyF6Datas > -1 Then
                prDtInicio = oClassIntegracoes.olstKeyF6Datas(iPosKeyF6Datas).DtInicio
                prDtFim = oClassIntegracoes.olstKeyF6Datas(iPosKeyF6Datas).DtFim
                If prDtFim = "" Then prDtFim = prDtInicio
                If prDtInicio = "" Then prDtInicio = prDtFim
            End If
            If iPosKeyF6Datas > -1 Then
                oClassIntegracoes.onDisplayMessageClasses("(IBRFARMA-Inicio) " & Date.Now.ToString("dd/MM/yyyy HH:mm:ss"), True)
                oClassIntegracoes.onDisplayMessageClasses("(IBRFARMA-Periodo) De: " & objDATA.SToC(prDtInicio) & " Ate: " & objDATA.SToC(prDtFim), True)
            End If
            ' Order matters through the shared date fields: each step either keeps the manual
            ' range or resets prDtInicio and prDtFim to its own day before querying. Each step
            ' catches its own errors, so a failure in one does not stop the next.
            Me.UP_Vendas(iPosKeyF6Datas, sData)
            Me.UP_Compras(iPosKeyF6Datas, sData)
            Me.UP_ContasPagar(iPosKeyF6Datas, sData)
            Me.UP_Estoque(iPosKeyF6Datas, sData)

        Catch ex As Exception
            oClassIntegracoes.onDisplayMessageClasses("SolleNix-ExecutarUP:  " & vbNewLine & ex.Message, True)
        Finally
            ' Runs even after an error, so a manual range is never reused by a later run.
            If iPosKeyF6Datas > -1 Then
                oClassIntegracoes.onDisplayMessageClasses("(IBRFARMA-Fim) " & Date.Now.ToString("dd/MM/yyyy HH:mm:ss"), True)
                oClassIntegracoes.olstKeyF6Datas(iPosKeyF6Datas).DtInicio = ""
                oClassIntegracoes.olstKeyF6Datas(iPosKeyF6Datas).DtFim = ""
            End If
        End Try
    End Sub

    ' Proximos integradores implementar esse método para popular os valores basicos do integrador 
    Public Function GetValoresDefault(oenumIntegracao As ClassIntegracoes.enumIntegracao) As ClassIntegracoes.IntegracoesAtivas
        ' Builds a fresh IntegracoesAtivas with the default URL and key, an upload interval of
        ' cstiTimeOutUP seconds and an empty ProprietarioCNPJCPF; any exception discards it and is
        ' rethrown.
        Dim oRegIntegracao As New ClassIntegracoes.IntegracoesAtivas

        Try
            oRegIntegracao.URL = "https://integracao.trierbc.com.br/envia"
            oRegIntegracao.Chave = "SUA_CHAVE_AQUI"
            oRegIntegracao.TimeOutUP = cstiTimeOutUP
            oRegIntegracao.ProprietarioCNPJCPF = ""
            If IO.File.Exists("..\..\FormEvteVik.vb") OrElse IO.File.Exists("..\..\FormVALNEVIK.vb") Then
                oRegIntegracao.Chave = "SUA_CHAVE_AQUI"
                oRegIntegracao.ProprietarioCNPJCPF = ""
            End If
        Catch ex As Exception
            oRegIntegracao = Nothing
            Throw
        End Try

        Return oRegIntegracao
    End Function

    ''' <summary>
    ''' True only when the due time has passed and the role's interval (TimeOutUP for "U", TimeOutDN
    ''' otherwise) is above zero, so a zero or negative interval keeps the integration idle. Any
    ''' exception leaves the result False.
    ''' </summary>
    Private Function IsTimeOut() As Boolean
        Dim bRetorno As Boolean = False
        Try
            If dTimerTH < Date.Now Then
                If sQuemChama = "U" Then
                    bRetorno = (oIntegracoesDados.TimeOutUP > 0)
                Else
                    bRetorno = (oIntegracoesDados.TimeOutDN > 0)
                End If
            End If
        Catch ex As Exception

        End Try
        Return bRetorno
    End Function

    ''' <summary>
    ''' Sets the next due time to now plus the role's interval in seconds. A zero interval is first
    ''' replaced with the class default, and the default is written back into the shared integration
    ''' record. For a role other than "U" or "D" nothing changes.
    ''' </summary>
    Private Sub IniciarNovoTimer()
        Try
            If sQuemChama = "U" Then
                If oIntegracoesDados.TimeOutUP = 0 Then oIntegracoesDados.TimeOutUP = cstiTimeOutUP
                dTimerTH = Date.Now.AddSeconds(oIntegracoesDados.TimeOutUP)
            ElseIf sQuemChama = "D" Then
                If oIntegracoesDados.TimeOutDN = 0 Then oIntegracoesDados.TimeOutDN = cstiTimeOutDN
                dTimerTH = Date.Now.AddSeconds(oIntegracoesDados.TimeOutDN)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Uploads purchase items for the chosen days, with one post per calendar day of dta_hra_nota.
    ''' The day comes from GetDataUltimaCompra or the manual range. VerificarControleDiario then
    ''' clears or prunes markers, and GetComprasItensSolleNix loads rows from 00:00:00 of the start
    ''' day to 23:59:59 of the end day. Rows whose key is already "O" are skipped. Status checks
    ''' before each stage and each row stop the work once the owning thread is past Started, and a
    ''' batch cut short this way is dropped, not posted.
    ''' </summary>
    Private Sub UP_Compras(iPosKeyF6Datas As Integer, sDtFatat As String)
        Const sFuncao As String = "dados_compras"
        Dim oEnvio_dados_compras As ClassEnvioSolleNix.Dados_Compras
        Dim oDtCompras As DataTable
        Dim oDrCompras As DataRow
        Dim sDtMov As String = ""
        Dim sDados As String = ""
        Dim dDtMov As DateTime
        Dim sID As String

        Try
            If oClassIntegracoes.tsStatus > ClassIntegracoes.ThreadStatus.Started Then Exit Sub

            oClassIntegracoes.onDisplayMessageClasses("(IBRFARMA) Compras", True)

            ' Connection type 1 is used for purchases, payables and stock, while sales and the
            ' billing date use type 0.
            prDtMovimento = GetDataUltimaCompra(sDtFatat, CType(1, Auxiliares.Auxiliar.TipoConexao))
            ' With a manual range, the range is kept and only an empty movement day is filled from
            ' its end. Without one, a found day narrows both ends of the range to it. No day at
            ' all ends the step.
            If iPosKeyF6Datas > -1 Then
                If prDtMovimento = "" Then prDtMovimento = prDtFim
            Else
                If prDtMovimento <> "" Then
                    prDtInicio = prDtMovimento
                    prDtFim = prDtInicio
                End If
            End If
            If prDtMovimento = "" Then Exit Sub

            ' A manual range passes True, which wipes the markers of every day in it so those rows
            ' are sent again; in every case, sections older than ten days before prDtMovimento are
            ' removed.
            Me.VerificarControleDiario(sFuncao, prDtInicio, prDtFim, prDtMovimento, iPosKeyF6Datas > -1)
            If oClassIntegracoes.tsStatus > ClassIntegracoes.ThreadStatus.Started Then Exit Sub

            oDtCompras = Nothing
            ' A False result, meaning no rows or a failed query, skips the whole loop without
            ' posting anything.
            If GetComprasItensSolleNix(oDtCompras, prDtInicio & " 00:00:00", prDtFim & " 23:59:59", CType(1, Auxiliares.Auxiliar.TipoConexao)) Then
                If iPosKeyF6Datas > -1 Then oClassIntegracoes.onDisplayMessageClasses("(IBRFARMA) Compras", True)

                oJSON = New Auxiliares.clsXMLJSonClass

                oEnvio_dados_compras = Nothing
                Dim sDMAnt As String = ""
                Dim sProduto As String
                ' The For index is also advanced by the inner While, which consumes all adjacent
                ' rows of one calendar day. Rows of the same day that are not adjacent in the
                ' table end up in separate posts.
                For i As Integer = 0 To oDtCompras.Rows.Count - 1
                    If oClassIntegracoes.tsStatus > ClassIntegracoes.ThreadStatus.Started Then oEnvio_dados_compras = Nothing : Exit For
                    oDrCompras = oDtCompras.Rows(i)
                    ' The first row of the group fixes the day; sDtMov names both the INI section
                    ' and the post for this group.
                    dDtMov = oDrCompras("dta_hra_nota")
                    sDtMov = objDATA.DToS(dDtMov)
                    ' With a manual range, each new day is announced once, since sDMAnt holds the
                    ' previous group's day.
                    If iPosKeyF6Datas > -1 AndAlso sDMAnt <> sDtMov Then oClassIntegracoes.onDisplayMessageClasses("(IBRFARMA) " & objDATA.SToC(sDtMov), True)

                    oEnvio_dados_compras = Nothing
                    ' The first pass always matches because dDtMov was read from this row; the
                    ' loop ends when the next row belongs to another day or the table runs out.
                    While dDtMov.Date = CDate(oDrCompras("dta_hra_nota")).Date
                        If oClassIntegracoes.tsStatus > ClassIntegracoes.ThreadStatus.Started Then oEnvio_dados_compras = Nothing : Exit While

                        ' sDados joins nro_nota with the time text: the second space-separated
                        ' part of DToST, cut to eight characters with the colons removed, so a
                        ' time of 14:05:33 adds 140533.
                        sDados = oDrCompras.Item("nro_nota").ToString.Trim & objSTR.RetString(objDATA.DToST(oDrCompras.Item("dta_hra_nota"), False).Trim, " ", 2).Substring(0, 8).Replace(":", "")
                        ' This key is sent as id_compra and checked in the INI. It must be built
                        ' the same way on every run for the duplicate check to work, so changing
                        ' its parts makes earlier purchases look unsent.
                        sID = sDados & "_" & oDrCompras.Item("nro_serie").ToString.Trim & "_" & oDrCompras.Item("nro_cnpj").ToString.Trim & "_" & oDrCompras.Item("cod_produto").ToString.Trim & "_" & oDrCompras.Item("ide_seqfis").ToString.Trim
                        If Me.ControlarINI(sDtMov, sFuncao, sID, "T") <> "O" Then
                            If oEnvio_dados_compras Is Nothing Then
                                oEnvio_dados_compras = New ClassEnvioSolleNix.Dados_Compras
                                oEnvio_dados_compras.cnpj = drEmpresa("nro_cnpj").ToString.Trim
                                oEnvio_dados_compras.tipo = sFuncao
                                oEnvio_dados_compras.dados = New List(Of ClassEnvioSolleNix.Dados_Compras.Dado)
                            End If
                            sProduto = oDrCompras.Item("descricao").ToString.Trim
                            ' A package quantity of zero or less is set to 1 before it serves as a
                            ' divisor in vlr_custo and vlr_custo_unitario.
                            If oDrCompras("qtd_embalagem_compra") <= 0 Then oDrCompras("qtd_embalagem_compra") = 1
                            If oDrCompras("qtd_embalagem") <= 0 Then oDrCompras("qtd_embalagem") = 1
                            ' vlr_custo is the net value per package unit: vlr_liquido 120,
                            ' qtd_pedido 4 and qtd_embalagem_compra 10 give 120 / 4 / 10 = 3.00.
                            ' dat_entrada puts the eight-character day in dashed form by inserting
                            ' at positions 4 and 7. nom_fornec uses the client name when
                            ' flag_relaciona is "C".
                            oEnvio_dados_compras.dados.Add(New ClassEnvioSolleNix.Dados_Compras.Dado With {.cfop = oDrCompras.Item("nro_cfop").ToString.Trim,
                                                                                                              .cnpj_fornecedor = oDrCompras.Item("nro_cnpj").ToString.Trim,
                                                                                                              .codigo_barras = oDrCompras.Item("cod_produto").ToString.Trim,
                                                                                                              .cod_tributacao = oDrCompras.Item("cod_situacao").ToString.Trim,
                                                                                                              .dat_entrada = sDtMov.Insert(4, "-").Insert(7, "-"),
                                                                                                              .estoque_atualizado = "S",
                                                                                                              .fator_compra = oDrCompras.Item("qtd_embalagem_compra"),
                                                                                                              .id_compra = sID,
                                                                                                              .nom_fornec = If(oDrCompras.Item("flag_relaciona").ToString.Trim = "C", oDrCompras.Item("cliente_descricao").ToString.Trim, oDrCompras.Item("fornecedor_descricao").ToString.Trim),
                                                                                                              .nom_grupo = oDrCompras.Item("dsc_grupo_produto").ToString.Trim,
                                                                                                              .nom_laborat = oDrCompras.Item("fab_dsc_fantasia").ToString.Trim,
                                                                                                              .nom_produto = sProduto,
                                                                                                              .num_cnpj = drEmpresa("nro_cnpj").ToString.Trim,
                                                                                                              .num_nota = oDrCompras.Item("nro_nota").ToString.Trim,
                                                                                                              .num_seqnota = oDrCompras.Item("ide_seqfis"),
                                                                                                              .qtd_produto = oDrCompras.Item("qtd_pedido"),
                                                                                                              .raz_social = drEmpresa("dsc_razao_social").ToString.Trim,
                                                                                                              .registro = "COMPRAS",
                                                                                                              .tipoentrada = "ENTRADA",
                                                                                                              .vlr_custo = objAUX.FormatDec(Math.Round(((oDrCompras.Item("vlr_liquido") / oDrCompras.Item("qtd_pedido")) / oDrCompras.Item("qtd_embalagem_compra")), 2).ToString, 2, True),
                                                                                                              .vlr_custo_unitario = objAUX.FormatDec(Math.Round(oDrCompras.Item("vlr_compra") / oDrCompras.Item("qtd_embalagem"), 2).ToString, 2, True),
                                                                                                              .vlr_descto = objAUX.FormatDec(Math.Round(oDrCompras.Item("vlr_desconto"), 2).ToString, 2, True),
                                                                                                              .vlr_despacess = objAUX.FormatDec(Math.Round(oDrCompras.Item("vlr_despesas"), 2).ToString, 2, True),
                                                                                                              .vlr_fcpst = objAUX.FormatDec(Math.Round(oDrCompras.Item("vlr_fcp"), 2).ToString, 2, True),
                                                                                                              .vlr_frete = objAUX.FormatDec(Math.Round(oDrCompras.Item("vlr_frete"), 2).ToString, 2, True),
                                                                                                              .vlr_icms = objAUX.FormatDec(Math.Round(oDrCompras.Item("vlr_icms"), 2).ToString, 2, True),
                                                                                                              .vlr_icmsdeson = objAUX.FormatDec(Math.Round(oDrCompras.Item("vlr_desoneracao"), 2).ToString, 2, True),
                                                                                                              .vlr_ipi = objAUX.FormatDec(oDrCompras.Item("vlr_ipi").ToString, 2, True),
                                                                                                              .vlr_seguro = objAUX.FormatDec(Math.Round(oDrCompras.Item("vlr_outros"), 2).ToString, 2, True),
                                                                                                              .vlr_total = objAUX.FormatDec(oDrCompras.Item("vlr_liquido").ToString, 2, True),
                                                                                                              .vlr_unitario = objAUX.FormatDec(Math.Round(oDrCompras.Item("vlr_item"), 2).ToString, 2, True),
                                                                                                              .vlr_unitliq = objAUX.FormatDec(Math.Round(oDrCompras.Item("vlr_liquido") / oDrCompras.Item("qtd_pedido"), 2).ToString, 2, True)})
                        Else
                            ' A row already logged is passed over and the While goes on to the
                            ' next row, so the rows gathered before it are still sent.
                        End If

                        ' Moves to the next row inside the same day; at the end of the table the
                        ' While exits with i equal to Rows.Count.
                        i += 1
                        If i > oDtCompras.Rows.Count - 1 Then
                            ' A stop request at the last row discards the pending batch and leaves
                            ' the For at once, without posting.
                            If oClassIntegracoes.tsStatus > ClassIntegracoes.ThreadStatus.Started Then oEnvio_dados_compras = Nothing : Exit For
                            Exit While
                        End If
                        oDrCompras = oDtCompras.Rows(i)
                    End While

                    ' Posts the day's batch only when at least one new row was gathered.
                    If oEnvio_dados_compras IsNot Nothing AndAlso oEnvio_dados_compras.dados IsNot Nothing AndAlso oEnvio_dados_compras.dados.Count > 0 Then
                        Me.EnviarDadosCompra(oEnvio_dados_compras, sFuncao, sDtMov)
                        oEnvio_dados_compras = Nothing
                    End If
                    sDMAnt = sDtMov
                    ' The While left i on the first row of the next day, or one past the end, and
                    ' this step back lets Next land on it. With rows 0-2 on one day and 3-4 on
                    ' another, the While ends with i = 3, this makes it 2, and Next makes it 3.
                    i -= 1                 '<<---- nao pode contnuar o proximo DataRow,  Tem que estar Aqui,  Loop controlado se excluir 1 (da continuidade)
                Next
            End If

        Catch ex As Exception
            ' The message names the day and the sDados of the row being handled when the error
            ' occurred.
            oClassIntegracoes.onDisplayMessageClasses("SolleNix-UP_Compras: " & vbNewLine & If(sDtMov <> "", objDATA.SToC(sDtMov) & " - ", "") & If(sDados <> "", sDados, "") & vbNewLine & ex.Message, True)
        End Try
    End Sub

    ''' <summary>
    ''' Uploads payable titles, one post per calendar day of dta_titulo_financeiro. It uses the same
    ''' day selection, marker handling, per-day While grouping and index step-back as UP_Compras,
    ''' with GetDataUltimaTitulosPagar and GetTitulosPagarSolleNix as its sources.
    ''' </summary>
    Private Sub UP_ContasPagar(iPosKeyF6Datas As Integer, sDtFatat As String)
        Const sFuncao As String = "dados_contas_pagar"
        Dim oEnvio_dados_contaspagar As ClassEnvioSolleNix.Dados_Contas_Pagar
        Dim oDtContasPagar As DataTable
        Dim oDrContasPagar As DataRow
        Dim sDtMov As String = ""
        Dim sDados As String = ""
        Dim dDtMov As DateTime
        Dim sID As String
        Dim sID2 As String
        Dim sDtPgt As String
        Try
            If oClassIntegracoes.tsStatus > ClassIntegracoes.ThreadStatus.Started Then Exit Sub

            oClassIntegracoes.onDisplayMessageClasses("(IBRFARMA) Contas Pagar", True)

            prDtMovimento = GetDataUltimaTitulosPagar(sDtFatat, CType(1, Auxiliares.Auxiliar.TipoConexao))
            If iPosKeyF6Datas > -1 Then
                If prDtMovimento = "" Then prDtMovimento = prDtFim
            Else
                If prDtMovimento <> "" Then
                    prDtInicio = prDtMovimento
                    prDtFim = prDtInicio
                End If
            End If
            If prDtMovimento = "" Then Exit Sub

            Me.VerificarControleDiario(sFuncao, prDtInicio, prDtFim, prDtMovimento, iPosKeyF6Datas > -1)
            If oClassIntegracoes.tsStatus > ClassIntegracoes.ThreadStatus.Started Then Exit Sub

            oDtContasPagar = Nothing
            ' Rows are loaded for the whole range, and the grouping below splits them by title
            ' date.
            If GetTitulosPagarSolleNix(oDtContasPagar, prDtInicio & " 00:00:00", prDtFim & " 23:59:59", CType(1, Auxiliares.Auxiliar.TipoConexao)) Then
                If iPosKeyF6Datas > -1 Then oClassIntegracoes.onDisplayMessageClasses("(IBRFARMA) Contas Pagar", True)

                oJSON = New Auxiliares.clsXMLJSonClass

                oEnvio_dados_contaspagar = Nothing
                Dim sDMAnt As String = ""
                For i As Integer = 0 To oDtContasPagar.Rows.Count - 1
                    If oClassIntegracoes.tsStatus > ClassIntegracoes.ThreadStatus.Started Then oEnvio_dados_contaspagar = Nothing : Exit For
                    oDrContasPagar = oDtContasPagar.Rows(i)
                    dDtMov = oDrContasPagar("dta_titulo_financeiro")
                    sDtMov = objDATA.DToS(dDtMov)
                    If iPosKeyF6Datas > -1 AndAlso sDMAnt <> sDtMov Then oClassIntegracoes.onDisplayMessageClasses("(IBRFARMA) " & objDATA.SToC(sDtMov), True)

                    oEnvio_dados_contaspagar = Nothing
                    While dDtMov.Date = CDate(oDrContasPagar("dta_titulo_financeiro")).Date
                        If oClassIntegracoes.tsStatus > ClassIntegracoes.ThreadStatus.Started Then oEnvio_dados_contaspagar = Nothing : Exit While

                        sDados = oDrContasPagar.Item("nro_titulo_financeiro").ToString.Trim & objSTR.RetString(objDATA.DToST(oDrContasPagar.Item("dta_titulo_financeiro"), False).Trim, " ", 2).Substring(0, 8).Replace(":", "")
                        ' sID identifies the installment by title number, time, cod_relacionado
                        ' and nro_parcela_atual.
                        sID = sDados & "_" & oDrContasPagar.Item("cod_relacionado").ToString.Trim & "_" & oDrContasPagar.Item("nro_parcela_atual").ToString.Trim
                        ' Prefixing sts_titulo_financeiro means that a title whose status changes
                        ' gets a new key and is sent again, while an unchanged status is sent once
                        ' per day section.
                        sID2 = oDrContasPagar.Item("sts_titulo_financeiro").ToString.Trim & "_" & sID
                        If Me.ControlarINI(sDtMov, sFuncao, sID2, "T") <> "O" Then
                            If oEnvio_dados_contaspagar Is Nothing Then
                                oEnvio_dados_contaspagar = New ClassEnvioSolleNix.Dados_Contas_Pagar
                                oEnvio_dados_contaspagar.cnpj = drEmpresa("nro_cnpj").ToString.Trim
                                oEnvio_dados_contaspagar.tipo = sFuncao
                                oEnvio_dados_contaspagar.dados = New List(Of ClassEnvioSolleNix.Dados_Contas_Pagar.Dado)
                            End If

                            ' A DBNull payment date falls back to the due date, so dat_pagto
                            ' always carries a dashed day.
                            sDtPgt = If(oDrContasPagar("dta_pagamento") IsNot DBNull.Value, objDATA.DToS(oDrContasPagar.Item("dta_pagamento")).Insert(4, "-").Insert(7, "-"), "")
                            If sDtPgt = "" Then sDtPgt = objDATA.DToS(oDrContasPagar.Item("dta_vencimento")).Insert(4, "-").Insert(7, "-")
                            ' IdControleWelsarel repeats sID2 and is the key
                            ' EnviarDadosContasPagar marks. num_documento goes through CInt, so
                            ' numeric text such as 00123 is sent as 123. tipo_despesa depends on
                            ' whether nro_pedido has text, and a DBNull gives empty text.
                            oEnvio_dados_contaspagar.dados.Add(New ClassEnvioSolleNix.Dados_Contas_Pagar.Dado With {.IdControleWelsarel = oDrContasPagar.Item("sts_titulo_financeiro").ToString.Trim & "_" & sID,
                                                                                                                        .chave_pagar = sID,
                                                                                                                        .cnpj_fornec = oDrContasPagar.Item("nro_cgcpf").ToString.Trim,
                                                                                                                        .cnpj_loja = drEmpresa("nro_cnpj").ToString.Trim,
                                                                                                                        .codigo_despesa = 0,
                                                                                                                        .dat_emissao = objDATA.DToS(oDrContasPagar("dta_emissao")).Insert(4, "-").Insert(7, "-"),
                                                                                                                        .dat_pagto = sDtPgt,
                                                                                                                        .dat_vencto = objDATA.DToS(oDrContasPagar("dta_vencimento")).Insert(4, "-").Insert(7, "-"),
                                                                                                                        .desc_despesa = objSTR.SemAcento(oDrContasPagar.Item("dsc_plano_contas").ToString.Trim),
                                                                                                                        .nom_fornec = oDrContasPagar("dsc_fantasia").ToString.Trim,
                                                                                                                        .num_documento = CStr(CInt(oDrContasPagar.Item("nro_titulo_financeiro"))),
                                                                                                                        .num_seqnota = oDrContasPagar.Item("nro_parcela_atual"),
                                                                                                                        .raz_social = drEmpresa("dsc_razao_social").ToString.Trim,
                                                                                                                        .registro = "Ctas Pagar",
                                                                                                                        .tipo_despesa = If(oDrContasPagar.Item("nro_pedido").ToString <> "", "FORNECEDOR DE COMPRA", "DESPESA"),
                                                                                                                        .vlr_pagar = objAUX.FormatDec(Math.Round(oDrContasPagar.Item("vlr_titulo"), 2).ToString, 2, True),
                                                                                                                        .vlr_pago = objAUX.FormatDec(Math.Round(oDrContasPagar.Item("vlr_pagamento"), 2).ToString, 2, True)})
                        Else
                            ' A row already logged is passed over and the While goes on to the
                            ' next row, so the rows gathered before it are still sent.
                        End If

                        i += 1
                        ' Same end-of-table handling as in UP_Compras: i is left at Rows.Count and
                        ' the step-back below ends the For.
                        If i > oDtContasPagar.Rows.Count - 1 Then
                            If oClassIntegracoes.tsStatus > ClassIntegracoes.ThreadStatus.Started Then oEnvio_dados_contaspagar = Nothing : Exit For
                            Exit While
                        End If
                        oDrContasPagar = oDtContasPagar.Rows(i)
                    End While

                    If oEnvio_dados_contaspagar IsNot Nothing AndAlso oEnvio_dados_contaspagar.dados IsNot Nothing AndAlso oEnvio_dados_contaspagar.dados.Count > 0 Then
                        Me.EnviarDadosContasPagar(oEnvio_dados_contaspagar, sFuncao, sDtMov)
                        oEnvio_dados_contaspagar = Nothing
                    End If
                    sDMAnt = sDtMov
                    i -= 1                 '<<---- nao pode contnuar o proximo DataRow,  Tem que estar Aqui,  Loop controlado se excluir 1 (da continuidade)
                Next
            End If

        Catch ex As Exception
            oClassIntegracoes.onDisplayMessageClasses("SolleNix-UP_ContasPagar: " & vbNewLine & If(sDtMov <> "", objDATA.SToC(sDtMov) & " - ", "") & If(sDados <> "", sDados, "") & vbNewLine & ex.Message, True)
        End Try
    End Sub

    ''' <summary>
    ''' Uploads a snapshot of the positive stock list as one batch dated the day before sDtFatat. It
    ''' keeps one marker per cod_produto in that day's section, so each product goes out at most
    ''' once for that day. Without a manual range no markers are wiped, and old sections are only
    ''' pruned.
    ''' </summary>
    Private Sub UP_Estoque(iPosKeyF6Datas As Integer, sDtFatat As String)
        Const sFuncao As String = "dados_estoque"
        Dim oEnvio_dados_estoque As ClassEnvioSolleNix.Dados_Estoque
        Dim oDtEstoque As DataTable
        Dim sDtMov As String
        Dim dDtMovRow As Date
        Dim sDtMovRow As String
        Try
            If oClassIntegracoes.tsStatus > ClassIntegracoes.ThreadStatus.Started Then Exit Sub

            oClassIntegracoes.onDisplayMessageClasses("(IBRFARMA) Estoque", True)

            ' The snapshot day is one day before the billing day passed in by ExecutarUP.
            sDtMov = objDATA.DToS(objDATA.SToD(sDtFatat).AddDays(-1))
            ' With a manual range, its days are wiped; otherwise the range is the snapshot day
            ' itself and bApagar is False, so only pruning happens.
            Me.VerificarControleDiario(sFuncao, If(iPosKeyF6Datas > -1, prDtInicio, sDtMov), If(iPosKeyF6Datas > -1, prDtFim, sDtMov), sDtMov, iPosKeyF6Datas > -1)

            oDtEstoque = Nothing
            If GetEstoquePositivo(oDtEstoque, CType(1, Auxiliares.Auxiliar.TipoConexao)) Then
                oJSON = New Auxiliares.clsXMLJSonClass

                ' A single batch is created up front, and rows already marked for the day are left
                ' out of it.
                oEnvio_dados_estoque = New ClassEnvioSolleNix.Dados_Estoque
                oEnvio_dados_estoque.cnpj = drEmpresa("nro_cnpj").ToString.Trim
                oEnvio_dados_estoque.tipo = sFuncao
                oEnvio_dados_estoque.dados = New List(Of ClassEnvioSolleNix.Dados_Estoque.Dado)

                For Each oDrEstoque As DataRow In oDtEstoque.Rows
                    If oClassIntegracoes.tsStatus > ClassIntegracoes.ThreadStatus.Started Then oEnvio_dados_estoque = Nothing : Exit For

                    If Me.ControlarINI(sDtMov, sFuncao, oDrEstoque.Item("cod_produto"), "T") <> "O" Then
                        ' Guards the divisor in vlr_custo_estoq: valor_compra 25.00 over
                        ' qta_embalagem 10 gives 2.50.
                        If oDrEstoque("qta_embalagem") <= 0 Then oDrEstoque("qta_embalagem") = 1

                        ' Nothing for a Date is its minimum value, so any real date compared below
                        ' is later and replaces it. The result is the latest of the last sale,
                        ' last purchase and zeroed-stock dates, or the snapshot day when all three
                        ' are DBNull.
                        dDtMovRow = Nothing
                        sDtMovRow = ""
                        If oDrEstoque.Item("dta_ultima_venda") IsNot DBNull.Value Then
                            dDtMovRow = oDrEstoque("dta_ultima_venda")
                            sDtMovRow = objDATA.DToS(dDtMovRow)
                        End If
                        If oDrEstoque.Item("dta_ultima_compra") IsNot DBNull.Value AndAlso dDtMovRow < oDrEstoque("dta_ultima_compra") Then
                            dDtMovRow = oDrEstoque("dta_ultima_compra")
                            sDtMovRow = objDATA.DToS(dDtMovRow)
                        End If
                        If oDrEstoque.Item("dta_estoque_zerado") IsNot DBNull.Value AndAlso dDtMovRow < oDrEstoque("dta_estoque_zerado") Then
                            dDtMovRow = oDrEstoque("dta_estoque_zerado")
                            sDtMovRow = objDATA.DToS(dDtMovRow)
                        End If
                        If sDtMovRow = "" Then sDtMovRow = sDtMov

                        oEnvio_dados_estoque.dados.Add(New ClassEnvioSolleNix.Dados_Estoque.Dado With {.num_cnpj = oEnvio_dados_estoque.cnpj,
                                                                                                .cod_barra = oDrEstoque.Item("cod_produto"),
                                                                                                .id_estoque = oDrEstoque.Item("cod_produto"),
                                                                                                .nom_produto = If(oDrEstoque("dsc_tecnico").ToString.Trim <> String.Empty, oDrEstoque("dsc_tecnico").ToString.Trim, oDrEstoque("dsc_produto").ToString.Trim),
                                                                                                .qtd_estoque = oDrEstoque.Item("qta_estoque"),
                                                                                                .vlr_custo_estoq = objAUX.FormatDec(Math.Round(oDrEstoque.Item("valor_compra") / oDrEstoque.Item("qta_embalagem"), 2).ToString, 2, True),
                                                                                                .data_estoque = sDtMov.Insert(4, "-").Insert(7, "-"),
                                                                                                .dat_ultmovimento = If(sDtMovRow <> String.Empty, sDtMovRow.Insert(4, "-").Insert(7, "-"), Nothing),
                                                                                                .registro = "Estoque"})
                    End If
                Next

                ' One post covers the whole list; a stop request has already set the batch to
                ' Nothing, so nothing is posted in that case.
                If oEnvio_dados_estoque IsNot Nothing AndAlso oEnvio_dados_estoque.dados IsNot Nothing AndAlso oEnvio_dados_estoque.dados.Count > 0 Then
                    Me.EnviarDadosEstoque(oEnvio_dados_estoque, sFuncao, sDtMov)
                End If
            End If

        Catch ex As Exception
            oClassIntegracoes.onDisplayMessageClasses("SolleNix-UP-Estoque:  " & vbNewLine & ex.Message, True)
        End Try
    End Sub

    ''' <summary>
    ''' Uploads sale items, one post per calendar day of dta_hra_venda. It follows the same day
    ''' selection, marker handling, per-day grouping and index step-back as UP_Compras, and maps
    ''' each row's status, payment, partner and commission fields into one item.
    ''' </summary>
    Private Sub UP_Vendas(iPosKeyF6Datas As Integer, sDtFatat As String)
        Const sFuncao As String = "dados_vendas"
        Dim oEnvio_dados_venda As ClassEnvioSolleNix.Dados_Venda
        Dim oDtVendas As DataTable
        Dim oDrVendas As DataRow
        Dim sDtMov As String = ""
        Dim sDados As String = ""
        Dim dDtMov As DateTime
        Dim sChave As String
        Dim sID As String
        Dim sProduto As String
        Dim dVlr_Comissao As Double
        Dim dPer_Comissao As Double
        Dim sDtNFCupom As String
        Dim sCondPag As String
        Dim sCoo As String
        Dim sPBM As String
        Dim sParceiro As String
        Try
            If oClassIntegracoes.tsStatus > ClassIntegracoes.ThreadStatus.Started Then Exit Sub

            oClassIntegracoes.onDisplayMessageClasses("(IBRFARMA) Vendas", True)

            ' The last movement day for sales comes from GetDataUltimoMovimento on connection type
            ' 0.
            prDtMovimento = GetDataUltimoMovimento(sDtFatat, CType(0, Auxiliares.Auxiliar.TipoConexao))
            If iPosKeyF6Datas > -1 Then
                If prDtMovimento = "" Then prDtMovimento = prDtFim
            Else
                If prDtMovimento <> "" Then
                    prDtInicio = prDtMovimento
                    prDtFim = prDtInicio
                End If
            End If
            If prDtMovimento = "" Then Exit Sub

            Me.VerificarControleDiario(sFuncao, prDtInicio, prDtFim, prDtMovimento, iPosKeyF6Datas > -1)
            If oClassIntegracoes.tsStatus > ClassIntegracoes.ThreadStatus.Started Then Exit Sub

            oDtVendas = Nothing
            If GetVendasItensSolleNix(oDtVendas, prDtInicio & " 00:00:00", prDtFim & " 23:59:59", CType(0, Auxiliares.Auxiliar.TipoConexao)) Then
                If iPosKeyF6Datas > -1 Then oClassIntegracoes.onDisplayMessageClasses("(IBRFARMA) Vendas", True)

                oJSON = New Auxiliares.clsXMLJSonClass

                oEnvio_dados_venda = Nothing
                Dim sDMAnt As String = ""
                Dim iQtdItens As Integer = 0
                For i As Integer = 0 To oDtVendas.Rows.Count - 1
                    If oClassIntegracoes.tsStatus > ClassIntegracoes.ThreadStatus.Started Then oEnvio_dados_venda = Nothing : Exit For
                    oDrVendas = oDtVendas.Rows(i)
                    dDtMov = oDrVendas("dta_hra_venda")
                    sDtMov = objDATA.DToS(dDtMov)
                    If iPosKeyF6Datas > -1 AndAlso sDMAnt <> sDtMov Then oClassIntegracoes.onDisplayMessageClasses("(IBRFARMA) " & objDATA.SToC(sDtMov), True)

                    oEnvio_dados_venda = Nothing
                    sChave = ""
                    While dDtMov.Date = CDate(oDrVendas("dta_hra_venda")).Date
                        If oClassIntegracoes.tsStatus > ClassIntegracoes.ThreadStatus.Started Then oEnvio_dados_venda = Nothing : Exit While
                        dPer_Comissao = 0
                        ' Computed before the status mapping below, so a return's commission comes
                        ' from the still positive vlr_liquido.
                        dVlr_Comissao = CalcularComissao(oDrVendas, dPer_Comissao)
                        ' Q and A become sale "V"; D and C become return "D" with the net value
                        ' negated, which also makes vlr_total negative. Other statuses pass
                        ' through unchanged.
                        If oDrVendas("sts_item").ToString.Trim = "Q" OrElse oDrVendas("sts_item").ToString.Trim = "A" Then
                            oDrVendas("sts_item") = "V"
                        ElseIf oDrVendas("sts_item").ToString.Trim = "D" OrElse oDrVendas("sts_item").ToString.Trim = "C" Then
                            oDrVendas("sts_item") = "D"
                            oDrVendas("vlr_liquido") *= -1
                        End If
                        sDados = oDrVendas.Item("nro_venda").ToString.Trim & objSTR.RetString(objDATA.DToST(oDrVendas.Item("dta_hra_venda"), False).Trim, " ", 2).Substring(0, 8).Replace(":", "")
                        ' The item counter restarts whenever status, sale number, time or terminal
                        ' differ from the previous row, so adjacent rows of one sale get 1, 2, 3.
                        ' Skipped rows are counted too, which keeps the numbering the same on
                        ' every run as long as the row order does not change.
                        If sChave <> oDrVendas.Item("sts_item").ToString.Trim & "_" & sDados & "_" & oDrVendas.Item("cod_terminal").ToString.Trim & "_" Then iQtdItens = 0
                        iQtdItens += 1
                        sChave = oDrVendas.Item("sts_item").ToString.Trim & "_" & sDados & "_" & oDrVendas.Item("cod_terminal").ToString.Trim & "_"
                        ' For sale 1001 at 10:15:00 on terminal 3, the second item with product P
                        ' gets V_1001101500_3_P_2.
                        sID = sChave & oDrVendas.Item("cod_produto").ToString.Trim & "_" & iQtdItens.ToString.Trim
                        If Me.ControlarINI(sDtMov, sFuncao, sID, "T") <> "O" Then
                            If oEnvio_dados_venda Is Nothing Then
                                oEnvio_dados_venda = New ClassEnvioSolleNix.Dados_Venda
                                oEnvio_dados_venda.cnpj = drEmpresa("nro_cnpj").ToString.Trim
                                oEnvio_dados_venda.tipo = sFuncao
                                oEnvio_dados_venda.dados = New List(Of ClassEnvioSolleNix.Dados_Venda.Dado)
                            End If

                            ' The dsc_tecnico name is preferred, and dsc_produto is used when it
                            ' is empty.
                            sProduto = oDrVendas("dsc_tecnico").ToString.Trim
                            If sProduto = "" Then sProduto = oDrVendas("dsc_produto").ToString.Trim
                            '----- CRMV 
                            If oDrVendas("cod_crm").ToString = "CRM" Then
                                ' CRM, CRMO and CRMV become the single letters M, O and V in the
                                ' row. Any other code clears the number, type and state columns,
                                ' so crm, tip_crm and est_crm go out empty.
                                oDrVendas("cod_crm") = "M"
                            ElseIf oDrVendas("cod_crm").ToString = "CRMO" Then
                                oDrVendas("cod_crm") = "O"
                            ElseIf oDrVendas("cod_crm").ToString = "CRMV" Then
                                oDrVendas("cod_crm") = "V"
                            Else
                                oDrVendas("nro_crm") = ""
                                oDrVendas("cod_crm") = ""
                                oDrVendas("cod_crmuf") = ""
                            End If

                            '----- MODELO
                            sDtNFCupom = oDrVendas("cfec_modelo").ToString.Trim
                            ' The model falls back from cfec_modelo to ntf_modelo, then to the
                            ' fixed "2D".
                            If sDtNFCupom = "" Then sDtNFCupom = oDrVendas("ntf_modelo").ToString.Trim
                            If sDtNFCupom = "" Then sDtNFCupom = "2D"

                            '----- saber a forma de pagamento.
                            sCondPag = oDrVendas("tipopgto").ToString.Trim
                            ' Any tipopgto other than "-1" counts as card. Otherwise the client's
                            ' payment means decides: 4, 9 and 10 become convenio, 11 becomes
                            ' crediario, and anything else clears the value.
                            If sCondPag <> "-1" Then
                                sCondPag = "CARTAO"
                            Else
                                sCondPag = oDrVendas("cliente_cod_meio_pagamento").ToString.Trim
                                If sCondPag <> "-1" Then
                                    If sCondPag = "4" OrElse sCondPag = "9" OrElse sCondPag = "10" Then
                                        sCondPag = "CONVENIO"
                                    ElseIf sCondPag = "11" Then
                                        sCondPag = "CREDIARIO"
                                    Else
                                        sCondPag = ""
                                    End If
                                End If
                            End If
                            ' If the value is still empty or "-1", the sale's own
                            ' cod_meio_pagamento decides: 12 gives PIX, 2 or 7 gives cheque, and
                            ' anything else gives cash.
                            If sCondPag = "" OrElse sCondPag = "-1" Then
                                sCondPag = oDrVendas("cod_meio_pagamento").ToString.Trim
                                If sCondPag = "12" Then
                                    sCondPag = "PIX"
                                ElseIf sCondPag = "2" OrElse sCondPag = "7" Then
                                    sCondPag = "CHEQUE"
                                Else
                                    sCondPag = "A VISTA"
                                End If
                            End If

                            '----- no_modelo
                            sCoo = oDrVendas("cfec_coo").ToString.Trim
                            ' The number falls back from cfec_coo to ntf_coo to ecf_coo.
                            If sCoo = "" Then sCoo = oDrVendas("ntf_coo").ToString.Trim
                            If sCoo = "" Then sCoo = oDrVendas("ecf_coo").ToString.Trim

                            sPBM = oDrVendas("cod_pbm").ToString.Trim
                            sParceiro = ""
                            ' Each known code maps to a numeric partner code and a partner name.
                            ' An unknown code becomes empty and, like a missing one, ends as "0"
                            ' with "NAO INFORMADO", which also sets flg_itemparceiro to "N".
                            If sPBM <> "" Then
                                Select Case sPBM
                                    Case "4", "V"
                                        sPBM = "5"
                                        sParceiro = "VIDALINK"
                                    Case "B"
                                        sPBM = "16"
                                        sParceiro = "BIG CONVENIOS"
                                    Case "C", "N"
                                        sPBM = "12"
                                        sParceiro = "FUNCIONAL CARD"
                                    Case "D", "S"
                                        sPBM = "14"
                                        sParceiro = "PREVSAUDE"
                                    Case "E"
                                        sPBM = "6"
                                        sParceiro = "E-PHARMA"
                                    Case "F"
                                        sPBM = "9"
                                        sParceiro = "FARMACIA POPULAR"
                                    Case "T"
                                        sPBM = "8"
                                        sParceiro = "PORTAL DA DROGARIA TRN CENTRE (NOVARTIS)"
                                    Case Else
                                        sPBM = ""
                                End Select
                            End If
                            If sPBM = "" Then
                                sPBM = "0"
                                sParceiro = "NAO INFORMADO"
                            End If
                            ' The commission fields are Nothing unless positive. tipo_venda reads
                            ' the status after mapping, so only "D" rows are returns. num_nota
                            ' carries the sCoo chosen above, not nro_venda.
                            oEnvio_dados_venda.dados.Add(New ClassEnvioSolleNix.Dados_Venda.Dado With {.cod_barras = oDrVendas.Item("cod_produto").ToString.Trim, .cod_parceiro = sPBM, .cod_unidade = oDrVendas.Item("cod_unidade").ToString.Trim, .cod_vendedor = oDrVendas.Item("cod_vendedor").ToString.Trim,
                                                                                                                    .crm = oDrVendas.Item("nro_crm").ToString.Trim, .dat_emissao = sDtMov.Insert(4, "-").Insert(7, "-"), .est_crm = oDrVendas.Item("cod_crmuf").ToString.Trim,
                                                                                                                    .flg_itemparceiro = If(sPBM = "0", "N", "S"), .hor_emissao = objSTR.RetString(objDATA.DToST(oDrVendas.Item("dta_hra_venda"), False).Trim, " ", 2).Trim, .id_vendas = sID,
                                                                                                                    .modelo_venda = sDtNFCupom, .nom_categoria = oDrVendas("dsc_linha_produto").ToString.Trim, .nom_condpag = sCondPag,
                                                                                                                    .nom_departamento = oDrVendas.Item("dsc_atributo_1").ToString.Trim, .nom_filial = drEmpresa.Item("dsc_loja").ToString.Trim, .nom_grupo = oDrVendas.Item("dsc_grupo_produto").ToString.Trim,
                                                                                                                    .nom_laborat = oDrVendas.Item("fab_dsc_fantasia").ToString.Trim, .nom_parceiro = sParceiro, .nom_produto = sProduto,
                                                                                                                    .num_cnpj = drEmpresa.Item("nro_cnpj").ToString.Trim, .num_nota = sCoo, .prc_comissao = If(dPer_Comissao > 0, objAUX.FormatDec(dPer_Comissao.ToString, 2, True), Nothing), .prc_icms = objAUX.FormatDec(oDrVendas.Item("per_tributacao").ToString, 2, True),
                                                                                                                    .qtd_produto = oDrVendas.Item("qtd_pedido"), .raz_social = drEmpresa.Item("dsc_razao_social").ToString.Trim, .tip_crm = oDrVendas.Item("cod_crm").ToString.Trim,
                                                                                                                    .tipo_venda = If(oDrVendas.Item("sts_item").ToString = "D", "DEVOLUCAO", "VENDAS"), .venda_delivery = "N", .vlr_comissao = If(dVlr_Comissao > 0, objAUX.FormatDec(dVlr_Comissao.ToString, 2, True), Nothing),
                                                                                                                    .vlr_custo = objAUX.FormatDec(oDrVendas.Item("valor_compra").ToString, 2, True), .vlr_desconto = objAUX.FormatDec(oDrVendas.Item("vlr_desc_total").ToString, 2, True), .vlr_pmc = objAUX.FormatDec(oDrVendas.Item("valor_venda").ToString, 2, True),
                                                                                                                    .vlr_unitario = objAUX.FormatDec(oDrVendas.Item("vlr_item").ToString, 2, True), .vlr_total = objAUX.FormatDec(oDrVendas.Item("vlr_liquido").ToString, 2, True)})
                        Else
                            ' A row already logged is passed over and the While goes on to the
                            ' next row, so the rows gathered before it are still sent.
                        End If

                        i += 1
                        If i > oDtVendas.Rows.Count - 1 Then
                            If oClassIntegracoes.tsStatus > ClassIntegracoes.ThreadStatus.Started Then oEnvio_dados_venda = Nothing : Exit For
                            Exit While
                        End If
                        oDrVendas = oDtVendas.Rows(i)
                    End While

                    If oEnvio_dados_venda IsNot Nothing AndAlso oEnvio_dados_venda.dados IsNot Nothing AndAlso oEnvio_dados_venda.dados.Count > 0 Then
                        Me.EnviarDadosVenda(oEnvio_dados_venda, sFuncao, sDtMov)
                        oEnvio_dados_venda = Nothing
                    End If
                    sDMAnt = sDtMov
                    i -= 1                 '<<---- nao pode contnuar o proximo DataRow,  Tem que estar Aqui,  Loop controlado se excluir 1 (da continuidade)
                Next
            End If

        Catch ex As Exception
            oClassIntegracoes.onDisplayMessageClasses("SolleNix-UP_Vendas: " & vbNewLine & If(sDtMov <> "", objDATA.SToC(sDtMov) & " - ", "") & If(sDados <> "", sDados, "") & vbNewLine & ex.Message, True)
        End Try
    End Sub

    ''' <summary>
    ''' Maintains the INI sections for one kind of data. With bApagar, it deletes the section and
    ''' its "Geral" entry for each day from sDtInicio to sDtFim, so those days are sent again. It
    ''' then reads every key of "Geral" and keeps those containing sSecao, ignoring case. For each,
    ''' it takes the day after the first space and drops the section when that day is more than ten
    ''' days before sDtFatAt.
    ''' </summary>
    Private Sub VerificarControleDiario(sSecao As String, sDtInicio As String, sDtFim As String, sDtFatAt As String, bApagar As Boolean)
        Dim dDtIni As Date
        Dim dDtFin As Date
        Dim sDt As String
        Dim sFiles As String, sFile As String
        Dim aFiles As String()

        If bApagar Then
            dDtIni = objDATA.SToD(sDtInicio)
            dDtFin = objDATA.SToD(sDtFim)
            ' OLE Automation date numbers step one whole day per pass, so both ends of the range
            ' are included.
            For d As Double = dDtIni.ToOADate To dDtFin.ToOADate
                sDt = objDATA.DToS(Date.FromOADate(d)).Trim
                If sDt <> "" Then
                    objINI.DelSecao(sSecao & " " & sDt, Me.FileINIInt)
                    objINI.DelChave("Geral", sSecao & " " & sDt, Me.FileINIInt)
                End If
            Next
        End If
        sFiles = ""
        ' The split below treats the result as the key names of "Geral" separated by null
        ' characters.
        objINI.VarInis("Geral", Nothing, sFiles, Me.FileINIInt, "R")
        sFiles = If(sFiles, "").Trim
        If sFiles <> String.Empty Then
            aFiles = sFiles.Split(vbNullChar)
            For Each sFile In aFiles
                If sFile <> String.Empty AndAlso sFile.IndexOf(sSecao, StringComparison.InvariantCultureIgnoreCase) > -1 Then
                    ' Keys have the form "kind day", as ControlarINI writes them, so the second
                    ' token is the day string.
                    sFile = objSTR.RetString(sFile, " ", 2).Trim
                    ' The comparison is strict: with sDtFatAt on day D, a section for D-11 is
                    ' removed and one for D-10 is kept.
                    If objDATA.SToD(sFile) < objDATA.SToD(sDtFatAt).AddDays(-10) Then
                        objINI.DelSecao(sSecao & " " & sFile, Me.FileINIInt)
                        objINI.DelChave("Geral", sSecao & " " & sFile, Me.FileINIInt)
                    End If
                End If
            Next
        End If
    End Sub

End Class
