' Collects card-payment sales for a date range, turns each sale into one record per installment
' grouped by sale day, writes each day as an XML file and hands it to ClassConciliadoraAPI for
' upload. Accepted uploads are recorded in an INI file for this integration. A caller builds the
' class once and calls Executar repeatedly. IsTimeOut and IniciarNovoTimer limit real work to one
' run per configured interval. ExecutarUP calls EnviarVendas each time the sale day changes and
' once at the end, and a successful upload triggers GravarVendasEnviadas, whose "O" marks make
' later automatic runs skip those sales. A manual range from the shared olstKeyF6Datas list
' replaces the automatic single-day range and is cleared after use.
Imports System.IO
Imports System.Xml.Serialization
Imports Auxiliares
Imports Auxiliares.Publicas

Public Class ClassConciliadora

    ''' <summary>
    ''' Default run interval in seconds; IniciarNovoTimer uses it when an integration's
    ''' TimeOutVendas is 0, and GetValoresDefault uses it as the default.
    ''' </summary>
    Const cstiTimeOutVendas As Integer = 60

    Dim oClassIntegracoes As ClassIntegracoes
    Dim oIntegracoesDados As ClassIntegracoes.IntegracoesAtivas
    Dim oIntegracoesDadosProdutos As List(Of ClassIntegracoes.IntegracoesDadosProdutos)

    ''' <summary>
    ''' Path of this integration's own INI file, which holds per-day lot numbers, record counts and
    ''' sent-sale marks.
    ''' </summary>
    Dim FileINIInt As String

    ''' <summary>
    ''' Caller mode; IsTimeOut returns True only for "U", so only that mode does any work in
    ''' Executar.
    ''' </summary>
    Dim sQuemChama As String
    ''' <summary>
    ''' Earliest time the next run may start; IsTimeOut compares it with Date.Now, and
    ''' IniciarNovoTimer moves it forward after each run.
    ''' </summary>
    Dim dTimerTH As Date

    ''' <summary>
    ''' Day keys in the form produced by objDATA.DToS; ExecutarUP reassigns the movement day on each
    ''' run, and it reassigns start and end whenever a manual range or a movement day is found.
    ''' </summary>
    Dim prDtMovimento As String
    Dim prDtInicio As String
    Dim prDtFim As String

    Public Property DtMovimento As String
        Get
            Return prDtMovimento
        End Get
        Set(ByVal value As String)
            prDtMovimento = value
        End Set
    End Property

    Public Property DtInicio As String
        Get
            Return prDtInicio
        End Get
        Set(ByVal value As String)
            prDtInicio = value
        End Set
    End Property

    Public Property DtFim As String
        Get
            Return prDtFim
        End Get
        Set(ByVal value As String)
            prDtFim = value
        End Set
    End Property


    Public Sub New(ByVal psQuemChama As String, _
                   ByVal poClassIntegracoes As ClassIntegracoes, _
                   ByVal poIntegracaoDados As ClassIntegracoes.IntegracoesAtivas, _
                   ByVal poIntegracoesDadosProdutos As List(Of ClassIntegracoes.IntegracoesDadosProdutos))

        Me.sQuemChama = psQuemChama

        Me.oClassIntegracoes = poClassIntegracoes
        Me.oIntegracoesDados = poIntegracaoDados
        Me.oIntegracoesDadosProdutos = poIntegracoesDadosProdutos

        ' Example: a Descricao of "X" gives PathIntegracao combined with "X", plus ".ini".
        Me.FileINIInt = Path.Combine(oClassIntegracoes.PathIntegracao, oIntegracoesDados.Descricao) + ".ini"

        Me.prDtMovimento = ""
        Me.prDtInicio = ""
        Me.prDtFim = ""

        ' Starting the timer at construction time lets the first Executar call run as soon as
        ' Date.Now moves past it, instead of waiting a full interval.
        Me.dTimerTH = Date.Now
    End Sub


    ''' <summary>
    ''' Registers sSecao under section "Geral" with value "V", then looks up sChave in sSecao
    ''' starting from sDefault; the result is whatever VarInis leaves in sRet, and Nothing becomes
    ''' an empty string. ExecutarUP uses it for the day's lot (default "") and for each sale's sent
    ''' mark (default "T").
    ''' </summary>
    Function ControlarINI(ByVal sSecao As String, ByVal sChave As String, ByVal sDefault As String) As String
        Dim sRet As String = sDefault

        objINI.VarInis("Geral", sSecao, "V", Me.FileINIInt, "RW")
        objINI.VarInis(sSecao, sChave, sRet, Me.FileINIInt, "RW")

        sRet = If(sRet, "")

        Return sRet
    End Function

    ''' <summary>
    ''' Serializes one day's batch, writes it to sFile in the integration folder and uploads it. It
    ''' does nothing when the batch has no records, which is the case on ExecutarUP's first call and
    ''' after a stop request clears registro. OK and ERRO messages appear only for manual ranges
    ''' (iPosKeyF6Datas &gt; -1).
    ''' </summary>
    Sub EnviarVendas(ByVal oXMLEnvioVenda As Integracao.XMLConciliadora.XMLEnvioVenda.registros, _
                     ByVal sFile As String, _
                     ByVal iPosKeyF6Datas As Integer)

        If oXMLEnvioVenda.registro IsNot Nothing AndAlso oXMLEnvioVenda.registro.Count > 0 Then

            Try
                Dim sXMLEnvioVenda As String = Integracoes.ClassPublicas.Gerar(Of XMLConciliadora.XMLEnvioVenda.registros)(oXMLEnvioVenda)

                sXMLEnvioVenda = If(sXMLEnvioVenda, "")

                If sXMLEnvioVenda <> String.Empty Then

                    ' sFile is rebased onto the integration folder only here, so the Finally block
                    ' looks in that folder only once this point is reached.
                    sFile = Path.Combine(oClassIntegracoes.PathIntegracao, sFile)

                    File.WriteAllText(sFile, sXMLEnvioVenda)

                    Dim oClassConciliadoraAPI As New ClassConciliadoraAPI(oClassIntegracoes, oIntegracoesDados)

                    ' Only an accepted upload marks the batch's sales as sent; after a failure
                    ' nothing is recorded, so a later automatic run over that day includes them
                    ' again.
                    If oClassConciliadoraAPI.PutVendasSistema(sFile) Then
                        Call GravarVendasEnviadas(oXMLEnvioVenda)
                        If iPosKeyF6Datas > -1 Then
                            oClassIntegracoes.onDisplayMessageClasses(msg:="<< OK", log:=If(iPosKeyF6Datas > -1 OrElse oClassIntegracoes.bDebugDSV = True, True, False))
                        End If
                    Else
                        If iPosKeyF6Datas > -1 Then
                            oClassIntegracoes.onDisplayMessageClasses(msg:="<< ERRO", log:=If(iPosKeyF6Datas > -1 OrElse oClassIntegracoes.bDebugDSV = True, True, False))
                        End If
                    End If

                End If

            Catch ex As Exception
                oClassIntegracoes.onDisplayMessageClasses(msg:="EnviarVendas: " + vbNewLine + ex.Message, log:=oClassIntegracoes.bDebugDSV)

            Finally
                ' After either result the XML is kept as a copy whose extension is replaced by
                ' "._temp.xml", because ChangeExtension adds the dot ("D.xml" becomes
                ' "D._temp.xml"). The copy overwrites any earlier one, and the original is
                ' deleted.
                If File.Exists(sFile) Then
                    File.Copy(sFile, Path.ChangeExtension(sFile, "_temp.xml"), True)
                    File.Delete(sFile)
                End If
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Entry point for each tick: it runs the work only when IsTimeOut allows it, and otherwise it
    ''' just logs the current time. Because IniciarNovoTimer runs after the work, the interval is
    ''' measured from the end of a run.
    ''' </summary>
    Public Sub Executar()

        If IsTimeOut() Then

            If sQuemChama = "U" Then
                oClassIntegracoes.onDisplayMessageClasses(msg:="Executando Conciliador-Envio", log:=oClassIntegracoes.bDebugDSV)
                ExecutarUP()
            Else
                oClassIntegracoes.onDisplayMessageClasses(msg:="Executando Conciliador-Retorno", log:=oClassIntegracoes.bDebugDSV)
                ExecutarDN()
            End If

            Call IniciarNovoTimer()

        Else
            oClassIntegracoes.onDisplayMessageClasses(msg:="Timer: " + Date.Now.ToString("HH:mm:ss"), log:=oClassIntegracoes.bDebugDSV)
        End If

    End Sub

    ''' <summary>
    ''' Chooses the date range, fetches the sales in it and turns each row into one record per
    ''' installment, with one batch per sale day. A batch is sent when the next row has a different
    ''' day, and the last batch is sent after the loop. Rows of the same day must therefore arrive
    ''' together, or that day is sent in several files under the same lot.
    ''' </summary>
    Private Sub ExecutarUP()

        Dim oXMLEnvioVenda As New XMLConciliadora.XMLEnvioVenda.registros
        Dim sCodigoAutorizacao As String

        Dim dtEnviarVendasAPI As DataTable

        Dim iPosKeyF6Datas As Integer = -1
        Dim iPosic As Integer

        Try

            ' Index of a manual date request for this integration in the shared list, or -1 for an
            ' automatic run; it decides the range, whether already-sent sales are sent again and
            ' whether progress is shown.
            iPosKeyF6Datas = oClassIntegracoes.FindIndexKeyF6Datas(oIntegracoesDados.Codigo)

            drEmpresa("dta_faturamento") = Integracoes.ClassPublicas.GetDataFaturamento(Auxiliar.TipoConexao.SQLServer)                 ' Coloquei Aqui, Para Nao Ficar Inicializando o Singleton... !

            Dim sDtHrMax As String = objDATA.DToS(drEmpresa("dta_faturamento"))

            ' Este Processo No BDE GC7 Gravava a Data maior existente entre TODAS as Tabelas de Vendas para nao infinitar enquanto existir vendas, mas aqui nao precisa..., bastando apenas execultar a cada minuto verificando o Timer....
            prDtMovimento = Integracoes.ClassPublicas.GetDataUltimoMovimento(sDtHrMax, Auxiliar.TipoConexao.SQLServer)

            ' Manual range: an empty end means a single day, and an empty movement day falls back
            ' to the end so the check below still passes. Example: start D1 with end "" gives the
            ' range D1 to D1.
            If iPosKeyF6Datas > -1 Then

                prDtInicio = oClassIntegracoes.olstKeyF6Datas(iPosKeyF6Datas).DtInicio
                prDtFim = oClassIntegracoes.olstKeyF6Datas(iPosKeyF6Datas).DtFim

                If prDtFim = String.Empty Then
                    prDtFim = prDtInicio
                End If

                If prDtMovimento = String.Empty Then
                    prDtMovimento = prDtFim
                End If

            ElseIf prDtMovimento <> String.Empty Then

                ' Automatic run: the range is just the last movement day. When there is neither a
                ' manual range nor a movement day, nothing is fetched.
                prDtInicio = prDtMovimento
                prDtFim = prDtInicio

            End If

            If prDtMovimento <> String.Empty Then

                Integracoes.ClassPublicas.VerificarControleDiario(prDtMovimento, Me.FileINIInt)

                dtEnviarVendasAPI = Nothing

                If iPosKeyF6Datas > -1 Then
                    oClassIntegracoes.onDisplayMessageClasses(msg:="(IC) De: " + objDATA.SToC(prDtInicio) + " Ate: " + objDATA.SToC(prDtFim), log:=True)
                End If

                ' The range covers whole days, from the start day at 00:00:00 to the end day at
                ' 23:59:59. The loop below relies on this call filling dtEnviarVendasAPI, and a
                ' False result skips sending entirely.
                If Integracoes.ClassPublicas.GetVendasConciliacao(dtEnviarVendasAPI, prDtInicio + " 00:00:00", prDtFim + " 23:59:59", Auxiliar.TipoConexao.SQLServer) Then    '  <= Trecho importante, verificar Inclusões/Subtrações referenteas itens com Datas Menores do que a de Inicio de Vendas (PickList/Cartões x Produtos) !!!

                    oXMLEnvioVenda.cabecalho = New XMLConciliadora.XMLEnvioVenda.registrosCabecalho
                    ' CUShort needs ClientId to be text that converts to a number from 0 to 65535;
                    ' anything else throws, and the outer Catch logs it before any batch is sent.
                    oXMLEnvioVenda.cabecalho.Empresa = CUShort(oIntegracoesDados.ClientId)
                    oXMLEnvioVenda.cabecalho.NomeSistema = "Welsarel - Welsarel " + objSTR.RetString("VERSÃO 2.0", " ", 2).Trim()
                    oXMLEnvioVenda.cabecalho.Versao = "3"

                    Dim sArqXMLEnvioVenda As String = ""
                    Dim sDataVenda As String = ""

                    sCodigoAutorizacao = ""

                    Dim sNSU As String

                    Dim sProdutosXSobraUltimaParcela As String = ""

                    ' Semicolon-separated product codes, read from online.ini in the current
                    ' directory, whose positive installment remainder goes on the last installment
                    ' instead of the first.
                    objINI.VarInis("Conciliadora", "Produtos x Sobra Ultima Parcela", sProdutosXSobraUltimaParcela, Path.Combine(CurDir(), "online.ini"), "RW")    ' Ex: "Cinema;Entrada"

                    For Each rowVendaAPI As DataRow In dtEnviarVendasAPI.Rows

                        ' A stop request drops the batch being built and leaves the loop; batches
                        ' of earlier days that were already sent stay sent.
                        If oClassIntegracoes.tsStatus > ClassIntegracoes.ThreadStatus.Started Then
                            oXMLEnvioVenda.registro = Nothing
                            Exit For
                        End If

                        ' A new sale day closes the current batch: the batch is sent, the header
                        ' gets that day's dates and lot, and the record list is emptied.
                        If sDataVenda = String.Empty OrElse sDataVenda <> objDATA.DToS(rowVendaAPI("dta_hra_venda")) Then

                            Call EnviarVendas(oXMLEnvioVenda, sArqXMLEnvioVenda, iPosKeyF6Datas)

                            sDataVenda = objDATA.DToS(rowVendaAPI("dta_hra_venda"))
                            sArqXMLEnvioVenda = sDataVenda + ".xml"

                            oClassIntegracoes.onDisplayMessageClasses(msg:="(IC) " + objDATA.SToC(sDataVenda), log:=If(iPosKeyF6Datas > -1 OrElse oClassIntegracoes.bDebugDSV = True, True, False))

                            Dim sLote As String = ControlarINI(sDataVenda, "Lote", "")

                            If sLote = String.Empty Then
                                ' With no stored lot, the lot is the day key without its first two
                                ' characters, followed by "001"; for an eight-digit key that makes
                                ' nine digits, which still fits Integer.Parse.
                                sLote = sDataVenda.Substring(2) + "001"
                            End If

                            oXMLEnvioVenda.cabecalho.DataInicial = objDATA.SToC(sDataVenda)
                            oXMLEnvioVenda.cabecalho.DataFinal = objDATA.SToC(sDataVenda)
                            oXMLEnvioVenda.cabecalho.Lote = Integer.Parse(sLote)
                            oXMLEnvioVenda.registro = Nothing
                        End If

                        ' Payment identifier made of the trimmed sale number, the terminal padded
                        ' to three digits, and the cashier. Example: sale "123", terminal "7" and
                        ' cashier "2" give "1230072". It is also the INI key that marks the sale
                        ' as sent.
                        Dim sSaleId = rowVendaAPI("nro_venda").ToString().Trim() + rowVendaAPI("cod_terminal").ToString().PadLeft(3, "0"c) + rowVendaAPI("cod_caixa").ToString()

                        sNSU = rowVendaAPI("tef_nro_nsu").ToString()

                        Dim sCodTef = rowVendaAPI("tef_cod_tef").ToString().Trim()

                        ' Manual ranges include every sale; automatic runs skip sales whose mark
                        ' in the day's section is "O", the mark GravarVendasEnviadas writes after
                        ' an accepted upload.
                        If iPosKeyF6Datas >= 0 OrElse ControlarINI(sDataVenda, sSaleId, "T") <> "O" Then

                            Dim iQuantidadeParcelas As Integer = CInt(rowVendaAPI("qtd_parcelas"))
                            Dim decVlrParcela = 0D
                            Dim decResto = 0D

                            ' A count of zero, one or less is treated as a single payment with no
                            ' split.
                            If iQuantidadeParcelas < 2 Then
                                iQuantidadeParcelas = 1
                            Else

                                ' Remainder example: 100.00 split in 3 with an installment value
                                ' of 33.33 gives 100.00 - 99.99 = 0.01, which is added to one
                                ' installment below.
                                decVlrParcela = Integracoes.ClassPublicas.Truncar(rowVendaAPI("vlr_pagamento") / iQuantidadeParcelas)
                                decResto = rowVendaAPI("vlr_pagamento") - (decVlrParcela * iQuantidadeParcelas)

                            End If

                            ' cod_relacionado is used only for the product lookup; inside the
                            ' installment loop sCodigoAutorizacao is overwritten with
                            ' tef_nro_autorizacao.
                            sCodigoAutorizacao = rowVendaAPI("cod_relacionado")
                            sCodigoAutorizacao = If(sCodigoAutorizacao, "").Trim()


                            Dim iIdProduto = -1

                            If oIntegracoesDadosProdutos IsNot Nothing AndAlso oIntegracoesDadosProdutos.Count > 0 Then
                                ' The product is the Codigo of the first entry whose key equals
                                ' cod_relacionado. It falls back to 99 when no entry matches or
                                ' the list is empty, and the empty case also logs a reminder.
                                iIdProduto = oIntegracoesDadosProdutos.FindIndex(Function(oItem) oItem.CodigoWelsarel = sCodigoAutorizacao)
                            Else
                                oClassIntegracoes.onDisplayMessageClasses(msg:="(IC) Verifique o Cadastro de Cartões x Produtos !", log:=True)
                            End If

                            If iIdProduto > -1 Then
                                iIdProduto = oIntegracoesDadosProdutos(iIdProduto).Codigo
                            Else
                                iIdProduto = 99
                            End If

                            For iLoop = 1 To iQuantidadeParcelas

                                ' The array grows by one element per record, and each installment
                                ' of a sale becomes its own record.
                                If oXMLEnvioVenda.registro Is Nothing Then iPosic = 1 Else iPosic = oXMLEnvioVenda.registro.Count + 1
                                Array.Resize(oXMLEnvioVenda.registro, iPosic)
                                iPosic -= 1

                                oXMLEnvioVenda.registro(iPosic) = New XMLConciliadora.XMLEnvioVenda.registrosRegistro

                                sCodigoAutorizacao = rowVendaAPI("tef_nro_autorizacao")
                                sCodigoAutorizacao = If(sCodigoAutorizacao, "").Trim()

                                ' An authorization equal to the NSU is dropped, and padding then
                                ' turns it into "000000".
                                If sNSU = sCodigoAutorizacao Then sCodigoAutorizacao = ""

                                If sCodigoAutorizacao <> "" Then

                                    ' Takes the last six characters of the value after it is
                                    ' left-padded with spaces to 100; the PadLeft below fills an
                                    ' empty value to "000000".
                                    sCodigoAutorizacao = sCodigoAutorizacao.PadLeft(100).Substring(94, 6)

                                End If
                                sCodigoAutorizacao = sCodigoAutorizacao.PadLeft(6, "0"c)

                                oXMLEnvioVenda.registro(iPosic).Produto = iIdProduto
                                oXMLEnvioVenda.registro(iPosic).CodigoAutorizacao = sCodigoAutorizacao
                                oXMLEnvioVenda.registro(iPosic).IdentificadorPagamento = sSaleId
                                oXMLEnvioVenda.registro(iPosic).DataVenda = objDATA.SToC(sDataVenda)

                                ' A single payment is sent as installment 0 of 0, with the full
                                ' rounded amount.
                                If iQuantidadeParcelas = 1 Then
                                    oXMLEnvioVenda.registro(iPosic).Parcela = 0
                                    oXMLEnvioVenda.registro(iPosic).TotalDeParcelas = 0
                                    oXMLEnvioVenda.registro(iPosic).ValorVendaParcela = Math.Round(rowVendaAPI("vlr_pagamento"), 2)
                                Else
                                    oXMLEnvioVenda.registro(iPosic).Parcela = iLoop
                                    oXMLEnvioVenda.registro(iPosic).TotalDeParcelas = iQuantidadeParcelas
                                    oXMLEnvioVenda.registro(iPosic).ValorVendaParcela = Math.Round(decVlrParcela, 2)
                                    ' A positive remainder goes on the last installment for listed
                                    ' products and on the first for all others, because decResto
                                    ' is zeroed once used. With 0.01 on 100.00 in 3: listed
                                    ' products get 33.33, 33.33, 33.34, and others get 33.34,
                                    ' 33.33, 33.33.
                                    If decResto > 0 Then
                                        If objSTR.InList(iIdProduto.ToString(), sProdutosXSobraUltimaParcela, ";") Then
                                            If iLoop = iQuantidadeParcelas Then
                                                oXMLEnvioVenda.registro(iPosic).ValorVendaParcela = Math.Round(oXMLEnvioVenda.registro(iPosic).ValorVendaParcela + decResto, 2)
                                                decResto = 0
                                            End If
                                        Else
                                            oXMLEnvioVenda.registro(iPosic).ValorVendaParcela = Math.Round(oXMLEnvioVenda.registro(iPosic).ValorVendaParcela + decResto, 2)
                                            decResto = 0
                                        End If

                                    ElseIf decResto < 0 Then
                                        ' A negative remainder always goes on the last installment
                                        ' and lowers it.
                                        If iLoop = iQuantidadeParcelas Then
                                            oXMLEnvioVenda.registro(iPosic).ValorVendaParcela = Math.Round(oXMLEnvioVenda.registro(iPosic).ValorVendaParcela + decResto, 2)
                                            decResto = 0
                                        End If
                                    End If
                                End If

                                ' Every installment carries the full sale total and the same NSU.
                                oXMLEnvioVenda.registro(iPosic).TotalVenda = Math.Round(rowVendaAPI("vlr_pagamento"), 2)
                                oXMLEnvioVenda.registro(iPosic).NSU = sNSU

                                ' Capture type is "1" when tef_cod_tef is empty, otherwise "2".
                                oXMLEnvioVenda.registro(iPosic).MeioCaptura = If(sCodTef = String.Empty, "1", "2")

                            Next

                        End If

                    Next

                    ' Repeats the stop check in case the stop came after the loop's last check, so
                    ' the final batch is not sent.
                    If oClassIntegracoes.tsStatus > ClassIntegracoes.ThreadStatus.Started Then
                        oXMLEnvioVenda.registro = Nothing
                    End If

                    EnviarVendas(oXMLEnvioVenda, sArqXMLEnvioVenda, iPosKeyF6Datas)

                End If

            End If

        Catch ex As Exception
            oClassIntegracoes.onDisplayMessageClasses(msg:="Conciliador-ExecutarUP: " + vbNewLine + ex.Message, log:=True)

        Finally

            ' Clearing the shared range entry in Finally makes a manual request run only once,
            ' even when the run failed.
            If iPosKeyF6Datas > -1 Then
                ' Reseta Variável Global para Evitar Processamento Posterior... !!!
                oClassIntegracoes.olstKeyF6Datas(iPosKeyF6Datas).DtInicio = ""
                oClassIntegracoes.olstKeyF6Datas(iPosKeyF6Datas).DtFim = ""
            End If

        End Try

    End Sub

    Private Sub ExecutarDN()
    End Sub

    ''' <summary>
    ''' Builds a new settings object with the default endpoint, empty credentials and the default
    ''' interval. It uses a local variable that hides the field of the same name, so this instance
    ''' is not changed.
    ''' </summary>
    Public Function GetValoresDefault(ByVal oenumIntegracao As ClassIntegracoes.enumIntegracao) As ClassIntegracoes.IntegracoesAtivas

        Dim oIntegracoesDados As New ClassIntegracoes.IntegracoesAtivas

        Try
            oIntegracoesDados.URL = "https://api.conciliadora.com.br/"      ' Url Online
            oIntegracoesDados.ClientId = ""
            oIntegracoesDados.Chave = ""
            oIntegracoesDados.Senha = ""
            oIntegracoesDados.TimeOutVendas = cstiTimeOutVendas     ' Intervalo em Segundos

            ' Credentials are filled in only when a source file exists at this path relative to
            ' the current directory.
            If System.IO.File.Exists("..\..\FormEvteVik.vb") = True Then
                oIntegracoesDados.ClientId = "YOUR_CLIENT_ID"
                oIntegracoesDados.Chave = "YOUR_API_KEY"
                oIntegracoesDados.Senha = "YOUR_PASSWORD"
            End If

        Catch ex As Exception
            oIntegracoesDados = Nothing
            Throw
        End Try

        Return oIntegracoesDados

    End Function

    ''' <summary>
    ''' Records an accepted batch in the integration INI: the day is listed under "Geral", and the
    ''' day's section gets the lot, the record count and an "O" for each payment identifier. The
    ''' count is of records, so a sale in three installments counts three and its identifier is
    ''' written three times.
    ''' </summary>
    Sub GravarVendasEnviadas(ByVal oXMLEnvioVenda As XMLConciliadora.XMLEnvioVenda.registros)

        ' The day key is converted back with CToS from the SToC form that ExecutarUP put in the
        ' header.
        Dim sDataMov As String = objDATA.CToS(oXMLEnvioVenda.cabecalho.DataInicial)

        objINI.VarInis("Geral", sDataMov, "V", Me.FileINIInt, "RW")

        objINI.VarInis(sDataMov, "Lote", oXMLEnvioVenda.cabecalho.Lote.ToString(), Me.FileINIInt, "W")

        objINI.VarInis(sDataMov, "Quantidade", oXMLEnvioVenda.registro.Count.ToString(), Me.FileINIInt, "W")

        For Each oReg In oXMLEnvioVenda.registro
            objINI.VarInis(sDataMov, oReg.IdentificadorPagamento, "O", Me.FileINIInt, "W")
        Next

    End Sub

    ''' <summary>
    ''' True only in mode "U", once Date.Now is past dTimerTH, and with a positive TimeOutVendas. A
    ''' negative interval therefore keeps it False, and any exception is swallowed and yields False.
    ''' </summary>
    Private Function IsTimeOut() As Boolean
        Dim bRet As Boolean = False

        Try

            If dTimerTH < Date.Now AndAlso sQuemChama = "U" Then
                bRet = oIntegracoesDados.TimeOutVendas > 0
            End If

        Catch ex As Exception
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Sets the next allowed start to now plus TimeOutVendas seconds, first writing 60 into
    ''' oIntegracoesDados when the interval is 0. Example: an interval of 0 becomes 60, so the next
    ''' run waits at least a minute.
    ''' </summary>
    Private Sub IniciarNovoTimer()

        Try

            If sQuemChama = "U" Then
                If oIntegracoesDados.TimeOutVendas = 0 Then
                    oIntegracoesDados.TimeOutVendas = cstiTimeOutVendas
                End If

                dTimerTH = Date.Now.AddSeconds(oIntegracoesDados.TimeOutVendas)

            End If

        Catch ex As Exception
        End Try

    End Sub

End Class
