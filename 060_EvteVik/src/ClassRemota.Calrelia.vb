' Sends the store's products, with their fiscal data, to a SOAP product-consultation service in
' XML batches, and hands each reply to VerificaXmlFiscal. Products come from the local database.
' Each product is enriched from the store's sale and entry fiscal operations and also inserted
' into the remote product table before it is sent. Progress is kept in Online.ini under
' Fiscal/Produto: after a batch is accepted, the last product code is written there, and the next
' run skips rows up to it. The run is logged to Calrelia\Calrelia.txt. DesconectaRemoto separately
' closes a SQL connection unless it is still opening.
Imports Auxiliares
Imports Conexao
Imports Conexao.ADOSeven
Imports Quitacao.Quitacao
Imports System.Text
Imports System.Windows.Forms
Imports EvteVik.ClassNota
Imports Microsoft.Reporting.WinForms
Imports Auxiliares.Publicas
Imports Almevik.ProPublicas

Partial Public Class ClassRemota


    ''' <summary>
    ''' The result is set to True before Close is tried, so a failing Close surfaces as an exception
    ''' rather than a False return. Any error is rethrown with the method name prefixed to its
    ''' message.
    ''' </summary>
    Private Function DesconectaRemoto(ByRef oConexao As SqlClient.SqlConnection) As Boolean

        Try
            DesconectaRemoto = True
            ' Close is skipped only while the connection is in the Connecting state; every other
            ' state is closed.
            If Not oConexao.State = ConnectionState.Connecting Then
                oConexao.Close()
            End If
        Catch ex As Exception
            Throw New Exception("DesconectaRemoto-" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Returns True only after the whole list has been processed and the final check accepted. Any
    ''' early exit returns False: a service error text, an unknown CNPJ, or no product rows. wTela
    ''' owns every message box and the progress alert.
    ''' </summary>
    Private Shared Function Calrelia(ByVal iTipo As Tipo_Comunica, ByVal wTela As IWin32Window) As Boolean

        Dim iContador, iTotal As Integer
        Dim bRetornoOk, bEanValido, bAtualizaLista As Boolean
        Dim oCommand As New GenericCommand
        Dim wsCalrelia As New FormPro001.Calrelia.ConsultaProdutosSoapClient
        Dim stCalrelia As Almevik.ProPublicas.Calrelia
        Dim sbXml As New StringBuilder
        Dim sbLog As New StringBuilder
        Dim sbRetorno As New StringBuilder
        Dim dPerCofins As Decimal
        Dim dPerPis As Decimal
        Dim dTotal As Decimal
        Dim dPercentual As Decimal
        Dim dtItens As New DataTable
        Dim dtOperacao As New DataTable
        Dim dtProduto As New DataTable
        Dim sResumo As New String(String.Empty)
        Dim sInicio As New String(String.Empty)
        Dim sRegime As New String(String.Empty)
        Dim sOrigem As New String(String.Empty)
        Dim sData As New String(String.Empty)
        Dim sProduto As New String(String.Empty)
        Dim sDebug As New String(String.Empty)
        Dim sArquivo As New String(String.Empty)
        Dim sQtd As New String(String.Empty)
        Dim sEanValido As New String(String.Empty)

        Try
            Calrelia = False
            ' Defaults for the debug flag and the EAN check. They are the values passed into the
            ' INI calls below.
            sDebug = "N"
            sEanValido = "S"
            ' sInicio timestamps the start for the log file. sData is the date later passed to
            ' SelectItens for the summary counts.
            sInicio = _oData.DToCT(Now)
            sData = _oData.DToST(Util.PegaData(), False)
            oCommand.Connection = GenericCommand.GenericConnection

            ' The resume marker is read with mode "R", unlike the other keys, which use "RW". A
            ' non-empty value makes the loop skip rows until that product code is met.
            objINI.VarIni("Fiscal", "Produto", sProduto, CurDir() & "\Online.ini", "R")
            objINI.VarIni("Fiscal", "Debug", sDebug, CurDir() & "\Online.ini", "RW")
            objINI.VarIni("Fiscal", "QTD", sQtd, CurDir() & "\Online.ini", "RW")
            objINI.VarIni("Fiscal", "Ean Valido", sEanValido, CurDir() & "\Online.ini", "RW")

            ' Only companies whose COD_RAMO is "M" are asked about updating the product list. For
            ' all others bAtualizaLista is False when passed to VerificaXmlFiscal.
            If drEmpresa("COD_RAMO").ToString.ToUpper = "M" Then
                bAtualizaLista = MessageBox.Show(wTela, "Atualiza Lista de Produto?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes
            Else
                bAtualizaLista = False
            End If

            ' Any alert left from an earlier step is closed before the progress window is
            ' recreated.
            Auxiliar.FechaShow(_oMsg)
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Selecionando Produtos Ativo!"
            _oMsg.Show(wTela)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            ' Fixed-width header for the text log. The column widths are 14 for the product, 10
            ' for NCM, 9 for CFOPFORA, 7 for COFINS and 6 for the rest.
            sbLog.AppendLine(objSTR.PadR("Produto", 14, " "c) & objSTR.PadR("NCM", 10, " "c) & objSTR.PadR("Trib.", 6, " "c) & objSTR.PadR("%Trib", 6, " "c) & objSTR.PadR("Sit", 6, " "c) & objSTR.PadR("%Sit", 6, " "c) & objSTR.PadR("CFOP", 6, " "c) & objSTR.PadR("IPI", 6, " "c) & objSTR.PadR("PIS", 6, " "c) & objSTR.PadR("COFINS", 7, " "c) & objSTR.PadR("LISTA", 6, " "c) & objSTR.PadR("CFOPFORA", 9, " "c))

            ' COD_REGIME equal to 1 maps to regime "1" and any other number to "3". A non-numeric
            ' value makes CDbl throw, which ends in the outer Catch. The regime goes into every
            ' XML header and into VerificaXmlFiscal.
            If CDbl(drEmpresa("COD_REGIME").ToString.Trim) <> 1 Then
                sRegime = "3"
            Else
                sRegime = "1"
            End If

            ' A pending resume marker forces the active-product query even when iTipo asks for the
            ' remote list.
            If iTipo = Tipo_Comunica.ProdutoAtivo OrElse sProduto <> String.Empty Then
                oCommand.CommandText = LandeZaOn.ProdutoAtivo(sCodLoja)
            Else
                oCommand.CommandText = LandeZaOn.ProdutoRemoto(sCodLoja)
            End If

            ' If the read fails or returns no rows, nothing is sent and the function returns
            ' False.
            If _oAdo.GenericReadSql(dtProduto, oCommand, "Produto", Nothing, True) AndAlso dtProduto.Rows.Count > 0 Then
                sbXml = New StringBuilder
                sbXml.AppendLine(CabecalhoXml(sRegime))

                ' Batch size comes from the QTD key. A missing or non-numeric value is replaced by
                ' 500 and written back to the INI.
                If Not objAUX.TestNumero(sQtd) Then
                    sQtd = "500"
                    objINI.VarIni("Fiscal", "QTD", sQtd, CurDir() & "\Online.ini", "W")
                End If

                For iLinha As Integer = 0 To dtProduto.Rows.Count - 1
                    With dtProduto.Rows(iLinha)
                        _oMsg.lblMSG.Text = "Selecionando " & .Item("COD_PRODUTO").ToString
                        _oMsg.lblMSG.Refresh()
                        _oMsg.Refresh()

                        ' Resume skipping works like this. With Produto=B and rows A, B, C, rows A
                        ' and B are skipped and C is the first row processed. If the marker never
                        ' matches, every row is skipped, the final batch is empty and the run ends
                        ' as successful.
                        If sProduto <> String.Empty AndAlso sProduto = .Item("COD_PRODUTO").ToString Then
                            sProduto = String.Empty
                        ElseIf sProduto = String.Empty Then
                            ' Resetting the structure keeps fields never set in this method, such
                            ' as spIcmsST and dPerDesonerado, at their default values for each
                            ' product.
                            stCalrelia = Nothing

                            ' When the Ean Valido key is "S" (any case), rows with an invalid EAN
                            ' are neither inserted nor sent. They also never trigger a batch send.
                            If sEanValido.ToUpper = "S" Then
                                bEanValido = Auxiliar.ValidaEAN(.Item("COD_PRODUTO").ToString)
                            Else
                                bEanValido = True
                            End If

                            If bEanValido Then
                                ' This guard matters when the EAN check is off, because bEanValido
                                ' is then True even for an empty code.
                                If .Item("COD_PRODUTO").ToString = String.Empty Then
                                    Continue For
                                End If

                                stCalrelia.sNcm = .Item("DSC_CLASSIFICACAO").ToString.Trim
                                stCalrelia.sCodProduto = .Item("COD_PRODUTO").ToString.Trim
                                stCalrelia.sDescricao = .Item("DSC_PRODUTO").ToString.Trim
                                ' FormatDec output uses a comma as decimal separator, and the
                                ' comma is swapped for a dot for the XML. For example "12,50"
                                ' becomes "12.50".
                                stCalrelia.svVenda = objAUX.FormatDec(CStr(.Item("VALOR_VENDA")), 2, True).ToString.Replace(",", ".")
                                ' Base-reduction, MVA and pauta values are always sent as zero
                                ' with four decimals.
                                stCalrelia.spReducao = objAUX.FormatDec("0", 4, True).ToString.Replace(",", ".")
                                stCalrelia.spMVAST = objAUX.FormatDec("0", 4, True).ToString.Replace(",", ".")
                                stCalrelia.svPautaST = objAUX.FormatDec("0", 4, True).ToString.Replace(",", ".")
                                stCalrelia.sNatureza = String.Empty

                                ' A fresh DataTable per query keeps rows from the previous product
                                ' out. The query depends only on sCodLoja and "S", so every
                                ' product takes the same first sale-operation row.
                                dtOperacao = New DataTable
                                oCommand.CommandText = LandeZaOn.PesquisaOperacaoFiscal(sCodLoja, "S")
                                If _oAdo.GenericReadSql(dtOperacao, oCommand, "TB_OPERACAO_FISCAL", Nothing, True) AndAlso dtOperacao.Rows.Count > 0 Then
                                    With dtOperacao.Rows(0)
                                        stCalrelia.sCST = .Item("COD_SITUACAO").ToString.Trim
                                        stCalrelia.sCFOPVenda = .Item("COD_CFOP").ToString.Trim
                                        stCalrelia.sPisSaida = .Item("COD_PIS").ToString.Trim
                                        stCalrelia.sCofinsSaida = .Item("COD_COFINS").ToString.Trim
                                        stCalrelia.sIcms = .Item("COD_TRIBUTACAO").ToString.Trim
                                        sOrigem = .Item("COD_ORIGEM").ToString.Trim
                                        stCalrelia.spIcms = objAUX.FormatDec(CStr(.Item("PER_TRIBUTACAO")), 4, True).ToString.Replace(",", ".")
                                        stCalrelia.spIPI = objAUX.FormatDec(CStr(.Item("VLR_IPI")), 4, True).ToString.Replace(",", ".")
                                        dPerCofins = CDec(.Item("PER_COFINS"))
                                        dPerPis = CDec(.Item("PER_PIS"))
                                    End With
                                Else
                                    ' With no sale operation found, codes are sent empty and
                                    ' percentages as zero. This later turns into DBNull for the
                                    ' tax code and situation on insert.
                                    stCalrelia.sCST = String.Empty
                                    stCalrelia.sCFOPVenda = String.Empty
                                    stCalrelia.sPisSaida = String.Empty
                                    stCalrelia.sCofinsSaida = String.Empty
                                    stCalrelia.sIcms = String.Empty
                                    sOrigem = String.Empty
                                    stCalrelia.spIcms = objAUX.FormatDec("0", 4, True).ToString.Replace(",", ".")
                                    stCalrelia.spIPI = objAUX.FormatDec("0", 4, True).ToString.Replace(",", ".")
                                    dPerCofins = 0
                                    dPerPis = 0
                                End If

                                dtOperacao = New DataTable
                                ' The entry operation ("E") supplies only the entry PIS/COFINS
                                ' codes; its first row is used.
                                oCommand.CommandText = LandeZaOn.PesquisaOperacaoFiscal(sCodLoja, "E")
                                If _oAdo.GenericReadSql(dtOperacao, oCommand, "TB_OPERACAO_FISCAL", Nothing, True) AndAlso dtOperacao.Rows.Count > 0 Then
                                    With dtOperacao.Rows(0)
                                        stCalrelia.sPisEntrada = .Item("COD_PIS").ToString.Trim
                                        stCalrelia.sCofinsEntrada = .Item("COD_COFINS").ToString.Trim
                                    End With
                                Else
                                    stCalrelia.sPisEntrada = String.Empty
                                    stCalrelia.sCofinsEntrada = String.Empty
                                End If

                                ' iContador numbers the <ID> within the current batch and is reset
                                ' with each new batch. iTotal counts products across the whole run
                                ' and decides when a batch is cut.
                                iContador += 1
                                iTotal += 1

                                sbXml.AppendLine("<Produto>")
                                sbXml.AppendLine("<ID>" & CStr(iContador) & "</ID>")
                                ' This EAN test runs whatever the Ean Valido setting is. Valid
                                ' codes go in <EAN>, and any other code goes in <codigoInterno>.
                                If Auxiliar.ValidaEAN(.Item("COD_PRODUTO").ToString) Then
                                    sbXml.AppendLine("<EAN>" & stCalrelia.sCodProduto & "</EAN>")
                                    sbXml.AppendLine("<codigoInterno></codigoInterno>")
                                Else
                                    sbXml.AppendLine("<EAN></EAN>")
                                    sbXml.AppendLine("<codigoInterno>" & stCalrelia.sCodProduto & "</codigoInterno>")
                                End If
                                ' Ampersands are replaced by spaces in the description before
                                ' TiraCaracter. No other value is escaped before being placed in
                                ' the XML.
                                sbXml.AppendLine("<descricao>" & objAUX.TiraCaracter(stCalrelia.sDescricao.Replace("&", " ")) & "</descricao>")
                                sbXml.AppendLine("<vVenda>" & stCalrelia.svVenda & "</vVenda>")
                                sbXml.AppendLine("<CSTCSOSN>" & stCalrelia.sCST & "</CSTCSOSN>")
                                sbXml.AppendLine("<pICMS>" & stCalrelia.spIcms & "</pICMS>")
                                sbXml.AppendLine("<pICMSST>" & stCalrelia.spIcmsST & "</pICMSST>")
                                sbXml.AppendLine("<pRedBCICMS>" & stCalrelia.spReducao & "</pRedBCICMS>")
                                sbXml.AppendLine("<pMVAST>" & stCalrelia.spMVAST & "</pMVAST>")
                                sbXml.AppendLine("<vPautaST>" & stCalrelia.svPautaST & "</vPautaST>")
                                sbXml.AppendLine("<NCM>" & stCalrelia.sNcm & "</NCM>")
                                sbXml.AppendLine("<pIPI>" & stCalrelia.spIPI & "</pIPI>")
                                ' Both CSTPISCOFINS tags are filled from the COFINS codes. The PIS
                                ' codes reach only the database insert.
                                sbXml.AppendLine("<CSTPISCOFINSEntrada>" & stCalrelia.sCofinsEntrada.ToString.Trim & "</CSTPISCOFINSEntrada>")
                                sbXml.AppendLine("<CSTPISCOFINSSaida>" & stCalrelia.sCofinsSaida.ToString.Trim & "</CSTPISCOFINSSaida>")
                                sbXml.AppendLine("<naturezaReceitaIsentaPISCOFINS>" & stCalrelia.sNatureza & "</naturezaReceitaIsentaPISCOFINS>")
                                sbXml.AppendLine("</Produto>")

                                ' The same command object serves reads and writes, so parameters
                                ' from the previous product must be cleared first.
                                oCommand.Parameters.Clear()
                                oCommand.Parameters.AddWithValue("@CODPRODUTO", stCalrelia.sCodProduto.ToString.Trim)
                                ' Empty tax code and situation are stored as DBNull. Other empty
                                ' strings, such as CFOP or PIS, are stored as empty text.
                                oCommand.Parameters.AddWithValue("@CODTRIBUTACAO", IIf(stCalrelia.sIcms.ToString.Trim <> String.Empty, stCalrelia.sIcms.Trim, DBNull.Value))
                                ' Val reads the dot-decimal strings built above. For example
                                ' "18.0000" gives 18.
                                oCommand.Parameters.AddWithValue("@PERTRIBUTACAO", Val(stCalrelia.spIcms))
                                oCommand.Parameters.AddWithValue("@CODSITUACAO", IIf(stCalrelia.sCST.ToString.Trim <> String.Empty, stCalrelia.sCST.Trim, DBNull.Value))
                                oCommand.Parameters.AddWithValue("@CODCFOP", stCalrelia.sCFOPVenda.ToString.Trim)
                                oCommand.Parameters.AddWithValue("@FLGOPERACAO", "S")
                                oCommand.Parameters.AddWithValue("@CODORIGEM", sOrigem)
                                oCommand.Parameters.AddWithValue("@VLRIPI", Val(stCalrelia.spIPI))
                                oCommand.Parameters.AddWithValue("@CODLOJA", sCodLoja)
                                oCommand.Parameters.AddWithValue("@CODPIS", stCalrelia.sPisSaida.ToString.Trim)
                                oCommand.Parameters.AddWithValue("@CODCOFINS", stCalrelia.sCofinsSaida.ToString.Trim)
                                oCommand.Parameters.AddWithValue("@PERCOFINS", dPerCofins)
                                oCommand.Parameters.AddWithValue("@PERPIS", dPerPis)
                                oCommand.Parameters.AddWithValue("@PERSITUACAO", Val(stCalrelia.spIcmsST))
                                oCommand.Parameters.AddWithValue("@PERMVA", Val(stCalrelia.spMVAST))
                                oCommand.Parameters.AddWithValue("@DSCCLASSIFICACAO", stCalrelia.sNcm.ToString.Trim)
                                oCommand.Parameters.AddWithValue("@FLGFISCAL", drEmpresa("FLG_FISCAL").ToString.Trim)
                                oCommand.Parameters.AddWithValue("@FLGSTATUSREMOTO", "N")
                                oCommand.Parameters.AddWithValue("@PERDESONERADO", stCalrelia.dPerDesonerado)
                                oCommand.CommandText = LandeZaOn.InsertProdutoRemoto()
                                ' The insert happens before the service is called, so products
                                ' stay stored even if their batch is later rejected or discarded.
                                _oAdo.GenericExecSqlNonQuery(oCommand, False, False, True, True)
                            End If

                            ' A batch is sent after the first product alone, then whenever iTotal
                            ' is a multiple of QTD. With QTD 500, sends happen at products 1, 500
                            ' and 1000, so the second batch holds 499 products. The </Produto>
                            ' test stops an empty batch from being sent.
                            If bEanValido AndAlso (iTotal = 1 OrElse (iTotal > 1 AndAlso iTotal Mod Convert.ToInt32(sQtd) = 0 AndAlso sbXml.ToString.IndexOf("</Produto>") > 0)) Then
                                ' The root is closed only for sending. The else branch further
                                ' down strips it again if the reply is not accepted.
                                sbXml.AppendLine("</EnvioDados>")
                                sbRetorno = New StringBuilder
                                _oMsg.lblMSG.Text = "Enviando Dados"
                                _oMsg.lblMSG.Refresh()
                                _oMsg.Refresh()
                                ' Lets the window repaint before the blocking web-service call.
                                Application.DoEvents()
                                sbRetorno.Append(wsCalrelia.MetodoConsultaProdutoXML(sbXml.ToString))
                                _oMsg.lblMSG.Text = "Verificando Retorno"
                                _oMsg.lblMSG.Refresh()
                                _oMsg.Refresh()
                                ' The row index labels this exchange in DebugCalrelia, which also
                                ' receives the Debug setting.
                                DebugCalrelia(wTela, sDebug, sbXml, sbRetorno, CStr(iLinha))

                                ' Any of these texts anywhere in the reply aborts the run with
                                ' False, after showing the reply and writing the log.
                                If sbRetorno.ToString.IndexOf("Erro") >= 0 OrElse sbRetorno.ToString.IndexOf("Excedido") >= 0 OrElse sbRetorno.ToString.IndexOf("Consulta impedida") >= 0 OrElse sbRetorno.ToString.IndexOf("Cliente informa UF") >= 0 Then
                                    MessageBox.Show(wTela, sbRetorno.ToString, "Erro Retorno", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    sArquivo = CurDir() & "\Calrelia\Calrelia.txt"
                                    If Not IO.Directory.Exists(IO.Path.GetDirectoryName(sArquivo)) Then
                                        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sArquivo))
                                    End If
                                    ' The file is deleted first because FileMode.OpenOrCreate does
                                    ' not truncate. A shorter new log would otherwise leave old
                                    ' text at its end.
                                    If IO.File.Exists(sArquivo) Then
                                        IO.File.Delete(sArquivo)
                                    End If
                                    sbLog.AppendLine("Iniciou: " & sInicio & " e Terminou: " & _oData.DToCT(Now))
                                    sbLog.AppendLine("Produtos Enviados " & CStr(iTotal))
                                    sbLog.AppendLine("Mensagem Retorno " & sbRetorno.ToString)
                                    Dim oWriter As New IO.StreamWriter(New IO.FileStream(sArquivo, IO.FileMode.OpenOrCreate), Encoding.Default)
                                    oWriter.WriteLine(sbLog.ToString)
                                    oWriter.Close()
                                    Exit Function
                                End If

                                ' An invalid or unknown CNPJ hands over to LaudoCalrelia and ends
                                ' the run with False.
                                If sbRetorno.ToString.IndexOf("CNPJ Inválido.") >= 0 OrElse sbRetorno.ToString.IndexOf("CNPJ não encontrado na base de dados") >= 0 Then
                                    LaudoCalrelia(wTela)
                                    Exit Function
                                End If

                                ' The service saw no products. The batch is discarded, a new one
                                ' is started and the loop moves to the next row; the discarded
                                ' products were already inserted.
                                If sbRetorno.ToString.IndexOf("XML sem produto(s)") >= 0 Then
                                    iContador = 0
                                    sbXml = New StringBuilder
                                    sbXml.AppendLine(CabecalhoXml(sRegime))
                                    Continue For
                                End If

                                Application.DoEvents()
                                ' On an accepted reply, the current product is saved as the resume
                                ' marker and a new batch is opened. On a rejected reply, only the
                                ' closing tag is removed, so the same products are resent with the
                                ' next batch. For example, products 2 to 500 plus 501 to 1000 go
                                ' out together at 1000.
                                If VerificaXmlFiscal(sbRetorno.ToString, sbLog, sRegime, wTela, bAtualizaLista) Then
                                    sProduto = .Item("COD_PRODUTO").ToString.Trim
                                    objINI.VarIni("Fiscal", "Produto", sProduto, CurDir() & "\Online.ini", "W")
                                    sProduto = String.Empty
                                    iContador = 0
                                    sbXml = New StringBuilder
                                    _oMsg = New FrmShowAlert
                                    _oMsg.Show(wTela)
                                    _oMsg.lblMSG.Text = "Selecionado Produtos!"
                                    _oMsg.lblMSG.Refresh()
                                    _oMsg.Refresh()
                                    sbXml.AppendLine(CabecalhoXml(sRegime))
                                Else
                                    sbXml.Replace("</EnvioDados>" & Environment.NewLine, String.Empty)
                                End If
                            ElseIf sbRetorno.ToString.IndexOf("CNPJ Inválido.") >= 0 OrElse sbRetorno.ToString.IndexOf("CNPJ não encontrado na base de dados") >= 0 Then
                                LaudoCalrelia(wTela)
                                Exit Function
                            End If
                        End If
                    End With
                Next

                ' Sends whatever remains after the last full batch, when at least one product is
                ' in it.
                If sbXml.ToString.IndexOf("</Produto>") > 0 Then
                    sbXml.AppendLine("</EnvioDados>")
                    sbRetorno = New StringBuilder
                    _oMsg.lblMSG.Text = "Enviando Dados"
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()
                    sbRetorno.Append(wsCalrelia.MetodoConsultaProdutoXML(sbXml.ToString))

                    ' Same abort rule as inside the loop, checked for the final reply.
                    If sbRetorno.ToString.IndexOf("Erro") >= 0 OrElse sbRetorno.ToString.IndexOf("Excedido") >= 0 OrElse sbRetorno.ToString.IndexOf("Consulta impedida") >= 0 Then
                        MessageBox.Show(wTela, sbRetorno.ToString, "Erro Retorno", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        sArquivo = CurDir() & "\Calrelia\Calrelia.txt"
                        If Not IO.Directory.Exists(IO.Path.GetDirectoryName(sArquivo)) Then
                            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sArquivo))
                        End If
                        If IO.File.Exists(sArquivo) Then
                            IO.File.Delete(sArquivo)
                        End If
                        sbLog.AppendLine("Iniciou: " & sInicio & " e Terminou: " & _oData.DToCT(Now))
                        sbLog.AppendLine("Produtos Enviados " & CStr(iTotal))
                        sbLog.AppendLine("Mensagem Retorno " & sbRetorno.ToString)
                        Dim oWriter As New IO.StreamWriter(New IO.FileStream(sArquivo, IO.FileMode.OpenOrCreate), Encoding.Default)
                        oWriter.WriteLine(sbLog.ToString)
                        oWriter.Close()
                        Exit Function
                    End If

                    ' An invalid or unknown CNPJ in the final reply also hands over to
                    ' LaudoCalrelia and returns False.
                    If sbRetorno.ToString.IndexOf("CNPJ Inválido.") >= 0 OrElse sbRetorno.ToString.IndexOf("CNPJ não encontrado na base de dados") >= 0 Then
                        LaudoCalrelia(wTela)
                        Exit Function
                    End If

                    _oMsg.lblMSG.Text = "Verificando Retorno"
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()
                    ' "F" marks the final batch in the debug output.
                    DebugCalrelia(wTela, sDebug, sbXml, sbRetorno, "F")
                    bRetornoOk = VerificaXmlFiscal(sbRetorno.ToString, sbLog, sRegime, wTela, bAtualizaLista)
                Else
                    ' Nothing was left to send, so the run counts as accepted.
                    bRetornoOk = True
                End If

                ' Success clears the resume key, so the next run starts from the first product.
                If bRetornoOk Then
                    dtItens = New DataTable
                    dPercentual = 100
                    sResumo = String.Empty
                    objINI.DelChave("Fiscal", "Produto", CurDir() & "\Online.ini")

                    ' SelectItens returns OK and NOK counts for the store, fiscal flag and today's
                    ' date. These are used only for the summary message.
                    oCommand.CommandText = LandeZaOn.SelectItens(sCodLoja, drEmpresa("FLG_FISCAL").ToString.Trim, sData)
                    If _oAdo.GenericReadSql(dtItens, oCommand, "TB_PRODUTO_FISCAL_REMOTO", Nothing, True) AndAlso dtItens.Rows.Count > 0 Then
                        ' The formula equals OK divided by total, times 100. With NOK=25 and
                        ' OK=75: total 100, (25-100)/100*-100 = 75. With NOK=0 the default of 100
                        ' stays, and a zero total is never divided.
                        dTotal = CDec(dtItens.Rows(0)("NOK") + dtItens.Rows(0)("OK"))
                        If dtItens.Rows(0)("NOK") > 0 Then
                            dPercentual = CDec((dtItens.Rows(0)("NOK") - dTotal) / dTotal * -100)
                        End If
                        sResumo = CStr("Total de Produtos Enviados: " & CStr(dTotal) & vbCrLf & "Total de Produtos Retornados: " & dtItens.Rows(0)("OK") & " (" & objAUX.FormatDec(CStr(dPercentual), 2, False) & "%)")
                    End If

                    MessageBox.Show(wTela, "Operação Fiscal Atualizada com Sucesso." & vbCrLf & sResumo, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Calrelia = True

                    ' The log is overwritten with the header, whatever VerificaXmlFiscal appended
                    ' and the totals. Here the count is the database total, not iTotal.
                    sArquivo = CurDir() & "\Calrelia\Calrelia.txt"
                    If Not IO.Directory.Exists(IO.Path.GetDirectoryName(sArquivo)) Then
                        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sArquivo))
                    End If
                    If IO.File.Exists(sArquivo) Then
                        IO.File.Delete(sArquivo)
                    End If
                    sbLog.AppendLine("Iniciou: " & sInicio & " e Terminou: " & _oData.DToCT(Now))
                    sbLog.AppendLine("Produtos Enviados " & CStr(dTotal))
                    Dim oWriter As New IO.StreamWriter(New IO.FileStream(sArquivo, IO.FileMode.OpenOrCreate), Encoding.Default)
                    oWriter.WriteLine(sbLog.ToString)
                    oWriter.Close()
                End If
            End If

        Catch ex As Exception
            ' The exception text is added to the response so DebugCalrelia records it under the
            ' -9999 marker before the error is rethrown with the method name.
            sbRetorno.AppendLine(ex.Message)
            DebugCalrelia(wTela, sDebug, sbXml, sbRetorno, CStr(-9999))
            ' The error message keeps the method name so the caller can tell where it failed.
            Throw New Exception("Calrelia " & vbCrLf & ex.Message)
        Finally
            ' Runs on every path, including each Exit Function, so the progress window never stays
            ' open.
            Auxiliar.FechaShow(_oMsg)
        End Try

    End Function
End Class
