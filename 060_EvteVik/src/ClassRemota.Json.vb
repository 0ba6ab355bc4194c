' Keeps a store's product tax settings in step with a remote tax-rules service, and can log each
' exchange to a text file. CalreliaJson reads settings from Online.ini, builds the company and
' profile data, then walks the active or remote product list. For each product it queues a request
' item, saves a remote-product row, and sends the queue in batches through
' ClassCalrelia.Comunicar. It passes each answer to VerificaRetorno and VerificaJson, and after
' each accepted batch it saves a resume point in Online.ini. DebugJson is called after every send,
' and a summary and a fixed-width report file close the run.
Imports System.Text
Imports System.Windows.Forms
Imports Conexao
Imports Conexao.ADOSeven
Imports System.IO


Partial Public Class ClassRemota

    ''' <summary>
    ''' Writes one request/answer pair to Calrelia\Debug&lt;sProd&gt;.txt under the current
    ''' directory. It does so only when sDebug is "S" in any case, and warns instead when the first
    ''' builder is empty.
    ''' </summary>
    Private Shared Sub DebugJson(wTela As IWin32Window, sDebug As String, sbProduto As StringBuilder, sbRetorno As StringBuilder, sProd As String)
        ' Starts as Nothing so that the Finally block closes the writer only when it was actually
        ' opened.
        Dim objDebug As StreamWriter = Nothing
        Dim sArqLog As New String(vbNullString)

        Try
            ' ToUpper lets both "s" and "S" enable logging. A Nothing flag throws here, and the
            ' Catch below turns that into an error box.
            If sDebug.ToUpper = "S" Then
                If sbProduto.ToString <> String.Empty Then
                    sArqLog = FileSystem.CurDir & "\Calrelia\Debug" & sProd & ".txt"
                    If Not Directory.Exists(Path.GetDirectoryName(sArqLog)) Then Directory.CreateDirectory(Path.GetDirectoryName(sArqLog))
                    ' The old file is deleted first, because FileMode.OpenOrCreate would otherwise
                    ' overwrite an existing file from the start and leave its longer tail in
                    ' place. Each call therefore leaves only the latest pair.
                    If File.Exists(sArqLog) Then File.Delete(sArqLog)
                    ' Encoding.Default writes with the system's default code page rather than
                    ' UTF-8.
                    objDebug = New StreamWriter(New FileStream(sArqLog, FileMode.OpenOrCreate), Encoding.Default)

                    objDebug.WriteLine(sbProduto.ToString)
                    objDebug.WriteLine("")
                    objDebug.WriteLine("")
                    ' The separator line divides the first builder's text from the second
                    ' builder's text in the same file.
                    objDebug.WriteLine("*********************************Retorno*********************************")
                    objDebug.WriteLine("")
                    objDebug.WriteLine("")
                    objDebug.WriteLine(sbRetorno.ToString)
                    ' The writer is closed again in Finally, and closing an already closed
                    ' StreamWriter has no further effect.
                    objDebug.Close()
                Else
                    ' Nothing is written when the first builder is empty; the user only gets a
                    ' warning.
                    MessageBox.Show(wTela, "Arquivo Json Vazio", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If
        Catch ex As Exception
            ' Errors are shown rather than rethrown, so a failed log never stops the caller's
            ' batch loop.
            MessageBox.Show(wTela, ex.Message, "Erro DebugJson", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If objDebug IsNot Nothing Then objDebug.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Sends the store's products to the tax service in batches of QTD and records each product's
    ''' sales and purchase settings. On completion it shows the sent/returned totals and writes
    ''' Calrelia\Calrelia.txt. It returns True only when that final step runs, and any error is
    ''' rethrown as a new Exception.
    ''' </summary>
    Private Shared Function CalreliaJson(iTipo As Tipo_Comunica, wTela As IWin32Window) As Boolean
        ' Stays False unless the final summary step runs; every early exit returns False.
        Dim blnRetorno As Boolean

        Dim objComunica As New Integracao.ClassCalrelia
        Dim strDados As Integracao.ClassCalrelia.Dados = Nothing
        Dim strP As Integracao.ClassCalrelia.Produtos = Nothing

        Dim dsRetorno As New DataSet
        Dim struCalrelia As New Almevik.ProPublicas.Calrelia
        ' Passed to VerificaRetorno after each answer and then to VerificaJson. It is replaced
        ' with an empty list only after a batch is accepted.
        Dim objCalrelia As New List(Of Almevik.ProPublicas.Calrelia)
        Dim dPIS As Decimal
        Dim dCofins As Decimal
        Dim dReducao As Decimal
        Dim dST As Decimal
        Dim blnValido As Boolean
        Dim blnSel As Boolean
        Dim blnLista As Boolean
        Dim sSQL As New String(vbNullString)
        Dim sArqLog As New String(vbNullString)
        Dim sDtI As New String(vbNullString)
        Dim sDtF As New String(vbNullString)
        Dim sProd As New String(vbNullString)
        Dim sUp As New String(vbNullString)
        Dim sEanValido As New String(vbNullString)
        Dim sCtrl As New String(vbNullString)
        Dim sLista As New String(vbNullString)
        Dim sQTD As New String(vbNullString)
        Dim sTipoAtu As New String(vbNullString)
        Dim sUrl As New String(vbNullString)
        ' Cont counts the products in the current accepted-batch window and is reset when a batch
        ' is accepted. ContEnv is never reset, and it alone drives when a batch is sent.
        Dim Cont As Integer
        Dim ContEnv As Integer
        Dim sbProduto As New StringBuilder
        Dim sbCalrelia As New StringBuilder
        Dim sbDebug As New StringBuilder
        Dim sbResult As New StringBuilder
        Dim dt As New DataTable
        Dim dtOperacao As New DataTable
        Dim dtProduto As New DataTable
        Dim objCmd As New GenericCommand
        Dim sMsgDados As String
        Try
            blnRetorno = False
            sCtrl = "N"
            sLista = "S"
            ' sDtI is the start time for the report footer. sDtF is the date filter passed to
            ' SelectItens for the final totals.
            sDtI = _oData.DToCT(Date.Now)
            sDtF = _oData.DToST(Util.PegaData, False)
            objCmd.Connection = GenericCommand.GenericConnection

            ' The numeric literal is converted to the string "2" and then handed to the INI call
            ' as the starting value of Fiscal/Tipo.
            sTipoAtu = 2
            Auxiliares.Publicas.objINI.VarIni("Fiscal", "Tipo", sTipoAtu, FileSystem.CurDir & "\Online.ini", "RW")
            Auxiliares.Publicas.objINI.VarIni("Fiscal", "Produto", sProd, FileSystem.CurDir & "\Online.ini", "R")
            ' Each setting is passed in with its starting value (Debug "N", "Ean Valido" "S", QTD
            ' empty). Produto is opened in "R" mode, and it is written only after an accepted
            ' batch and deleted on completion.
            Auxiliares.Publicas.objINI.VarIni("Fiscal", "Debug", sCtrl, FileSystem.CurDir & "\Online.ini", "RW")
            Auxiliares.Publicas.objINI.VarIni("Fiscal", "QTD", sQTD, FileSystem.CurDir & "\Online.ini", "RW")
            Auxiliares.Publicas.objINI.VarIni("Fiscal", "Ean Valido", sLista, FileSystem.CurDir & "\Online.ini", "RW")

            ' Only companies whose COD_RAMO is "M" are asked whether to update the product list.
            ' The answer, blnSel, is passed on to VerificaRetorno and VerificaJson.
            If Auxiliares.Publicas.drEmpresa("COD_RAMO").ToString.ToUpper = "M" Then
                blnSel = MessageBox.Show(wTela, "Atualiza Lista de Produto?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes
            Else
                blnSel = False
            End If

            ' Any alert that is still open is closed before a fresh one is shown for this run.
            Auxiliares.Auxiliar.FechaShow(_oMsg)
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Selecionando Produtos Ativo!"
            _oMsg.Show(wTela)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            ' Header row of the fixed-width report that builds up in sbCalrelia. VerificaJson
            ' receives sbCalrelia, and it is written to Calrelia.txt at the end.
            sbCalrelia.AppendLine(Auxiliares.Publicas.objSTR.PadR("Produto", 14, Chr(32)) &
                                  Auxiliares.Publicas.objSTR.PadR("NCM", 10, Chr(32)) &
                                  Auxiliares.Publicas.objSTR.PadR("Trib.", 6, Chr(32)) &
                                  Auxiliares.Publicas.objSTR.PadR("%Trib", 6, Chr(32)) &
                                  Auxiliares.Publicas.objSTR.PadR("Sit", 6, Chr(32)) &
                                  Auxiliares.Publicas.objSTR.PadR("%Sit", 6, Chr(32)) &
                                  Auxiliares.Publicas.objSTR.PadR("CFOP", 6, Chr(32)) &
                                  Auxiliares.Publicas.objSTR.PadR("IPI", 6, Chr(32)) &
                                  Auxiliares.Publicas.objSTR.PadR("PIS", 6, Chr(32)) &
                                  Auxiliares.Publicas.objSTR.PadR("COFINS", 7, Chr(32)) &
                                  Auxiliares.Publicas.objSTR.PadR("LISTA", 6, Chr(32)) &
                                  Auxiliares.Publicas.objSTR.PadR("CFOPFORA", 9, Chr(32)))

            ' The string is compared with the number 1 through implicit conversion. Regime 1 gives
            ' sUp = 1, and any other regime gives 3; sUp is handed to both checking routines.
            If Auxiliares.Publicas.drEmpresa("COD_REGIME").ToString.Trim <> 1 Then
                sUp = 3
            Else
                sUp = 1
            End If

            ' A saved resume product forces the active-product query, so that the skip logic below
            ' can find that product again.
            If iTipo = Tipo_Comunica.ProdutoAtivo OrElse sProd <> String.Empty Then
                objCmd.CommandText = LandeZaOn.ProdutoAtivo(Almevik.ProPublicas.sCodLoja)
            Else
                objCmd.CommandText = LandeZaOn.ProdutoRemoto(Almevik.ProPublicas.sCodLoja)
            End If

            strDados.strEmit = New Integracao.ClassCalrelia.Emitente
            strDados.strPerfil = New Integracao.ClassCalrelia.Perfil

            Almevik.ProPublicas.Configuracao(wTela, "CALRELIA", "URL", sUrl, Almevik.ProPublicas.ConfiguracaoEnum.Integracao, String.Empty, Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SQLSERVER, "R")

            ' When no URL is configured for the store, a built-in service address is used.
            If sUrl = String.Empty Then sUrl = "http://consultatributos.com.br:8080/api/v3/public/SaneamentoGrades"

            strDados.sUrl = sUrl
            strDados.sUsuario = "<USUARIO>"
            strDados.sSenha = "<SENHA>"

            strDados.strEmit.sCnpj = Auxiliares.Publicas.drEmpresa("NRO_CNPJ").ToString
            strDados.strEmit.sAmbiente = sTipoAtu
            strDados.strEmit.sCnae = ""
            strDados.strEmit.sCrt = Auxiliares.Publicas.drEmpresa("COD_REGIME").ToString
            strDados.strEmit.sIndIE = ""
            strDados.strEmit.sUf = Auxiliares.Publicas.drEmpresa("UF")

            ' Only regime codes 1, 2 and 3 are mapped; any other code leaves sRegime unset.
            Select Case Auxiliares.Publicas.drEmpresa("COD_REGIME").ToString
                Case "1"
                    strDados.strEmit.sRegime = "SN"
                Case "2"
                    strDados.strEmit.sRegime = "LP"
                Case "3"
                    strDados.strEmit.sRegime = "LR"
            End Select

            ' The profile sent with every batch is fixed: CFOP 5102, origin 0, purpose 0, plus a
            ' Simples flag taken from regime 1.
            strDados.strPerfil.sCFOP = "5102"
            strDados.strPerfil.sOrigem = "0"
            strDados.strPerfil.sFinalidade = "0"

            If Auxiliares.Publicas.drEmpresa("COD_REGIME").ToString = "1" Then
                strDados.strPerfil.sSimples = "S"
            Else
                strDados.strPerfil.sSimples = "N"
            End If

            strDados.strProd = New List(Of Integracao.ClassCalrelia.Produtos)
            objCalrelia = New List(Of Almevik.ProPublicas.Calrelia)

            ' When the query fails or returns no rows, the method skips everything and returns
            ' False.
            If _oAdo.GenericReadSql(dtProduto, objCmd, "Produto") AndAlso dtProduto.Rows.Count > 0 Then
                Dim sProduto As New StringBuilder
                ' A QTD that is not numeric is replaced by 500 and saved back, so the Mod in the
                ' batch test always gets a usable integer.
                If Auxiliares.Publicas.objAUX.TestNumero(sQTD) = False Then
                    sQTD = "500"
                    Auxiliares.Publicas.objINI.VarIni("Fiscal", "QTD", sQTD, FileSystem.CurDir & "\Online.ini", "W")
                End If

                For i As Integer = 0 To dtProduto.Rows.Count - 1
                    Dim drProd As DataRow = dtProduto.Rows(i)
                    _oMsg.lblMSG.Text = "Selecionando " & drProd("COD_PRODUTO").ToString
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()

                    ' Resuming: rows are skipped until the saved product code is met. That row is
                    ' skipped too, and clearing sProd lets the rows after it be processed. If the
                    ' code is never found, no product is sent.
                    If sProd <> String.Empty AndAlso sProd = drProd("COD_PRODUTO").ToString Then
                        sProd = String.Empty
                    Else
                        If sProd = String.Empty Then
                            struCalrelia = New Almevik.ProPublicas.Calrelia

                            ' With "Ean Valido" set to S, only codes that pass ValidaEAN are sent.
                            ' Any other value accepts every code.
                            If sLista.ToUpper = "S" Then
                                blnValido = Auxiliares.Auxiliar.ValidaEAN(drProd("COD_PRODUTO").ToString)
                            Else
                                blnValido = True
                            End If

                            If blnValido Then
                                strP = New Integracao.ClassCalrelia.Produtos
                                strP.sCodigo = drProd("COD_PRODUTO")
                                strP.sCodInterno = "N"
                                ' The description has accents and special characters stripped
                                ' before sending. An empty result becomes "XXXX", so the item
                                ' never goes out without a description.
                                strP.sDescricao = Auxiliares.Publicas.objAUX.TiraCaracter(Auxiliares.Publicas.objAUX.TiraAcento(drProd("DSC_PRODUTO")))

                                If strP.sDescricao Is Nothing OrElse strP.sDescricao = String.Empty Then strP.sDescricao = "XXXX"

                                strDados.strProd.Add(strP)
                                struCalrelia.sNcm = drProd("DSC_CLASSIFICACAO").ToString.Trim
                                struCalrelia.sCodProduto = drProd("COD_PRODUTO").ToString.Trim
                                struCalrelia.sDescricao = drProd("DSC_PRODUTO").ToString.Trim
                                ' FormatDec output has its comma turned into a dot. A sale value
                                ' formatted as 12,50 becomes "12.50", which Val later reads back
                                ' as 12.5.
                                struCalrelia.svVenda = Auxiliares.Publicas.objAUX.FormatDec(drProd("VALOR_VENDA"), 2).ToString.Replace(",", ".")
                                struCalrelia.spReducao = Auxiliares.Publicas.objAUX.FormatDec(0, 4).ToString.Replace(",", ".")
                                struCalrelia.spMVAST = Auxiliares.Publicas.objAUX.FormatDec(0, 4).ToString.Replace(",", ".")
                                struCalrelia.svPautaST = Auxiliares.Publicas.objAUX.FormatDec(0, 4).ToString.Replace(",", ".")
                                struCalrelia.sNatureza = String.Empty

                                dtOperacao = New DataTable
                                ' The lookup's arguments depend only on the store and the "S"
                                ' (sales) flag, not on the product. Every product therefore takes
                                ' the first row of the same result.
                                objCmd.CommandText = LandeZaOn.PesquisaOperacaoFiscal(Almevik.ProPublicas.sCodLoja, "S")
                                If _oAdo.GenericReadSql(dtOperacao, objCmd, "TB_OPERACAO_FISCAL") AndAlso dtOperacao.Rows.Count > 0 Then
                                    Dim drProduto As DataRow = dtOperacao.Rows(0)
                                    struCalrelia.sCST = drProduto("COD_SITUACAO").ToString.Trim
                                    struCalrelia.sCFOPVenda = drProduto("COD_CFOP").ToString.Trim
                                    struCalrelia.sPisSaida = drProduto("COD_PIS").ToString.Trim
                                    struCalrelia.sCofinsSaida = drProduto("COD_COFINS").ToString.Trim
                                    struCalrelia.sIcms = drProduto("COD_TRIBUTACAO").ToString.Trim
                                    ' sArqLog is reused here to carry the origin code into
                                    ' @CODORIGEM below.
                                    sArqLog = drProduto("COD_ORIGEM").ToString.Trim
                                    struCalrelia.spIcms = Auxiliares.Publicas.objAUX.FormatDec(drProduto("PER_TRIBUTACAO"), 4).ToString.Replace(",", ".")
                                    struCalrelia.spIPI = Auxiliares.Publicas.objAUX.FormatDec(drProduto("VLR_IPI"), 4).ToString.Replace(",", ".")
                                    dCofins = drProduto("PER_COFINS")
                                    dPIS = drProduto("PER_PIS")
                                    drProduto = Nothing
                                Else
                                    struCalrelia.sCST = String.Empty
                                    struCalrelia.sCFOPVenda = String.Empty
                                    struCalrelia.sPisSaida = String.Empty
                                    struCalrelia.sCofinsSaida = String.Empty
                                    struCalrelia.sIcms = String.Empty
                                    sArqLog = String.Empty
                                    struCalrelia.spIcms = Auxiliares.Publicas.objAUX.FormatDec(0, 4).ToString.Replace(",", ".")
                                    struCalrelia.spIPI = Auxiliares.Publicas.objAUX.FormatDec(0, 4).ToString.Replace(",", ".")
                                    dCofins = 0
                                    dPIS = 0
                                End If

                                dtOperacao = New DataTable
                                ' The "E" (purchase) operation supplies only the entry PIS and
                                ' COFINS codes.
                                objCmd.CommandText = LandeZaOn.PesquisaOperacaoFiscal(Almevik.ProPublicas.sCodLoja, "E")
                                If _oAdo.GenericReadSql(dtOperacao, objCmd, "TB_OPERACAO_FISCAL") AndAlso dtOperacao.Rows.Count > 0 Then
                                    Dim drProduto As DataRow = dtOperacao.Rows(0)
                                    struCalrelia.sPisEntrada = drProduto("COD_PIS").ToString.Trim
                                    struCalrelia.sCofinsEntrada = drProduto("COD_COFINS").ToString.Trim
                                    drProduto = Nothing
                                Else
                                    struCalrelia.sPisEntrada = String.Empty
                                    struCalrelia.sCofinsEntrada = String.Empty
                                End If

                                Cont += 1
                                ContEnv += 1

                                ' objCmd is shared by every query in this loop, so old parameters
                                ' must be cleared before the insert is built.
                                objCmd.Parameters.Clear()
                                objCmd.Parameters.AddWithValue("@CODPRODUTO", struCalrelia.sCodProduto.ToString.Trim)
                                objCmd.Parameters.AddWithValue("@CODTRIBUTACAO", IIf(struCalrelia.sIcms.ToString.Trim <> String.Empty, struCalrelia.sIcms.Trim, Convert.DBNull))
                                ' Val reads the dot-formatted text regardless of culture, so
                                ' "18.0000" is stored as 18.
                                objCmd.Parameters.AddWithValue("@PERTRIBUTACAO", Val(struCalrelia.spIcms))
                                objCmd.Parameters.AddWithValue("@CODSITUACAO", IIf(struCalrelia.sCST.ToString.Trim <> String.Empty, struCalrelia.sCST.Trim, Convert.DBNull))
                                objCmd.Parameters.AddWithValue("@CODCFOP", struCalrelia.sCFOPVenda.ToString.Trim)
                                objCmd.Parameters.AddWithValue("@FLGOPERACAO", "S")
                                objCmd.Parameters.AddWithValue("@CODORIGEM", sArqLog)
                                objCmd.Parameters.AddWithValue("@VLRIPI", Val(struCalrelia.spIPI))
                                objCmd.Parameters.AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja)
                                objCmd.Parameters.AddWithValue("@CODPIS", struCalrelia.sPisSaida.ToString.Trim)
                                objCmd.Parameters.AddWithValue("@CODCOFINS", struCalrelia.sCofinsSaida.ToString.Trim)
                                objCmd.Parameters.AddWithValue("@PERCOFINS", dCofins)
                                objCmd.Parameters.AddWithValue("@PERPIS", dPIS)
                                objCmd.Parameters.AddWithValue("@PERSITUACAO", Val(struCalrelia.spIcmsST))
                                objCmd.Parameters.AddWithValue("@PERMVA", Val(struCalrelia.spMVAST))
                                objCmd.Parameters.AddWithValue("@DSCCLASSIFICACAO", struCalrelia.sNcm.ToString.Trim)
                                objCmd.Parameters.AddWithValue("@FLGFISCAL", Auxiliares.Publicas.drEmpresa("FLG_FISCAL").ToString.Trim)
                                ' Each saved row is flagged N in FLGSTATUSREMOTO; the final
                                ' SelectItens totals are read from TB_PRODUTO_FISCAL_REMOTO.
                                objCmd.Parameters.AddWithValue("@FLGSTATUSREMOTO", "N")
                                objCmd.CommandText = LandeZaOn.InsertProdutoRemoto
                                _oAdo.GenericExecSqlNonQuery(objCmd, , , , True)
                            End If

                            ' A batch goes out on the first valid product and then whenever
                            ' ContEnv is a multiple of QTD. With QTD 500, sends happen at ContEnv
                            ' 1, 500, 1000 and so on, so the first batch holds one product and the
                            ' next up to 499.
                            If blnValido AndAlso (ContEnv = 1 OrElse (ContEnv > 1 AndAlso (ContEnv Mod Convert.ToInt32(sQTD)) = 0 AndAlso strDados.strProd.Count > 0)) Then
                                sbDebug = New StringBuilder
                                sbResult = New StringBuilder

                                _oMsg.lblMSG.Text = "Enviando Dados"
                                _oMsg.lblMSG.Refresh()
                                _oMsg.Refresh()
                                ' DoEvents lets the alert repaint before the blocking service
                                ' call.
                                System.Windows.Forms.Application.DoEvents()

                                ' blnValido now holds whether the call succeeded. It is set again
                                ' for the next row by the EAN check.
                                blnValido = objComunica.Comunicar(wTela, strDados, dsRetorno, sbResult, sbDebug)
                                _oMsg.lblMSG.Text = "Verificando Retorno"
                                _oMsg.lblMSG.Refresh()
                                _oMsg.Refresh()
                                ' The loop index is converted to the file-name suffix, so at i =
                                ' 499 the pair goes to Calrelia\Debug499.txt. Nothing is written
                                ' unless Debug is S.
                                DebugJson(wTela, sCtrl, sbResult, sbDebug, i)

                                If blnValido Then
                                    ' VerificaRetorno runs only when the answer has a GRUPOS table
                                    ' with at least one row.
                                    If dsRetorno.Tables.Count > 0 AndAlso dsRetorno.Tables.IndexOf("GRUPOS") >= 0 AndAlso dsRetorno.Tables("GRUPOS").Rows.Count > 0 Then VerificaRetorno(dsRetorno, objCalrelia, blnSel, sUp)

                                    System.Windows.Forms.Application.DoEvents()

                                    ' The resume point is saved only after the answer is accepted.
                                    ' If it is not accepted, strProd and objCalrelia keep their
                                    ' items, so those products go again with the next batch.
                                    If objCalrelia.Count > 0 AndAlso VerificaJson(objCalrelia, sbCalrelia, sUp, wTela, blnSel, True) Then
                                        sProd = drProd("COD_PRODUTO").ToString.Trim
                                        Auxiliares.Publicas.objINI.VarIni("Fiscal", "Produto", sProd, FileSystem.CurDir & "\Online.ini", "W")
                                        sProd = String.Empty

                                        ' Only the per-window counter is reset; ContEnv keeps
                                        ' counting, so the batch spacing stays on multiples of
                                        ' QTD.
                                        Cont = 0

                                        sProduto = New StringBuilder

                                        ' A new alert is shown for the next window of products.
                                        _oMsg = New Auxiliares.FrmShowAlert
                                        _oMsg.Show(wTela)

                                        _oMsg.lblMSG.Text = "Selecionado Produtos!"
                                        _oMsg.lblMSG.Refresh()
                                        _oMsg.Refresh()
                                        ' The queue and the result list start empty, so the next
                                        ' batch holds only products that come after the saved
                                        ' resume point.
                                        strDados.strProd = New List(Of Integracao.ClassCalrelia.Produtos)
                                        objCalrelia = New List(Of Almevik.ProPublicas.Calrelia)
                                    End If
                                End If
                            End If
                        End If
                        drProd = Nothing
                    End If
                Next

                ' Products left over since the last accepted batch are sent once more here. Their
                ' debug file takes the total row count as its suffix.
                If strDados.strProd.Count > 0 Then
                    sbDebug = New StringBuilder
                    sbResult = New StringBuilder
                    objComunica.Comunicar(wTela, strDados, dsRetorno, sbResult, sbDebug)
                    DebugJson(wTela, sCtrl, sbResult, sbDebug, dtProduto.Rows.Count)

                    If dsRetorno.Tables.Count > 0 AndAlso dsRetorno.Tables.IndexOf("GRUPOS") >= 0 AndAlso dsRetorno.Tables("GRUPOS").Rows.Count > 0 Then VerificaRetorno(dsRetorno, objCalrelia, blnSel, sUp)

                    ' blnLista is set only when there are results to check. If none remain, it
                    ' stays False and the summary below is skipped.
                    If objCalrelia.Count > 0 Then _
                        blnLista = VerificaJson(objCalrelia, sbCalrelia, sUp, wTela, blnSel, True)
                Else
                    ' With nothing left to send, the run counts as complete.
                    blnLista = True
                End If

                If blnLista Then
                    dt = New DataTable
                    dReducao = 100
                    sMsgDados = String.Empty

                    ' The resume key is deleted so that the next run starts from the first
                    ' product.
                    Auxiliares.Publicas.objINI.DelChave("Fiscal", "Produto", FileSystem.CurDir & "\Online.ini")

                    objCmd.CommandText = LandeZaOn.SelectItens(Almevik.ProPublicas.sCodLoja, Auxiliares.Publicas.drEmpresa("FLG_FISCAL").ToString.Trim, sDtF)
                    If _oAdo.GenericReadSql(dt, objCmd, "TB_PRODUTO_FISCAL_REMOTO") AndAlso dt.Rows.Count > 0 Then
                        ' dST is the total of not-OK plus OK rows. If SelectItens returns nothing,
                        ' it stays 0 and the report says 0 products sent.
                        dST = dt.Rows(0)("NOK") + dt.Rows(0)("OK")
                        If dt.Rows(0)("NOK") > 0 Then
                            ' This equals OK / total × 100. For NOK 20 and OK 80, dST is 100 and
                            ' (20 − 100) / 100 × −100 = 80. With NOK 0 the value stays at 100.
                            dReducao = ((dt.Rows(0)("NOK") - dST) / dST) * -100
                        End If

                        sMsgDados = "Total de Produtos Enviados: " & dST &
                            vbNewLine & "Total de Produtos Retornados: " & dt.Rows(0)("OK") &
                            " (" & Auxiliares.Publicas.objAUX.FormatDec(dReducao, 2, False) & "%)"

                    End If

                    MessageBox.Show(wTela, "Operação Fiscal Atualizada com Sucesso." & vbNewLine & sMsgDados, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    blnRetorno = True
                    ' The report file is deleted and written again, so it holds only the latest
                    ' completed run.
                    sArqLog = FileSystem.CurDir & "\Calrelia\Calrelia.txt"
                    If Not Directory.Exists(Path.GetDirectoryName(sArqLog)) Then Directory.CreateDirectory(Path.GetDirectoryName(sArqLog))
                    If File.Exists(sArqLog) Then File.Delete(sArqLog)
                    sbCalrelia.AppendLine("Iniciou: " & sDtI & " e Terminou: " & _oData.DToCT(Date.Now))
                    sbCalrelia.AppendLine("Produtos Enviados " & dST)

                    Dim objDebug As New StreamWriter(New FileStream(sArqLog, FileMode.OpenOrCreate), Encoding.Default)
                    objDebug.WriteLine(sbCalrelia.ToString)
                    objDebug.Close()
                End If
            End If
        Catch ex As Exception
            ' Any failure, including those from file writes or the service, reaches the caller as
            ' a new Exception whose message starts with a fixed prefix.
            Throw New Exception("Erro CalreliaButton_Click" & vbNewLine & ex.Message)
        End Try

        Return blnRetorno
    End Function

End Class
