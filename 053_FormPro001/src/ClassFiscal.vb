' Looks up a product's tax data from the Calrelia SOAP service and writes the result into the
' fiscal tables. CalreliaXml builds a one-product request from the company row drEmpresa and the
' INI settings, then calls the service. It optionally logs both messages through DebugCalrelia and
' passes a response without error markers to VerificaXmlFiscal. For each Produto row,
' VerificaXmlFiscal finds or creates the NCM classification through VerificaClassificacao,
' registers PIS, COFINS and CFOP codes through the Cadastra helpers, derives CST and ICMS codes
' and runs one batched update. GravaPendente separately records a product as pending, and all
' database work goes through the shared _oAdo with the store code sCodLoja.
Imports System.IO
Imports System.Text
Imports System.Xml
Imports Conexao
Imports Almevik
Imports Almevik.ProPublicas
Imports FormTab001.AlterForm
Imports Auxiliares
Public Class ClassFiscal
    ''' <summary>
    ''' One shared executor serves every method in the class, so all commands built here, including
    ''' the per-row batches, run through the same instance.
    ''' </summary>
    Private Shared _oAdo As New Conexao.ADOSeven.GenericSql

    ''' <summary>
    ''' Values sent in the CRT tag of the request. Only Simples_Nacional (1) and Regime_Normal (3)
    ''' are ever chosen by CalreliaXml, and the chosen value also reaches VerificaXmlFiscal as the
    ''' string "1" or "3".
    ''' </summary>
    Enum Regime_Calrelia
        Simples_Nacional = 1
        Simples_Nacional_sublimite_receita_bruta = 2
        Regime_Normal = 3
    End Enum

    ''' <summary>
    ''' Values matched against drEmpresa("COD_REGIME"), which is read as a trimmed string. The
    ''' comparison therefore relies on implicit conversion, for example "2" =
    ''' regime_Base.Lucro_Presumido.
    ''' </summary>
    Enum regime_Base
        Simples_Nacional = 1
        Lucro_Presumido = 2
        Lucro_real = 3
    End Enum

