' Executar is called over and over and lets ExecutarUP run only for a "U" caller, with TimeOutUP
' above zero, once the due time dTimerTH has passed; after each pass it moves that time TimeOutUP
' seconds ahead. ExecutarUP works out the days through Periodo, reads the sale items and then the
' purchase items, and calls the service once per row. Marca reads and writes the mark of each item
' in the INI file named after the integration. Both loops stop as soon as the shared thread status
' of ClassIntegracoes goes past Started.
Imports Auxiliares.Publicas
Imports Integracao.Integracoes.ClassPublicas

''' <summary>
''' The WSRalsaNex integration, created and run by ClassIntegracoes: on a "U" pass it sends the sale
''' items (inserir_sellout) and the purchase note items (inserir_sellin) of the day of the last
''' movement, or of the F6 range, to the RalsaNex SOAP service, one call per item. An item sent
''' without a SOAP fault is marked "O" in the integration's INI under its day and is not sent again.
''' </summary>
Public Class ClassWSRalsaNex
    ''' <summary>
    ''' The default gap between sending passes, in seconds (7200 s is two hours), handed out by
    ''' GetValoresDefault.
    ''' </summary>
    Private Const cstiTimeOutUP As Integer = 7200

    Private oClassIntegracoes As ClassIntegracoes
    Private oIntegracoesDados As ClassIntegracoes.IntegracoesAtivas
    Private oIntegracoesDadosProdutos As List(Of ClassIntegracoes.IntegracoesDadosProdutos)
    Private FileINIInt As String
    Private sQuemChama As String
    ''' <summary>
    ''' The time when the next sending pass is due. It starts at construction time, so the first
    ''' Executar call that meets the other conditions sends at once.
    ''' </summary>
    Private dTimerTH As Date

    Public Sub New(psQuemChama As String, poClassIntegracoes As ClassIntegracoes, poIntegracaoDados As ClassIntegracoes.IntegracoesAtivas, poIntegracoesDadosProdutos As List(Of ClassIntegracoes.IntegracoesDadosProdutos))
        sQuemChama = psQuemChama
        oClassIntegracoes = poClassIntegracoes
        oIntegracoesDados = poIntegracaoDados
        oIntegracoesDadosProdutos = poIntegracoesDadosProdutos
        ' Path of the marks file, built from the integration folder plus the integration's
        ' Descricao plus ".ini".
        FileINIInt = IO.Path.Combine(oClassIntegracoes.PathIntegracao, oIntegracoesDados.Descricao) & ".ini"
        dTimerTH = Date.Now
    End Sub

    Public Sub Executar()
        ' A TimeOutUP of 0 turns sending off. Any caller other than "U" only gets the timer
        ' message.
        If dTimerTH < Date.Now AndAlso sQuemChama = "U" AndAlso oIntegracoesDados.TimeOutUP > 0 Then
            oClassIntegracoes.onDisplayMessageClasses("Executando WSRalsaNex-Envio", oClassIntegracoes.bDebugDSV)
            ExecutarUP()
            ' The next due time is set after the pass ends, so a long pass does not shorten the
            ' gap. ExecutarUP catches its own exceptions, so this line is reached after a failed
            ' pass too.
            dTimerTH = Date.Now.AddSeconds(oIntegracoesDados.TimeOutUP)
        Else
            oClassIntegracoes.onDisplayMessageClasses("Timer: " & Date.Now.ToString("HH:mm:ss"), oClassIntegracoes.bDebugDSV)
        End If
    End Sub

    ''' <summary>
    ''' Default record for a new integration: the service address from the settings, an empty token,
    ''' and the default gap.
    ''' </summary>
    Public Function GetValoresDefault(oenumIntegracao As ClassIntegracoes.enumIntegracao) As ClassIntegracoes.IntegracoesAtivas
        Dim oRegIntegracao As New ClassIntegracoes.IntegracoesAtivas
        oRegIntegracao.URL = My.MySettings.Default.Integracao_RalsaNexWS_RalsaNex
        oRegIntegracao.Token = ""
        oRegIntegracao.TimeOutUP = cstiTimeOutUP
        Return oRegIntegracao
    End Function

    Private Sub ExecutarUP()
        ' Position of a pending F6 range for this integration's code. Periodo and the Finally
        ' block treat any value of -1 or lower as "no range".
        Dim iPosKeyF6Datas As Integer = oClassIntegracoes.FindIndexKeyF6Datas(oIntegracoesDados.Codigo)
        Try
            ' Refreshes the billing date before it is used. Its DToS text is the reference date
            ' for the last-movement and last-purchase lookups below.
            drEmpresa("dta_faturamento") = GetDataFaturamento(Auxiliares.Auxiliar.TipoConexao.Padrao)
            Dim sData As String = objDATA.DToS(drEmpresa("dta_faturamento"))
            Dim oWS As New RalsaNexWS.RalsaNex
            ' An empty URL keeps the proxy's own address.
            If oIntegracoesDados.URL <> String.Empty Then oWS.Url = oIntegracoesDados.URL

            Dim dtItens As DataTable = Nothing
            Dim sIni As String = "", sFim As String = ""
            ' Times are added so the query covers whole days: a single day D becomes D 00:00:00 to
            ' D 23:59:59.
            If Periodo(iPosKeyF6Datas, GetDataUltimoMovimento(sData, Auxiliares.Auxiliar.TipoConexao.SQLServer), sIni, sFim) AndAlso
               GetVendasItensWSRalsaNex(dtItens, sIni & " 00:00:00", sFim & " 23:59:59", Auxiliares.Auxiliar.TipoConexao.SQLServer) Then
                For Each oRow As DataRow In dtItens.Rows
                    If oClassIntegracoes.tsStatus > ClassIntegracoes.ThreadStatus.Started Then Exit For
                    ' Key of one sale item in the INI: sale number, terminal, sequence and product
                    ' joined by "_", for example 1500_02_3_789.
                    Dim sID As String = oRow("nro_venda").ToString.Trim & "_" & oRow("cod_terminal").ToString.Trim & "_" & oRow("ide_seqfis").ToString.Trim & "_" & oRow("cod_produto").ToString.Trim
                    Dim sDtMov As String = objDATA.DToS(oRow("dta_hra_venda"))
                    ' Only a mark of "O" skips the row. Any other value, including the default
                    ' "T", sends it.
                    If Marca("sellout", sDtMov, sID, "T") <> "O" Then
                        ' The customer's CNPJ/CPF, or the alternate document when that field is
                        ' blank.
                        Dim sCpf As String = If(oRow("cliente_cnpj_cpf").ToString.Trim <> "", oRow("cliente_cnpj_cpf").ToString.Trim, oRow("nro_cgcpf_altn").ToString.Trim)
                        ' DDD plus phone, or plus mobile when there is no phone. The outer Trim
                        ' removes the leading space when the DDD is blank.
                        Dim sFone As String = (oRow("cliente_nro_ddd").ToString.Trim & " " & If(oRow("cliente_nro_fone").ToString.Trim <> "", oRow("cliente_nro_fone").ToString.Trim, oRow("cliente_nro_celular").ToString.Trim)).Trim
                        ' Only the non-blank address parts are kept, joined with ", ".
                        Dim sEndereco As String = String.Join(", ", {oRow("cliente_nome_logradouro"), oRow("cliente_nro_imovel"), oRow("cliente_complemento"), oRow("cliente_bairro"), oRow("cliente_municipio"), oRow("cliente_uf"), oRow("cliente_nro_cep")}.Select(Function(o) o.ToString.Trim).Where(Function(s) s <> ""))
                        ' The tax code followed by the rate, with up to two decimals, when the
                        ' rate is positive: code "T" with 18.5 gives "T18.5". A rate of 0 gives
                        ' the code alone.
                        Dim sAliquota As String = oRow("cod_tributacao").ToString.Trim & If(CDbl(oRow("per_tributacao")) > 0, CDbl(oRow("per_tributacao")).ToString("0.##", Globalization.CultureInfo.InvariantCulture), "")
                        ' A null total discount is sent as Nothing, and the last value is PMU
                        ' times quantity rounded to cents (3.456 × 2 = 6.912 becomes 6.91). If the
                        ' call throws, control jumps to Catch: this item stays unmarked, and the
                        ' rest of the pass, including the purchases, is skipped until the next
                        ' pass.
                        oWS.inserir_sellout(oIntegracoesDados.Token, drEmpresa("nro_cnpj").ToString.Trim, CDate(oRow("dta_hra_venda")).ToString("yyyy-MM-dd HH:mm:ss"), CLng(oRow("nro_venda")), oRow("cod_terminal").ToString.Trim,
                                            CInt(oRow("ide_seqfis")), oRow("cod_produto").ToString.Trim, CDbl(oRow("qtd_pedido")), CDbl(oRow("vlr_liquido")), CDbl(oRow("qtd_estoque")), sAliquota,
                                            oRow("curva_abcq").ToString.Trim, oRow("nome_vendedor").ToString.Trim, oRow("sts_item").ToString.Trim,
                                            If(oRow("vlr_desc_total") Is DBNull.Value, CType(Nothing, Double?), CDbl(oRow("vlr_desc_total"))), oRow("tipopgto").ToString.Trim, oRow("bandeiracartaopgto").ToString.Trim,
                                            Math.Round(CDbl(oRow("vlr_pmu")) * CDbl(oRow("qtd_pedido")), 2), sCpf, sFone, oRow("cliente_email").ToString.Trim, sEndereco, "")
                        ' The mark is written only after the call has returned, so a failed item
                        ' is tried again on a later pass.
                        Marca("sellout", sDtMov, sID, "O")
                    End If
                Next
            End If

            dtItens = Nothing
            ' Purchases run only if the thread was not stopped during the sales, and their day
            ' comes from the last purchase rather than the last sale.
            If oClassIntegracoes.tsStatus <= ClassIntegracoes.ThreadStatus.Started AndAlso Periodo(iPosKeyF6Datas, GetDataUltimaCompra(sData, Auxiliares.Auxiliar.TipoConexao.SQLServer), sIni, sFim) AndAlso
               GetComprasItensWSRalsaNex(dtItens, sIni & " 00:00:00", sFim & " 23:59:59", Auxiliares.Auxiliar.TipoConexao.SQLServer) Then
                For Each oRow As DataRow In dtItens.Rows
                    If oClassIntegracoes.tsStatus > ClassIntegracoes.ThreadStatus.Started Then Exit For
                    ' The key also holds the item value, in invariant culture, so lines of one
                    ' note for the same product at different values get separate marks.
                    Dim sID As String = oRow("nro_nota").ToString.Trim & "_" & oRow("nro_serie").ToString.Trim & "_" & oRow("nro_cnpj").ToString.Trim & "_" & oRow("cod_produto").ToString.Trim & "_" & CDbl(oRow("vlr_item")).ToString(Globalization.CultureInfo.InvariantCulture)
                    Dim sDtMov As String = objDATA.DToS(oRow("dta_hra_nota"))
                    If Marca("sellin", sDtMov, sID, "T") <> "O" Then
                        ' Series and number go through Val. The partner name is the customer's
                        ' when flag_relaciona is "C", else the supplier's. A missing discount is
                        ' sent as 0. The unit price is net value divided by quantity, rounded (10
                        ' / 3 gives 3.33).
                        oWS.inserir_sellin(oIntegracoesDados.Token, drEmpresa("nro_cnpj").ToString.Trim, CDate(oRow("dta_hra_nota")).ToString("yyyy-MM-dd HH:mm:ss"), CInt(Val(oRow("nro_serie"))), CLng(Val(oRow("nro_nota"))),
                                           oRow("nro_cnpj").ToString.Trim, If(oRow("flag_relaciona").ToString.Trim = "C", oRow("cliente_descricao"), oRow("fornecedor_descricao")).ToString.Trim,
                                           oRow("cod_produto").ToString.Trim, CDbl(oRow("qtd_pedido")), CDbl(oRow("vlr_item")), If(oRow("vlr_desconto") Is DBNull.Value, 0, CDbl(oRow("vlr_desconto"))),
                                           Math.Round(CDbl(oRow("vlr_liquido")) / CDbl(oRow("qtd_pedido")), 2), oRow("descricao").ToString.Trim, "")
                        Marca("sellin", sDtMov, sID, "O")
                    End If
                Next
            End If

        Catch ex As Exception
            ' The error is always shown, whatever the debug flag.
            oClassIntegracoes.onDisplayMessageClasses("WSRalsaNex-ExecutarUP: " & vbNewLine & ex.Message, True)
        Finally
            ' A requested range runs once.
            If iPosKeyF6Datas > -1 Then
                ' The range is cleared even after a failed pass, so it is not retried.
                oClassIntegracoes.olstKeyF6Datas(iPosKeyF6Datas).DtInicio = ""
                oClassIntegracoes.olstKeyF6Datas(iPosKeyF6Datas).DtFim = ""
            End If
        End Try
    End Sub

    ''' <summary>The F6 range when one was asked for, else the single day sDtUltimo; False when there is no day.</summary>
    Private Function Periodo(iPosKeyF6Datas As Integer, sDtUltimo As String, ByRef sIni As String, ByRef sFim As String) As Boolean
        If iPosKeyF6Datas > -1 Then
            sIni = oClassIntegracoes.olstKeyF6Datas(iPosKeyF6Datas).DtInicio
            sFim = oClassIntegracoes.olstKeyF6Datas(iPosKeyF6Datas).DtFim
            ' A range with only one end given becomes that single day.
            If sFim = "" Then sFim = sIni
            If sIni = "" Then sIni = sFim
        Else
            sIni = sDtUltimo
            sFim = sDtUltimo
        End If
        ' With both dates empty, or no last-movement day, nothing is sent for this part.
        Return sIni <> ""
    End Function

    ''' <summary>Reads ("T" is the default for an unsent item) or, with "O", writes an item's mark in the section "function day".</summary>
    Private Function Marca(sFuncao As String, sDtMov As String, sID As String, sValor As String) As String
        ' The section is the function name, a space and the row's own day, so each item is marked
        ' under the day it happened rather than the day of the pass.
        objINI.VarInis(sFuncao & " " & sDtMov, sID, sValor, FileINIInt, If(sValor = "O", "W", "RW"))
        ' Returns an empty string when sValor is Nothing.
        Return If(sValor, "")
    End Function
End Class