#Region "ItensFiscal"
    Private Shared Function CadastraCFOP(sCFOP As String, sFlgCFop As String, sFlgOperacao As String, ByRef oComando As GenericCommand) As Boolean
        Try
            oComando.CommandText = CommandProduto.CadastraCFOP(sCFOP, sFlgCFop, sFlgOperacao)
            Return _oAdo.GenericExecSqlNonQuery(oComando)
        Catch EX As Exception
            Throw New Exception("Erro CadastraCFOP -" & vbCrLf & EX.Message)
        End Try
    End Function
    ''' <summary>
    ''' Works like CadastraCFOP for a COFINS code and its rate. dPer is the percentage chosen by
    ''' VerificaXmlFiscal, for example 7.6 for CST 01 under Lucro Real.
    ''' </summary>
    Private Shared Function CadastraCofins(sCodCofins As String, sFlgCofins As String, dPer As Decimal, ByRef oComando As GenericCommand) As Boolean
        Try
            oComando.CommandText = CommandProduto.CadastraCofins(sCodCofins, sFlgCofins, dPer)
            Return _oAdo.GenericExecSqlNonQuery(oComando)
        Catch EX As Exception
            Throw New Exception("CadastraCofins -" & vbCrLf & EX.Message)
        End Try

    End Function
    ''' <summary>
    ''' Unlike the other Cadastra helpers, this one clears the command's parameters before adding
    ''' its own five. Any parameters the caller had placed on the command are gone after the call.
    ''' </summary>
    Private Shared Function CadastraMva(sCodMva As String, sDscMva As String, dPerEst As Decimal, dPerInt As Decimal, sCodLoja As String, ByRef oComando As GenericCommand) As Boolean
        Try
            With oComando.Parameters
                .Clear()
                .AddWithValue("@CODMVA", sCodMva)
                .AddWithValue("@DSCMVA", sDscMva)
                .AddWithValue("@PERESTADUAL", dPerEst)
                .AddWithValue("@PERINTERESTADUAL", dPerInt)
                .AddWithValue("@CODLOJA", sCodLoja)
            End With
            oComando.CommandText = StringConexao.MvaInsert()
            Return _oAdo.GenericExecSqlNonQuery(oComando)
        Catch EX As Exception
            Throw New Exception("CadastraMva -" & EX.Message)
        End Try
    End Function
    ''' <summary>
    ''' Works like CadastraCofins for a PIS code and its rate, for example 1.65 for CST 01 under
    ''' Lucro Real.
    ''' </summary>
    Private Shared Function CadastraPis(sCodPis As String, sFlgPis As String, dPer As Decimal, ByRef oComando As GenericCommand) As Boolean
        Try
            oComando.CommandText = CommandProduto.CadastraPis(sCodPis, sFlgPis, dPer)
            Return _oAdo.GenericExecSqlNonQuery(oComando)
        Catch EX As Exception
            Throw New Exception("CadastraPis -" & vbCrLf & EX.Message)
        End Try
    End Function

    ''' <summary>
    ''' Writes the request and response to Calrelia\Debug&lt;product&gt;.xml only when debugging is
    ''' "S". Errors are shown to the user instead of thrown, so debugging never stops the lookup.
    ''' </summary>
    Private Shared Sub DebugCalrelia(ByVal wTela As IWin32Window, sDebug As String, sbProduto As StringBuilder, sbRetorno As StringBuilder, sProd As String)
        ' The writer is kept outside the Try so the Finally block can close it when a write fails
        ' halfway.
        Dim oFsWrite As StreamWriter = Nothing
        Dim sNomeArquivo As String = New String(String.Empty)
        Try
            ' Any value other than "S" in either case skips the file entirely, and no message is
            ' shown.
            If sDebug.ToUpper = "S" Then
                If sbProduto.ToString <> String.Empty Then
                    ' One file per product code. For example, code 123 gives <current
                    ' directory>\Calrelia\Debug123.xml.
                    sNomeArquivo = CurDir() + "\Calrelia\Debug" + sProd + ".xml"
                    If Not Directory.Exists(Path.GetDirectoryName(sNomeArquivo)) Then
                        Directory.CreateDirectory(Path.GetDirectoryName(sNomeArquivo))
                    End If
                    ' An older file for the same product is removed so the new request and
                    ' response replace it rather than mixing with old content.
                    If File.Exists(sNomeArquivo) Then
                        File.Delete(sNomeArquivo)
                    End If
                    ' Encoding.Default writes in the system's ANSI code page, not UTF-8.
                    oFsWrite = New StreamWriter(New FileStream(sNomeArquivo, FileMode.OpenOrCreate), Encoding.Default)
                    oFsWrite.WriteLine(sbProduto.ToString)
                    oFsWrite.WriteLine("")
                    oFsWrite.WriteLine("")
                    oFsWrite.WriteLine("*********************************Retorno*********************************")
                    oFsWrite.WriteLine("")
                    oFsWrite.WriteLine("")
                    oFsWrite.WriteLine(sbRetorno.ToString)
                    oFsWrite.Close()
                Else
                    ' Reached only when debugging is on and the request text is empty.
                    MessageBox.Show(wTela, "Arquivo XML Vazio", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(wTela, ex.Message, "Erro DebugCalrelia", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Closes the writer when an exception skipped the Close above. Closing a StreamWriter
            ' that is already closed has no further effect.
            If oFsWrite IsNot Nothing Then
                oFsWrite.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Sends one product to the Calrelia service and registers the returned tax data. It returns
    ''' False with the service text in sMsg when the response carries an error marker. Other
    ''' failures are thrown with "CorpoXml" prepended.
    ''' </summary>
    Public Shared Function CalreliaXml(sCodProduto As String, sDscProduto As String, ByRef strCalrelia As ProPublicas.Calrelia, ByRef sMsg As String, ByVal wTela As IWin32Window) As Boolean
        Dim iId As Integer = 0
        Dim sRegime As String = New String(String.Empty)
        Dim sTipo As String = New String(String.Empty)
        Dim sDebug As String = New String(String.Empty)
        Dim sbProduto As New StringBuilder
        Dim sbRetorno As New StringBuilder
        ' The SOAP client is created before the Try so the Finally block can always either close
        ' or abort it.
        Dim ws As New Calrelia.ConsultaProdutosSoapClient
        Try
            ' False stays the result when the response carries an error marker. Only the
            ' VerificaXmlFiscal branch can set True.
            CalreliaXml = False
            ' A single product is sent, so its ID is always 1.
            iId = 1
            ' "N" is placed in sDebug before VarIni reads [Fiscal] Debug from Online.ini in the
            ' current directory. The value read is uppercased before DebugCalrelia tests it.
            sDebug = "N"
            objINI.VarIni("Fiscal", "Debug", sDebug, CurDir() & "\Online.ini")
            sDebug = sDebug.ToUpper
            ' Request fields of strCalrelia are reset so that values left from an earlier lookup
            ' are not sent with this product.
            strCalrelia.sNcm = String.Empty
            strCalrelia.sCodProduto = sCodProduto
            strCalrelia.sDescricao = sDscProduto
            ' Any comma decimal separator from FormatDec is turned into a dot, because the request
            ' expects dot decimals whatever the machine's locale. For example, "0,00" becomes
            ' "0.00".
            strCalrelia.svVenda = objAUX.FormatDec("0", 2, True).ToString.Replace(",", ".")
            strCalrelia.spReducao = objAUX.FormatDec(0, 4, True).ToString.Replace(",", ".")
            strCalrelia.spMVAST = objAUX.FormatDec(0, 4, True).ToString.Replace(",", ".")
            strCalrelia.svPautaST = objAUX.FormatDec(0, 4, True).ToString.Replace(",", ".")
            strCalrelia.sNatureza = String.Empty
            strCalrelia.sCST = String.Empty
            strCalrelia.sCFOPVenda = String.Empty
            strCalrelia.sPisSaida = String.Empty
            strCalrelia.sCofinsSaida = String.Empty
            strCalrelia.sIcms = String.Empty
            strCalrelia.spIcms = objAUX.FormatDec(0, 4, True).ToString.Replace(",", ".")
            strCalrelia.spIPI = objAUX.FormatDec(0, 4, True).ToString.Replace(",", ".")
            strCalrelia.sPisEntrada = String.Empty
            strCalrelia.sCofinsEntrada = String.Empty
            ' The integer 2 becomes the string "2" before VarIni reads [Fiscal] Tipo. The final
            ' value is sent as tpConsulta.
            sTipo = 2
            objINI.VarIni("Fiscal", "Tipo", sTipo, CurDir() & "\Online.ini")
            ' The company regime string is compared with the enum value 1. Lucro Presumido and
            ' Lucro Real both become Calrelia regime 3; only Simples Nacional is sent as 1.
            If drEmpresa("COD_REGIME").ToString.Trim <> regime_Base.Simples_Nacional Then
                ' The enum value becomes the string "3", which is both the CRT sent and the
                ' sCodRegime later passed to VerificaXmlFiscal.
                sRegime = Regime_Calrelia.Regime_Normal
            Else
                sRegime = Regime_Calrelia.Simples_Nacional
            End If
            'cria a estrutura
            'inicio do xml e cabeçalho        
            sbProduto.AppendLine("<?xml version=""1.0"" standalone=""yes""?>")
            sbProduto.AppendLine("<EnvioDados>")
            sbProduto.AppendLine("<Cabecalho>")
            ' CNPJ, UF and CRT come from the company row, so the same product can get different
            ' answers for different companies or states.
            sbProduto.AppendLine("<CNPJ>" & drEmpresa("NRO_CNPJ") & "</CNPJ>")
            sbProduto.AppendLine("<UF>" & drEmpresa("UF").ToString.Trim & "</UF>")
            sbProduto.AppendLine("<CRT>" & sRegime & "</CRT>")
            sbProduto.AppendLine("<tpConsulta>" & sTipo & "</tpConsulta>")
            sbProduto.AppendLine("<versao>2.0</versao>")
            sbProduto.AppendLine("</Cabecalho>")
            'fim do cabeçalho  ','INICIO dos produtos'
            sbProduto.AppendLine("<Produto>")
            sbProduto.AppendLine("<ID>" & iId & "</ID>")
            ' Codes that ValidaEAN accepts go in the EAN tag and the other tag stays empty.
            ' VerificaXmlFiscal reads the code back from EAN first and from codigoInterno second.
            If objAUX.ValidaEAN(strCalrelia.sCodProduto) Then
                sbProduto.AppendLine("<EAN>" & strCalrelia.sCodProduto & "</EAN>")
                sbProduto.AppendLine("<codigoInterno></codigoInterno>")
            Else
                sbProduto.AppendLine("<EAN></EAN>")
                sbProduto.AppendLine("<codigoInterno>" & strCalrelia.sCodProduto & "</codigoInterno>")

            End If
            ' In the description, "&" is replaced by a space and TiraCaracter is applied.
            sbProduto.AppendLine("<descricao>" & objAUX.TiraCaracter(strCalrelia.sDescricao.Replace("&", " ")) & "</descricao>")
            sbProduto.AppendLine("<vVenda>" & strCalrelia.svVenda & "</vVenda>")
            sbProduto.AppendLine("<CSTCSOSN>" & strCalrelia.sCST & "</CSTCSOSN>")
            sbProduto.AppendLine("<pICMS>" & strCalrelia.spIcms & "</pICMS>")
            sbProduto.AppendLine("<pICMSST>" & strCalrelia.spIcmsST & "</pICMSST>")
            sbProduto.AppendLine("<pRedBCICMS>" & strCalrelia.spReducao & "</pRedBCICMS>")
            sbProduto.AppendLine("<pMVAST>" & strCalrelia.spMVAST & "</pMVAST>")
            sbProduto.AppendLine("<vPautaST>" & strCalrelia.svPautaST & "</vPautaST>")
            sbProduto.AppendLine("<NCM>" & strCalrelia.sNcm & "</NCM>")
            sbProduto.AppendLine("<pIPI>" & strCalrelia.spIPI & "</pIPI>")
            ' The same input CST is sent for PIS and COFINS, taken from the COFINS fields. On this
            ' first request they are empty, because the fields were reset above.
            sbProduto.AppendLine("<CSTPISCOFINSEntrada>" & strCalrelia.sCofinsEntrada.ToString.Trim() & "</CSTPISCOFINSEntrada>")
            sbProduto.AppendLine("<CSTPISCOFINSSaida>" & strCalrelia.sCofinsSaida.ToString.Trim & "</CSTPISCOFINSSaida>")
            sbProduto.AppendLine("<naturezaReceitaIsentaPISCOFINS>" & strCalrelia.sNatureza & "</naturezaReceitaIsentaPISCOFINS>")
            sbProduto.AppendLine("</Produto>")
            'FINAL DO produtos'
            sbProduto.AppendLine("</EnvioDados>")
            'FINAL DO Doc XML'
            sbRetorno.Append(ws.MetodoConsultaProdutoXML(sbProduto.ToString))
            ' Debug output is written before the error check, so responses that carry error
            ' markers are logged too.
            DebugCalrelia(wTela, sDebug, sbProduto, sbRetorno, sCodProduto)
            ' The markers are matched as case-sensitive substrings anywhere in the response. A
            ' product field containing "Erro" would also send the call down the error path.
            If sbRetorno.ToString.IndexOf("Erro") >= 0 OrElse sbRetorno.ToString.IndexOf("Excedido") >= 0 OrElse sbRetorno.ToString.IndexOf("Consulta impedida") >= 0 OrElse sbRetorno.ToString.IndexOf("CNPJ não") >= 0 Then
                ' The service text is handed to the caller in sMsg, and the function stays False.
                ' Nothing is written to the database.
                sMsg = "Retorno Calrelia" & vbCrLf & sbRetorno.ToString
            Else
                ' sRegime carries the Calrelia regime ("1" or "3"), and VerificaXmlFiscal uses it
                ' to choose between CST and CSOSN codes.
                CalreliaXml = VerificaXmlFiscal(sbRetorno.ToString, sRegime, strCalrelia)
            End If
        Catch EX As Exception
            ' Any failure, including service and database errors raised inside VerificaXmlFiscal,
            ' reaches the caller with "CorpoXml" in front of the inner message.
            Throw New Exception("CorpoXml" & vbCrLf & EX.Message)
        Finally
            ' A faulted WCF client cannot be closed cleanly, so it is aborted instead. Otherwise
            ' Close releases the channel normally.
            If ws.State = System.ServiceModel.CommunicationState.Faulted Then
                ws.Abort()
            Else
                ws.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Records the product as pending with the lookup data in strCalrelia. An empty sStatus becomes
    ''' "N", and the caller sees that value. PIS and COFINS rates are always saved as 0.
    ''' </summary>
    Public Shared Function GravaPendente(ByRef oComando As GenericCommand, strCalrelia As ProPublicas.Calrelia, ByRef sStatus As String) As Boolean
        Try
            GravaPendente = False
            If sStatus = String.Empty Then
                sStatus = "N"
            End If
            oComando.Parameters.Clear()
            oComando.Parameters.AddWithValue("@CODPRODUTO", strCalrelia.sCodProduto.ToString.Trim)
            ' An empty ICMS symbol is stored as DBNull rather than as an empty string. The same
            ' applies to CST below.
            oComando.Parameters.AddWithValue("@CODTRIBUTACAO", IIf(strCalrelia.sIcms.ToString.Trim <> String.Empty, strCalrelia.sIcms.Trim, DBNull.Value))
            ' Val reads a leading number with a dot as decimal separator. For example,
            ' Val("18.0000") gives 18, while Val("18,5") stops at the comma and gives 18.
            oComando.Parameters.AddWithValue("@PERTRIBUTACAO", Val(strCalrelia.spIcms))
            oComando.Parameters.AddWithValue("@CODSITUACAO", IIf(strCalrelia.sCST.ToString.Trim <> String.Empty, strCalrelia.sCST.Trim, DBNull.Value))
            oComando.Parameters.AddWithValue("@CODCFOP", strCalrelia.sCFOPVenda.ToString.Trim)
            ' The pending record is always stored as an outgoing ("S") operation with an empty
            ' origin code.
            oComando.Parameters.AddWithValue("@FLGOPERACAO", "S")
            oComando.Parameters.AddWithValue("@CODORIGEM", String.Empty)
            oComando.Parameters.AddWithValue("@VLRIPI", Val(strCalrelia.spIPI))
            oComando.Parameters.AddWithValue("@CODLOJA", sCodLoja)
            oComando.Parameters.AddWithValue("@CODPIS", strCalrelia.sPisSaida.ToString.Trim)
            oComando.Parameters.AddWithValue("@CODCOFINS", strCalrelia.sCofinsSaida.ToString.Trim)
            ' PIS and COFINS codes are stored, but their rates are fixed at zero here, unlike the
            ' rates VerificaXmlFiscal computes from the regime.
            oComando.Parameters.AddWithValue("@PERCOFINS", 0)
            oComando.Parameters.AddWithValue("@PERPIS", 0)
            oComando.Parameters.AddWithValue("@PERSITUACAO", Val(strCalrelia.spIcmsST))
            oComando.Parameters.AddWithValue("@PERMVA", Val(strCalrelia.spMVAST))
            oComando.Parameters.AddWithValue("@DSCCLASSIFICACAO", strCalrelia.sNcm.ToString.Trim)
            ' FLG_FISCAL is taken from the company row, so the pending record follows the
            ' company's fiscal flag.
            oComando.Parameters.AddWithValue("@FLGFISCAL", drEmpresa("FLG_FISCAL").ToString.Trim)
            oComando.Parameters.AddWithValue("@FLGSTATUSREMOTO", sStatus)
            oComando.CommandText = CommandProduto.InsertProdutoRemoto
            ' The command runs with its second argument set to False, and its result becomes the
            ' function's result.
            GravaPendente = (_oAdo.GenericExecSqlNonQuery(oComando, False))
        Catch EX As Exception
            Throw New Exception("Erro GravaPendente" & vbCrLf & EX.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reads the service response and registers every Produto row it holds. The result starts as
    ''' True and becomes False when a row finds no classification. Each executed row then replaces
    ''' it with that row's execution result, so the last processed row decides the final value.
    ''' </summary>
    Private Shared Function VerificaXmlFiscal(sXmlRet As String, sCodRegime As String, ByRef strCalrelia As ProPublicas.Calrelia) As Boolean
        Dim sArqRetorno As String = New String(String.Empty)
        Dim sCodOrigem As String = New String(String.Empty)
        Dim sOperaEsp As String = New String(String.Empty)
        Dim sCST As String = New String(String.Empty)
        Dim oFsWrite As StreamWriter = Nothing
        Dim oDsXml As New DataSet
        Dim drClasf As DataRow = Nothing
        ' One command is reused for the whole response. Parameters carry the row index as a suffix
        ' (for example @CODPRODUTO0) and are cleared after each row's batch runs.
        Dim oQuery As New GenericCommand
        ' sSql gathers the statements for the current row. sSqlOpr holds the fiscal operation keys
        ' added for that row, and both are cleared after the row is executed.
        Dim sSql As New StringBuilder
        Dim sSqlOpr As New StringBuilder
        Dim dtTable As New DataTable
        Try
            VerificaXmlFiscal = True
            oQuery.Connection = GenericCommand.GenericConnection
            ' The response is always written to the same file in the current directory, which is
            ' replaced on every call.
            sArqRetorno = CurDir() + "\XmlRetornoMendes.XML"
            If File.Exists(sArqRetorno) Then
                File.Delete(sArqRetorno)
            End If
            ' Encoding.UTF8 makes the StreamWriter write a UTF-8 byte order mark ahead of the
            ' text.
            oFsWrite = New StreamWriter(New FileStream(sArqRetorno, FileMode.OpenOrCreate), Encoding.UTF8)
            oFsWrite.WriteLine(sXmlRet)
            oFsWrite.Close()
            oFsWrite.Dispose()

            Try
                ' The schema is read from the file before the data, so the DataSet's tables are
                ' built from the response's own element names.
                oDsXml.ReadXmlSchema(sArqRetorno)
                oDsXml.ReadXml(sArqRetorno)
            Catch ex As XmlException
                ' The reader can reject a declared encoding that does not match the file, which is
                ' written in UTF-8. Removing the declaration leaves "<?xml
                ' version=...?>" and the file is read again. Without a utf-8 or utf-16 declaration
                ' the XmlException is rethrown.
                If (sXmlRet.IndexOf("encoding=""utf-8""?") >= 0 OrElse sXmlRet.IndexOf("encoding=""utf-16""?") >= 0) Then
                    sXmlRet = sXmlRet.Replace("encoding=""utf-16""?", "?")
                    sXmlRet = sXmlRet.Replace("encoding=""utf-8""?", "?")
                    If File.Exists(sArqRetorno) Then
                        File.Delete(sArqRetorno)
                    End If
                    ' The rewritten text replaces the previous file at the same path, and it is
                    ' read again in the same order: schema first, then data.
                    oFsWrite = New StreamWriter(New FileStream(sArqRetorno, FileMode.OpenOrCreate), Encoding.UTF8)
                    oFsWrite.WriteLine(sXmlRet)
                    oFsWrite.Close()
                    oFsWrite.Dispose()
                    oDsXml.ReadXmlSchema(sArqRetorno)
                    oDsXml.ReadXml(sArqRetorno)
                Else
                    ' An exception thrown inside this Catch block, including this rethrow and any
                    ' error from the second read, is not caught by the Catch below. It reaches the
                    ' outer handler and gets "Erro VerificaXml" in front instead of
                    ' "VerificaXml-Leitura".
                    Throw
                End If

            Catch ex As Exception
                ' Only non-XML failures of the first read, such as file access errors, are
                ' labelled "VerificaXml-Leitura".
                Throw New Exception("VerificaXml-Leitura" & vbCrLf & ex.Message)
            End Try

            If oDsXml.Tables.Count > 0 Then
                For iT = 0 To oDsXml.Tables.Count - 1
                    Dim dtProduto As DataTable = oDsXml.Tables(iT)
                    ' Only the table named Produto, in any case, is processed. Header and other
                    ' tables in the response are ignored.
                    If dtProduto.TableName.ToUpper = "PRODUTO" Then
                        oQuery.Parameters.Clear()
                        ' @CODLOJA is shared by every statement of a row's batch, so it carries no
                        ' row suffix. It is added here for the first row and again after each
                        ' clear at the end of the loop.
                        oQuery.Parameters.AddWithValue("@CODLOJA", sCodLoja)
                        For iR = 0 To dtProduto.Rows.Count - 1
                            ' strCalrelia is ByRef and replaced for every row. The caller gets the
                            ' last processed row, with codes taken from the response rather than
                            ' from the request.
                            strCalrelia = New ProPublicas.Calrelia
                            ' The origin code is always "0" for rows registered here.
                            sCodOrigem = "0"
                            strCalrelia.dPerPis = 0
                            strCalrelia.dPerCofins = 0
                            ' Rows without an EAN or an internal code are skipped with nothing
                            ' registered, and they leave the function's result unchanged.
                            If dtProduto.Columns.IndexOf("EAN") >= 0 AndAlso dtProduto.Rows(iR)("EAN").ToString.Trim <> String.Empty Then
                                strCalrelia.sCodProduto = dtProduto.Rows(iR)("EAN").ToString.Trim
                            ElseIf dtProduto.Columns.IndexOf("codigoInterno") >= 0 AndAlso dtProduto.Rows(iR)("codigoInterno").ToString.Trim <> String.Empty Then
                                strCalrelia.sCodProduto = dtProduto.Rows(iR)("codigoInterno").ToString.Trim
                            Else
                                Continue For
                            End If
                            ' Each response column is optional. When a column is absent, the
                            ' matching field keeps the value it got from New Calrelia.
                            If dtProduto.Columns.IndexOf("CFOPCompra") >= 0 Then
                                strCalrelia.sCFOPCompra = dtProduto.Rows(iR)("CFOPCompra").ToString.Trim
                            End If
                            If dtProduto.Columns.IndexOf("CFOPVenda") >= 0 Then
                                strCalrelia.sCFOPVenda = dtProduto.Rows(iR)("CFOPVenda").ToString.Trim
                            End If
                            If dtProduto.Columns.IndexOf("simbPDV") >= 0 Then
                                strCalrelia.sIcms = dtProduto.Rows(iR)("simbPDV").ToString.Trim
                            End If
                            If dtProduto.Columns.IndexOf("pICMSPDV") >= 0 Then
                                strCalrelia.spIcms = dtProduto.Rows(iR)("pICMSPDV")
                            End If
                            If dtProduto.Columns.IndexOf("pICMSST") >= 0 Then
                                strCalrelia.spIcmsST = dtProduto.Rows(iR)("pICMSST")
                            End If
                            If dtProduto.Columns.IndexOf("CSTPISCOFINSEntrada") >= 0 AndAlso dtProduto.Rows(iR)("CSTPISCOFINSEntrada").ToString.Trim <> String.Empty Then
                                ' The input CST is padded to two digits and used for both PIS and
                                ' COFINS, so "1" becomes "01".
                                strCalrelia.sCofinsEntrada = objSTR.PadL(dtProduto.Rows(iR)("CSTPISCOFINSEntrada").ToString.Trim, 2, "0")
                                strCalrelia.sPisEntrada = objSTR.PadL(dtProduto.Rows(iR)("CSTPISCOFINSEntrada").ToString.Trim, 2, "0")
                            End If
                            If dtProduto.Columns.IndexOf("CSTPISCOFINSSaida") >= 0 AndAlso dtProduto.Rows(iR)("CSTPISCOFINSSaida").ToString.Trim <> String.Empty Then
                                ' The output CST is padded the same way, so "6" becomes "06" for
                                ' both PIS and COFINS.
                                strCalrelia.sCofinsSaida = objSTR.PadL(dtProduto.Rows(iR)("CSTPISCOFINSSaida").ToString.Trim, 2, "0")
                                strCalrelia.sPisSaida = objSTR.PadL(dtProduto.Rows(iR)("CSTPISCOFINSSaida").ToString.Trim, 2, "0")
                            End If
                            If dtProduto.Columns.IndexOf("NCM") >= 0 Then
                                strCalrelia.sNcm = dtProduto.Rows(iR)("NCM").ToString.Trim
                            End If
                            If dtProduto.Columns.IndexOf("pIPI") >= 0 Then
                                strCalrelia.spIPI = dtProduto.Rows(iR)("pIPI")
                            End If
                            If dtProduto.Columns.IndexOf("pRedBCICMS") >= 0 Then
                                strCalrelia.spReducao = dtProduto.Rows(iR)("pRedBCICMS")
                            End If
                            If dtProduto.Columns.IndexOf("pRedBCICMSST") >= 0 Then
                                strCalrelia.spReducaoSt = dtProduto.Rows(iR)("pRedBCICMSST")
                            End If
                            If dtProduto.Columns.IndexOf("pMVAST") >= 0 Then
                                strCalrelia.spMVAST = dtProduto.Rows(iR)("pMVAST")
                            End If
                            If dtProduto.Columns.IndexOf("icmsdeson") >= 0 Then
                                ' Val turns the text into a number, and an empty or non-numeric
                                ' value becomes 0.
                                strCalrelia.dPerDesonerado = Val(dtProduto.Rows(iR)("icmsdeson"))
                            End If
                            ' Finds or creates the classification for the row's NCM. This call can
                            ' open a modal form.
                            VerificaClassificacao(strCalrelia.sNcm.Trim, drClasf)
                            ' With no classification found or created (the form cancelled, or no
                            ' next code), nothing is registered for the row and False comes back.
                            If drClasf Is Nothing Then
                                VerificaXmlFiscal = False
                                Continue For
                            End If
                            ' Output PIS and COFINS codes are registered only when the response
                            ' gave an output CST.
                            If strCalrelia.sPisSaida IsNot Nothing AndAlso strCalrelia.sPisSaida <> String.Empty Then
                                ' Under Simples Nacional, output CST 01 or 06 is replaced by 49
                                ' for both taxes. For example, "06" converts to 6, which matches,
                                ' so both codes become "49".
                                If drEmpresa("COD_REGIME").ToString.Trim = regime_Base.Simples_Nacional Then
                                    If objAUX.TestNumero(strCalrelia.sPisSaida) Then
                                        If Convert.ToInt32(strCalrelia.sPisSaida) = 1 OrElse Convert.ToInt32(strCalrelia.sPisSaida) = 6 Then
                                            strCalrelia.sPisSaida = "49"
                                            strCalrelia.sCofinsSaida = "49"
                                        End If
                                    End If
                                End If
                                strCalrelia.dPerPis = 0
                                strCalrelia.dPerCofins = 0
                                ' Only output CST 01 gets non-zero rates: 0.65 and 3.0 under Lucro
                                ' Presumido, and 1.65 and 7.6 under Lucro Real. Any other code,
                                ' and any code under Simples Nacional, keeps 0 and 0.
                                If objAUX.TestNumeroInt(strCalrelia.sCofinsSaida) AndAlso Convert.ToInt32(strCalrelia.sCofinsSaida) = 1 Then
                                    If drEmpresa("COD_REGIME").ToString.Trim = regime_Base.Lucro_Presumido Then
                                        strCalrelia.dPerPis = 0.65
                                        strCalrelia.dPerCofins = 3.0
                                    ElseIf drEmpresa("COD_REGIME").ToString.Trim = regime_Base.Lucro_real Then
                                        strCalrelia.dPerPis = 1.65
                                        strCalrelia.dPerCofins = 7.6
                                    End If
                                End If
                                ' The codes are registered with flag "S" for output. The results
                                ' of these calls are not checked.
                                CadastraPis(strCalrelia.sPisSaida, "S", strCalrelia.dPerPis, oQuery)
                                CadastraCofins(strCalrelia.sCofinsSaida, "S", strCalrelia.dPerCofins, oQuery)
                            End If
                            ' Input CST 50 gets the same regime rates as output CST 01. Every
                            ' other input code is registered with 0.
                            If strCalrelia.sPisEntrada IsNot Nothing AndAlso strCalrelia.sPisEntrada <> String.Empty Then
                                strCalrelia.dEntPis = 0
                                strCalrelia.dEntCofins = 0
                                If objAUX.TestNumero(strCalrelia.sPisEntrada) Then
                                    If Convert.ToInt32(strCalrelia.sPisEntrada) = 50 Then
                                        If drEmpresa("COD_REGIME").ToString.Trim = regime_Base.Lucro_Presumido Then
                                            strCalrelia.dEntPis = 0.65
                                            strCalrelia.dEntCofins = 3.0
                                        ElseIf drEmpresa("COD_REGIME").ToString.Trim = regime_Base.Lucro_real Then
                                            strCalrelia.dEntPis = 1.65
                                            strCalrelia.dEntCofins = 7.6
                                        End If
                                    End If
                                End If
                                ' Input codes are registered with flag "E". COFINS uses
                                ' sCofinsEntrada, which holds the same padded value as
                                ' sPisEntrada.
                                CadastraPis(strCalrelia.sPisEntrada, "E", strCalrelia.dEntPis, oQuery)
                                CadastraCofins(strCalrelia.sCofinsEntrada, "E", strCalrelia.dEntCofins, oQuery)
                            End If
                            ' sCodRegime holds the Calrelia regime, "1" or "3", not the company
                            ' regime. It equals regime_Base.Lucro_real (3) for every company that
                            ' is not Simples Nacional, so Lucro Presumido also enters here.
                            If sCodRegime = regime_Base.Lucro_real Then
                                ' Recomputes the output rates with the same regime rules as above.
                                ' This keeps the rates sent in @PERPIS and @PERCOFINS in line with
                                ' the rates already registered for the codes.
                                If strCalrelia.sCofinsSaida IsNot Nothing Then
                                    If Not (objAUX.TestNumeroInt(strCalrelia.sCofinsSaida) AndAlso Convert.ToInt32(strCalrelia.sCofinsSaida) = 1 AndAlso sCodRegime = regime_Base.Lucro_real) Then
                                        strCalrelia.dPerPis = 0
                                        strCalrelia.dPerCofins = 0
                                    ElseIf drEmpresa("COD_REGIME").ToString.Trim = regime_Base.Lucro_Presumido Then
                                        strCalrelia.dPerPis = 0.65
                                        strCalrelia.dPerCofins = 3.0
                                    ElseIf drEmpresa("COD_REGIME").ToString.Trim = regime_Base.Lucro_real Then
                                        strCalrelia.dPerPis = 1.65
                                        strCalrelia.dPerCofins = 7.6
                                    End If
                                Else
                                    strCalrelia.dPerPis = 0
                                    strCalrelia.dPerCofins = 0
                                End If
                                ' A CST present in the response takes priority and is padded to
                                ' three digits, so "60" becomes "060". The branches below derive a
                                ' CST only when the response gave none.
                                If dtProduto.Columns.IndexOf("CST") >= 0 AndAlso dtProduto.Rows(iR)("CST").ToString.Trim <> String.Empty Then
                                    If dtProduto.Rows(iR)("CST").ToString.Trim.Length() < 3 Then
                                        strCalrelia.sCST = objSTR.PadL(dtProduto.Rows(iR)("CST").ToString.Trim, 3, "0")
                                    Else
                                        strCalrelia.sCST = dtProduto.Rows(iR)("CST").ToString.Trim
                                    End If
                                ElseIf strCalrelia.spMVAST IsNot Nothing AndAlso Val(strCalrelia.spMVAST) > 0 Then
                                    strCalrelia.sCST = "060"
                                    strCalrelia.sIcms = "F"
                                ElseIf strCalrelia.sIcms IsNot Nothing AndAlso strCalrelia.sIcms.ToUpper = "I" Then
                                    strCalrelia.spIcms = 0
                                    strCalrelia.sCST = "040"
                                ElseIf strCalrelia.spIcms IsNot Nothing AndAlso Val(strCalrelia.spIcms) > 0 Then
                                    strCalrelia.sIcms = "T"
                                    If strCalrelia.spReducao IsNot Nothing AndAlso Val(strCalrelia.spReducao) > 0 Then
                                        strCalrelia.sCST = "020"
                                    Else
                                        strCalrelia.sCST = "000"
                                    End If
                                Else
                                    ' No MVA, no "I" symbol and no rate fall back to CST 041 with
                                    ' symbol N and a zero rate.
                                    strCalrelia.spIcms = 0
                                    strCalrelia.sIcms = "N"
                                    strCalrelia.sCST = "041"
                                End If
                            Else
                                ' Simples Nacional uses CSOSN codes instead: 500 when there is an
                                ' MVA, otherwise 102. A 102 product marked "I" also has its rate
                                ' set to zero.
                                If strCalrelia.spMVAST IsNot Nothing AndAlso Val(strCalrelia.spMVAST) > 0 Then
                                    strCalrelia.sCST = "500"
                                Else
                                    strCalrelia.sCST = "102"
                                    If strCalrelia.sIcms IsNot Nothing AndAlso strCalrelia.sIcms.ToUpper = "I" Then
                                        strCalrelia.spIcms = 0
                                    End If
                                End If
                            End If
                            ' Without a CFOP from the response, substitution items (symbol F) get
                            ' 5405 and everything else gets 5102. The CFOP is then registered as a
                            ' sale ("V") output ("S").
                            If strCalrelia.sCFOPVenda Is Nothing OrElse strCalrelia.sCFOPVenda = String.Empty Then
                                If strCalrelia.sIcms = "F" Then
                                    strCalrelia.sCFOPVenda = "5405"
                                Else
                                    strCalrelia.sCFOPVenda = "5102"
                                End If
                            End If
                            CadastraCFOP(strCalrelia.sCFOPVenda, "V", "S", oQuery)
                            ' Builds the operation key: product code, store, "N", NCM, "SV", CFOP,
                            ' three-digit CST, ICMS symbol, rate and ";". For example, code 123,
                            ' store 01, NCM 22021000, CFOP 5405, CST 060, F and rate 0 give
                            ' "12301N22021000SV5405060F0;".
                            sOperaEsp = strCalrelia.sCodProduto.Trim() & sCodLoja & "N" & strCalrelia.sNcm & "SV" & strCalrelia.sCFOPVenda & objSTR.PadL(strCalrelia.sCST.ToString.Trim, 3, "0") & strCalrelia.sIcms.Trim & strCalrelia.spIcms & ";"
                            ' Looks up the special fiscal operation already stored for this
                            ' product, store and NCM as an outgoing sale.
                            oQuery.CommandText = CommandProduto.Operacao_Especial(sCodLoja, strCalrelia.sCodProduto.Trim, "N", "D", strCalrelia.sNcm, "S", "V")
                            dtTable = New DataTable
                            If _oAdo.GenericReadSql(dtTable, oQuery, "Especial") AndAlso dtTable.Rows.Count > 0 Then
                                ' The product code is cut from the front and replaced by 14 X
                                ' characters. This lets the key be matched without the product:
                                ' "12301N..." becomes "XXXXXXXXXXXXXX01N...".
                                sOperaEsp = sOperaEsp.Substring(strCalrelia.sCodProduto.Trim.Length, sOperaEsp.Length - strCalrelia.sCodProduto.Trim.Length)
                                sOperaEsp = "XXXXXXXXXXXXXX" & sOperaEsp
                                ' A new operation is inserted only when the key is not yet in
                                ' sSqlOpr and the stored ICMS rate, ST rate, symbol or CST differs
                                ' from the computed ones. Otherwise the existing operation is
                                ' updated.
                                If sSqlOpr.ToString.LastIndexOf(sOperaEsp) < 0 AndAlso (dtTable.Rows(0)("PER_TRIBUTACAO") <> Val(strCalrelia.spIcms) OrElse dtTable.Rows(0)("PER_SITUACAO") <> Val(strCalrelia.spIcmsST) OrElse dtTable.Rows(0)("COD_TRIBUTACAO") <> strCalrelia.sIcms OrElse dtTable.Rows(0)("COD_SITUACAO") <> objSTR.PadL(strCalrelia.sCST.ToString.Trim, 3, "0")) Then
                                    ' The statement texts take the row index as a suffix, so their
                                    ' parameter names match the ones added below for the same row.
                                    sSql.AppendLine(StringConexao.InserirOperacaoFisca(iR.ToString))
                                    sSql.AppendLine(CommandProduto.Dados_operacao(iR))
                                    sSql.AppendLine(CommandProduto.UpdateProdutoEstoque(iR))
                                    oQuery.Parameters.AddWithValue("@FLAGOPERACAO" & iR, "S")
                                    oQuery.Parameters.AddWithValue("@IDECFOP" & iR, GetCodTab(strCalrelia.sCFOPVenda, "CFOP", DBNull.Value))
                                    oQuery.Parameters.AddWithValue("@FLGTIPOOPERACAO" & iR, "V")
                                    oQuery.Parameters.AddWithValue("@FLAGTIPOOPERACAO" & iR, "V")
                                    oQuery.Parameters.AddWithValue("@FLGCGCPF" & iR, dtTable.Rows(0)("FLG_CGCPF").ToString)
                                    oQuery.Parameters.AddWithValue("@FLGESTADO" & iR, dtTable.Rows(0)("FLG_ESTADO").ToString)
                                    oQuery.Parameters.AddWithValue("@FLAGCGCPF" & iR, dtTable.Rows(0)("FLG_CGCPF").ToString)
                                    oQuery.Parameters.AddWithValue("@IDEMVA" & iR, DBNull.Value)
                                    oQuery.Parameters.AddWithValue("@FLAGPRINCIPAL" & iR, "S")
                                    oQuery.Parameters.AddWithValue("@FLAGTIPOOPERACAOANT" & iR, "V")
                                    oQuery.Parameters.AddWithValue("@FLAGOPERACAOANT" & iR, "S")
                                    oQuery.Parameters.AddWithValue("@FLAGCGCPFANT" & iR, dtTable.Rows(0)("FLG_CGCPF").ToString)
                                    oQuery.Parameters.AddWithValue("@FLAGESTADO" & iR, dtTable.Rows(0)("FLG_ESTADO").ToString)
                                    oQuery.Parameters.AddWithValue("@DSCOPERACAO" & iR, "VENDA FISCAL")
                                    oQuery.Parameters.AddWithValue("@FLAGDEFAULT" & iR, "S")
                                    oQuery.Parameters.AddWithValue("@FLGPIS" & iR, "S")
                                    oQuery.Parameters.AddWithValue("@FLGCOFINS" & iR, "S")
                                    ' Substring(14) removes the X prefix, and the product code is
                                    ' put back in front before the key is recorded.
                                    sOperaEsp = strCalrelia.sCodProduto.Trim & sOperaEsp.Substring(14, sOperaEsp.Length - 14)
                                    sSqlOpr.AppendLine(sOperaEsp)
                                Else
                                    ' Updating the existing operation needs only the flags and the
                                    ' CGC/CPF and state values read from the stored row.
                                    sSql.AppendLine(CommandProduto.UpdateOperacaoFiscal(iR))
                                    oQuery.Parameters.AddWithValue("@FLAGPRINCIPAL" & iR, "S")
                                    oQuery.Parameters.AddWithValue("@FLAGTIPOOPERACAOANT" & iR, "V")
                                    oQuery.Parameters.AddWithValue("@FLAGOPERACAOANT" & iR, "S")
                                    oQuery.Parameters.AddWithValue("@FLAGCGCPFANT" & iR, dtTable.Rows(0)("FLG_CGCPF").ToString)
                                    oQuery.Parameters.AddWithValue("@FLAGESTADO" & iR, dtTable.Rows(0)("FLG_ESTADO").ToString)
                                End If
                            Else
                                ' No stored operation exists for the product, so a default sale
                                ' operation is inserted with CGC/CPF flag "N" and state flag "D".
                                sOperaEsp = sOperaEsp.Substring(strCalrelia.sCodProduto.Trim.Length, sOperaEsp.Length - strCalrelia.sCodProduto.Trim.Length)
                                sOperaEsp = "XXXXXXXXXXXXXX" & sOperaEsp
                                If sSqlOpr.ToString.LastIndexOf(sOperaEsp) < 0 Then
                                    sSql.AppendLine(StringConexao.InserirOperacaoFisca(iR.ToString))
                                    oQuery.Parameters.AddWithValue("@FLAGOPERACAO" & iR, "S")
                                    oQuery.Parameters.AddWithValue("@FLAGTIPOOPERACAO" & iR, "V")
                                    oQuery.Parameters.AddWithValue("@FLAGTIPOOPERACAOANT" & iR, "V")
                                    oQuery.Parameters.AddWithValue("@DSCOPERACAO" & iR, "VENDA FISCAL")
                                    oQuery.Parameters.AddWithValue("@IDECFOP" & iR, GetCodTab(strCalrelia.sCFOPVenda, "CFOP", DBNull.Value))
                                    oQuery.Parameters.AddWithValue("@IDECFOPANT" & iR, GetCodTab(strCalrelia.sCFOPVenda, "CFOP", DBNull.Value))
                                    oQuery.Parameters.AddWithValue("@FLAGPRINCIPAL" & iR, "S")
                                    oQuery.Parameters.AddWithValue("@FLAGOPERACAOANT" & iR, "S")
                                    oQuery.Parameters.AddWithValue("@FLAGCGCPF" & iR, "N")
                                    oQuery.Parameters.AddWithValue("@FLAGCGCPFANT" & iR, "N")
                                    oQuery.Parameters.AddWithValue("@FLAGDEFAULT" & iR, "S")
                                    oQuery.Parameters.AddWithValue("@FLAGESTADO" & iR, "D")
                                    oQuery.Parameters.AddWithValue("@IDEMVA" & iR, DBNull.Value)
                                    oQuery.Parameters.AddWithValue("@FLGPIS" & iR, "S")
                                    oQuery.Parameters.AddWithValue("@FLGCOFINS" & iR, "S")
                                    sSqlOpr.AppendLine(sOperaEsp)
                                End If
                            End If
                            ' The basic product update and the remote product update are added to
                            ' every row's batch, whichever operation branch ran.
                            sSql.AppendLine(CommandProduto.UpdateProdutoBasico(iR))
                            sSql.AppendLine(CommandProduto.UpdateProdutoRemoto(iR))
                            oQuery.Parameters.AddWithValue("@CODPRODUTO" & iR, strCalrelia.sCodProduto.Trim)
                            ' The classification code comes from the row returned by
                            ' VerificaClassificacao, which is known to be non-null at this point.
                            oQuery.Parameters.AddWithValue("@CODCLASSIFICACAO" & iR, drClasf("COD_CLASSIFICACAO"))
                            oQuery.Parameters.AddWithValue("@FLGSTATUSREMOTO" & iR, "S")
                            oQuery.Parameters.AddWithValue("@DSCCLASSIFICACAO" & iR, strCalrelia.sNcm)
                            oQuery.Parameters.AddWithValue("@CODCFOP" & iR, strCalrelia.sCFOPVenda)
                            oQuery.Parameters.AddWithValue("@CODTRIBUTACAO" & iR, IIf(strCalrelia.sIcms.ToString.Trim <> String.Empty, strCalrelia.sIcms.Trim, DBNull.Value))
                            ' The CST is padded again here, so CSOSN and CST codes are always
                            ' stored with three digits.
                            oQuery.Parameters.AddWithValue("@CODSITUACAO" & iR, objSTR.PadL(strCalrelia.sCST.ToString.Trim, 3, "0"))
                            oQuery.Parameters.AddWithValue("@CODORIGEM" & iR, sCodOrigem)
                            oQuery.Parameters.AddWithValue("@PERTRIBUTACAO" & iR, Val(strCalrelia.spIcms))
                            oQuery.Parameters.AddWithValue("@PERSITUACAO" & iR, Val(strCalrelia.spIcmsST))
                            oQuery.Parameters.AddWithValue("@PERREDUCAO" & iR, Val(strCalrelia.spReducao))
                            oQuery.Parameters.AddWithValue("@PERREDUCAOST" & iR, Val(strCalrelia.spReducaoSt))
                            oQuery.Parameters.AddWithValue("@PERMVA" & iR, Val(strCalrelia.spMVAST))
                            oQuery.Parameters.AddWithValue("@VLRIPI" & iR, Val(strCalrelia.spIPI))
                            oQuery.Parameters.AddWithValue("@CODPIS" & iR, strCalrelia.sPisSaida)
                            oQuery.Parameters.AddWithValue("@PERPIS" & iR, strCalrelia.dPerPis)
                            oQuery.Parameters.AddWithValue("@CODCOFINS" & iR, strCalrelia.sCofinsSaida)
                            oQuery.Parameters.AddWithValue("@PERCOFINS" & iR, strCalrelia.dPerCofins)
                            oQuery.Parameters.AddWithValue("@FLGFISCAL" & iR, drEmpresa("FLG_FISCAL").ToString.Trim)
                            oQuery.Parameters.AddWithValue("@FLGOPERACAO" & iR, "S")
                            oQuery.Parameters.AddWithValue("@PERDESONERADO" & iR, strCalrelia.dPerDesonerado)
                            ' All of the row's statements run as one command text with the
                            ' parameters gathered for that row.
                            oQuery.CommandText = sSql.ToString
                            VerificaXmlFiscal = _oAdo.GenericExecSqlNonQuery(oQuery)
                            ' Statements, keys and parameters are reset so the next row starts
                            ' with an empty batch. Clear also removes @CODLOJA, so it is added
                            ' back.
                            sSqlOpr.Clear()
                            sSql.Clear()
                            oQuery.Parameters.Clear()
                            oQuery.Parameters.AddWithValue("@CODLOJA", sCodLoja)

                        Next
                        dtProduto = Nothing
                    End If
                Next
            End If
        Catch ex As Exception
            Throw New Exception("Erro VerificaXml - " & vbCrLf & ex.Message)
        Finally
            ' Closes the writer when an exception was raised between opening the response file and
            ' closing it.
            If oFsWrite IsNot Nothing Then
                oFsWrite.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Finds the classification whose description matches the NCM for the store. A found row gets
    ''' an AtuClasFis update and is returned. Otherwise a classification form is opened with the
    ''' next free code, and the lookup is repeated once if the user saves. drClasfis is left as
    ''' Nothing when no row is found or created.
    ''' </summary>
    Private Shared Sub VerificaClassificacao(sDscClas As String, ByRef drClasfis As DataRow)
        Dim dtTable As New DataTable
        Dim oQuery As New GenericCommand
        Dim oFrmClassFis As New FormTab001.AlterForm
        Try
            ' Cleared first, so every path that finds nothing leaves the caller with Nothing.
            drClasfis = Nothing

            oQuery.Connection = GenericCommand.GenericConnection
            oQuery.CommandText = StringConexao.Classificacao("", sDscClas, "", sCodLoja)
            ' An empty query text skips both the lookup and the form, which leaves drClasfis as
            ' Nothing.
            If oQuery.CommandText <> String.Empty Then
                If _oAdo.GenericReadSql(dtTable, oQuery, "Classificacao") AndAlso dtTable.Rows.Count > 0 Then
                    If dtTable.Rows.Count >= 1 Then
                        ' When several classifications match, the first row returned is used.
                        drClasfis = dtTable.Rows(0)
                        If drClasfis IsNot Nothing Then
                            oQuery.CommandText = CommandProduto.AtuClasFis(drClasfis("COD_CLASSIFICACAO"))
                            _oAdo.GenericExecSqlNonQuery(oQuery, False)
                        End If
                    End If
                Else
                    dtTable = New DataTable
                    ' The form is prepared in automatic mode for a classification, with the NCM as
                    ' its description.
                    oFrmClassFis.bProduto = True
                    oFrmClassFis.sCad = "CLASSIFICACAO"
                    oFrmClassFis.descricaoTextBox.Text = sDscClas
                    oFrmClassFis.bAutomatic = True
                    oQuery.CommandText = StringConexao.CodClassfis
                    ' The form is shown only when the next-code query returns a row. Without one,
                    ' no classification is created and the caller skips the product.
                    If _oAdo.GenericReadSql(dtTable, oQuery, "Classfis") AndAlso dtTable.Rows.Count > 0 Then
                        oFrmClassFis.codigoTextBox.Text = dtTable.Rows(0)("CODIGO").ToString()
                        ' ShowDialog is modal, so the fiscal lookup waits here until the user
                        ' closes the form.
                        oFrmClassFis.ShowDialog()
                        ' The classification is read again only when the form reports success. A
                        ' cancelled form leaves drClasfis as Nothing.
                        If oFrmClassFis.bSucesso Then
                            dtTable = New DataTable
                            oQuery.CommandText = StringConexao.Classificacao("", sDscClas, "", sCodLoja)
                            If _oAdo.GenericReadSql(dtTable, oQuery, "Classificacao") AndAlso dtTable.Rows.Count > 0 Then
                                If dtTable.Rows.Count >= 1 Then
                                    drClasfis = dtTable.Rows(0)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception("VerificaClassificacao" & vbCrLf & ex.Message)
        Finally
            ' The form is disposed on every path, including when it was never shown.
            oFrmClassFis.Dispose()
        End Try
    End Sub


#End Region


End Class
