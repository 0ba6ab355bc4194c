' Builds a product tax report through an external CalreLia program, and routes a store's remote
' lookup by its fiscal base setting. LaudoCalrelia takes its paths and limits from Online.ini,
' queries last month's products, writes them to an XML file, runs the executable and opens the
' HTML report that program leaves behind. PesquisaRemota checks the company row in drEmpresa
' (fiscal flag, regime, CNPJ) before handing off to a remote base or to the XML or JSON CalreLia
' routines. The two Verifica helpers store an FCP percentage for a product and find or create a
' fiscal classification by its description. All four use the GenericConnection database link, and
' the first two drive the shared _oMsg progress window.
Imports System.Data.SqlClient
Imports Conexao
Imports Conexao.GenericCommand
Imports Integracao
Imports Almevik
Imports FormTab001
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Janela = Auxiliares.Janela
Imports System.Text
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports Auxiliares.Publicas
Imports TorneRia
Imports Quitacao
Imports Entregas
Imports Padrao_Selecao
Imports Conexao.ADOSeven
Imports OnDados
Imports PBM
Imports FormPre001

Partial Public Class ClassRemota

    ''' <summary>
    ''' Returns True only when the external program has left the HTML report. Every other outcome
    ''' shows a single warning and returns False. Exceptions are rethrown with the function name in
    ''' front of the message.
    ''' </summary>
    Private Shared Function LaudoCalrelia(ByVal wTela As IWin32Window) As Boolean
        Dim sCabec As New StringBuilder
        Dim sProg As String = String.Empty
        Dim sArqTxt As String = String.Empty
        Dim sErro As String = String.Empty
        Dim sbArqHtml As String = String.Empty
        Dim swArqTxt As StreamWriter = Nothing
        Dim oProd As New ProPublicas.Calrelia
        Dim sDir As String = String.Empty
        Dim sEan As String = String.Empty
        Dim sRegimeI As String = String.Empty
        Dim sQtdProd As String = String.Empty
        Dim iQntdProd As Integer = 0
        Dim gcDados As New GenericCommand
        Dim dtProd As New DataTable
        Dim sDtInicial As String = String.Empty
        Dim sDtFinal As String = String.Empty

        Try
            LaudoCalrelia = False
            ' _oMsg is a shared field, so any alert still open is closed before a new one replaces
            ' it.
            FechaShow(_oMsg)
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Enviando Laudo"
            _oMsg.Show(wTela)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            sProg = CurDir() & "\CadastroCalreLia.exe"
            sDir = CurDir() & "\Calrelia\"
            sbArqHtml = sDir & "Produto.xml.HTML"
            sArqTxt = sDir & "Produto.xml"
            sQtdProd = "10000"
            ' sEan starts empty, so the loop below keeps products only if the Ean Valido entry in
            ' Online.ini supplies "S".
            objINI.VarIni("Fiscal", "Ean Valido", sEan, CurDir() & "\Online.ini", "RW")
            objINI.VarIni("Laudo", "ArqEnvio", sArqTxt, CurDir() & "\Online.ini", "RW")
            objINI.VarIni("Laudo", "ArqLaudo", sbArqHtml, CurDir() & "\Online.ini", "RW")
            objINI.VarIni("Laudo", "Envio", sQtdProd, CurDir() & "\Online.ini", "RW")
            objINI.VarIni("Laudo", "Executavel", sProg, CurDir() & "\Online.ini", "RW")
            ' The report path always follows the send file, whatever ArqLaudo holds in the INI
            ' file. Example: "...\Calrelia\Produto.xml" gives "...\Calrelia\Produto.xml.html".
            sbArqHtml = sArqTxt & ".html"

            ' A limit that is not numeric is reset to 10000 and written back, so the
            ' Convert.ToInt32 in the loop cannot fail.
            If Not objAUX.TestNumeroInt(sQtdProd) Then
                sQtdProd = "10000"
                objINI.VarIni("Laudo", "Envio", sQtdProd, CurDir() & "\Online.ini", "W")
            End If

            ' Regime code 1 goes to the XML header as 1, and any other value is sent as 3.
            If drEmpresa("COD_REGIME").ToString.Trim <> 1 Then
                sRegimeI = 3
            Else
                sRegimeI = 1
            End If
            _oMsg.lblMSG.Text = "Verificando Produto Ativo"
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()
            gcDados.Connection = GenericConnection
            ' The range covers the whole previous calendar month. One month is taken off today,
            ' and the first six characters of the DToS string are kept. Day 01 at 00:00:00 is
            ' appended for the start, and the month's last day at 23:59:59 for the end.
            ' DaysInMonth supplies that last day, for example 29 for a leap-year February.
            Dim dtHoje As Date
            dtHoje = Util.PegaData
            dtHoje = dtHoje.AddMonths(-1)
            sDtInicial = _oData.DToS(dtHoje)
            sDtInicial = sDtInicial.Substring(0, 6) & "01" & " 00:00:00"
            sDtFinal = _oData.DToS(dtHoje)
            sDtFinal = sDtFinal.Substring(0, 6) & System.DateTime.DaysInMonth(dtHoje.Year, dtHoje.Month) & " 23:59:59"
            gcDados.CommandText = LandeZaOn.Laudo(sCodLoja, sDtInicial, sDtFinal)
            ' If no rows come back, no file is written and the message at the outer Else is shown
            ' instead.
            If _oAdo.GenericReadSql(dtProd, gcDados, "Produto") AndAlso dtProd.Rows.Count > 0 Then
                sCabec.AppendLine(CabecalhoXml(sRegimeI))
                For i = 0 To dtProd.Rows.Count - 1
                    _oMsg.lblMSG.Text = "Produto " & i + 1
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()
                    ' A row is kept only when the setting is "S" (in any letter case) and
                    ' COD_PRODUTO passes ValidaEAN. A skipped row jumps past the limit check
                    ' straight to Next.
                    If sEan.ToUpper <> "S" OrElse Auxiliar.ValidaEAN(dtProd.Rows(i)("COD_PRODUTO").ToString.Trim) = False Then
                        GoTo Proximo
                    End If
                    ' Only rows that are kept count towards the Envio limit checked at the end of
                    ' the loop body.
                    iQntdProd += 1
                    With dtProd.Rows(i)
                        oProd = New ProPublicas.Calrelia
                        oProd.sNcm = .Item("DSC_CLASSIFICACAO").ToString.Trim
                        oProd.sCodProduto = .Item("COD_PRODUTO").ToString.Trim
                        oProd.sDescricao = .Item("DSC_PRODUTO").ToString.Trim
                        ' Money is formatted with 2 decimals and rates with 4. Commas are turned
                        ' into dots so the XML numbers use a dot whatever the culture's separator.
                        ' Reduction, MVA and pauta values are always sent as zero.
                        oProd.svVenda = objAUX.FormatDec(.Item("VLR_LIQUIDO"), 2).ToString.Replace(",", ".")
                        oProd.spReducao = (objAUX.FormatDec(0, 4)).ToString.Replace(",", ".")
                        oProd.spMVAST = objAUX.FormatDec(0, 4).ToString.Replace(",", ".")
                        oProd.svPautaST = objAUX.FormatDec(0, 4).ToString.Replace(",", ".")
                        oProd.sNatureza = String.Empty
                        oProd.sCST = .Item("COD_SITUACAO")
                        oProd.sCFOPVenda = .Item("COD_CFOP")
                        oProd.sPisSaida = .Item("COD_PIS")
                        oProd.sCofinsSaida = .Item("COD_COFINS")
                        oProd.sIcms = .Item("COD_TRIBUTACAO")
                        oProd.spIcms = objAUX.FormatDec(.Item("PER_TRIBUTACAO"), 4).ToString.Replace(",", ".")
                        oProd.spIPI = objAUX.FormatDec(.Item("VLR_IPI"), 4).ToString.Replace(",", ".")
                        oProd.sPisEntrada = .Item("COD_PISE")
                        oProd.sCofinsEntrada = .Item("COD_COFINSE")

                        sCabec.AppendLine("<Produto>")
                        ' ID is the row index plus one, not the count of kept rows, so skipped
                        ' rows leave gaps. For example, if row 2 fails the EAN check, the IDs run
                        ' 1, 3, 4.
                        sCabec.AppendLine("<ID>" & i + 1 & "</ID>")
                        ' The product code goes into both EAN and codigoInterno. In the
                        ' description, "&" is replaced by a space.
                        sCabec.AppendLine("<EAN>" & oProd.sCodProduto & "</EAN>")
                        sCabec.AppendLine("<codigoInterno>" & oProd.sCodProduto & "</codigoInterno>")
                        sCabec.AppendLine("<descricao>" & oProd.sDescricao.Replace("&", " ") & "</descricao>")
                        sCabec.AppendLine("<vVenda>" & oProd.svVenda & "</vVenda>")
                        sCabec.AppendLine("<CSTCSOSN>" & oProd.sCST & "</CSTCSOSN>")
                        sCabec.AppendLine("<pICMS>" & oProd.spIcms & "</pICMS>")
                        sCabec.AppendLine("<pICMSST>" & oProd.spIcmsST & "</pICMSST>")
                        sCabec.AppendLine("<pRedBCICMS>" & oProd.spReducao & "</pRedBCICMS>")
                        sCabec.AppendLine("<pMVAST>" & oProd.spMVAST & "</pMVAST>")
                        sCabec.AppendLine("<vPautaST>" & oProd.svPautaST & "</vPautaST>")
                        sCabec.AppendLine("<NCM>" & oProd.sNcm & "</NCM>")
                        sCabec.AppendLine("<pIPI>" & oProd.spIPI & "</pIPI>")
                        sCabec.AppendLine("<CSTPISCOFINSEntrada>" & oProd.sCofinsEntrada.ToString.Trim & "</CSTPISCOFINSEntrada>")
                        sCabec.AppendLine("<CSTPISCOFINSSaida>" & oProd.sCofinsSaida.ToString.Trim & "</CSTPISCOFINSSaida>")
                        sCabec.AppendLine("<naturezaReceitaIsentaPISCOFINS>" & oProd.sNatureza & "</naturezaReceitaIsentaPISCOFINS>")
                        sCabec.AppendLine("</Produto>")
                    End With
                    ' The loop stops once the kept count reaches the limit. For example, with
                    ' Envio at 10000, the 10000th kept product ends it.
                    If iQntdProd >= Convert.ToInt32(sQtdProd) Then Exit For
Proximo:
                Next
                ' The file is written only if at least one Produto element was appended after the
                ' header.
                If sCabec.ToString.IndexOf("</Produto>") > 0 Then
                    sCabec.AppendLine("</EnvioDados>")
                    _oMsg.lblMSG.Text = "Enviando Solicitação"
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()
                    If Not Directory.Exists(sDir) Then Directory.CreateDirectory(sDir)
                    ' Old XML and HTML files are deleted first, so any HTML found after the run
                    ' must have come from this run.
                    If File.Exists(sArqTxt) Then File.Delete(sArqTxt)
                    If File.Exists(sbArqHtml) Then File.Delete(sbArqHtml)
                    ' The path was just deleted, so OpenOrCreate makes a new file, written as
                    ' UTF-8.
                    swArqTxt = New IO.StreamWriter(New IO.FileStream(sArqTxt, FileMode.OpenOrCreate), System.Text.Encoding.UTF8)
                    swArqTxt.WriteLine(sCabec.ToString)
                    swArqTxt.Close()
                    If File.Exists(sProg) AndAlso File.Exists(sArqTxt) Then
                        ' Shell with Wait True blocks until the program exits. It is passed the
                        ' quoted XML path followed by the argument laudo.
                        Shell(sProg & " """ & sArqTxt & """ laudo", AppWinStyle.NormalFocus, True)
                        If File.Exists(sbArqHtml) Then
                            LaudoCalrelia = True
                            ' The report is opened with whatever the system associates with .html
                            ' files.
                            Process.Start(sbArqHtml)

                        Else
                            sErro = "Arquivo Laudo Não Encontrado !"
                        End If
                    Else
                        sErro = "Não Foi Possível Encontrar Arquivo " & sProg & " !"
                    End If
                Else
                    sErro = "Não Existe Produtos Ativos Para Envio do Laudo !"
                End If
            Else
                sErro = "Não Existe Produto Ativo com Estoque Para Envio de Laudo!"
            End If
            ' Only the message from the branch that failed is shown. The alert is closed first so
            ' it does not sit over the message box.
            If sErro <> String.Empty Then
                FechaShow(_oMsg)
                MessageBox.Show(wTela, sErro, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        Catch ex As Exception
            Throw New Exception("LaudoCalrelia" & vbNewLine & ex.Message)
        Finally
            ' The writer is closed here too, in case an exception happened between opening it and
            ' the Close in the body.
            If Not swArqTxt Is Nothing Then swArqTxt.Close()
            FechaShow(_oMsg)
        End Try
    End Function
    ''' <summary>
    ''' Checks the store setup in order before any lookup: database connection, store contract code,
    ''' fiscal flag, regime and CNPJ. Each failure shows a message or returns silently. Errors are
    ''' rethrown with the method name in front.
    ''' </summary>
    Public Shared Sub PesquisaRemota(ByVal iTipo As Tipo_Comunica, ByVal wTela As IWin32Window)
        Dim server As Util.Server = Nothing
        Dim cn As New SqlConnection
        Dim bMatriz As Boolean = False
        Dim sProvedor As String = String.Empty

        Try
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Verificando Configurações"
            _oMsg.Show(wTela)
            _oMsg.Refresh()
            ' VerDadosInicial is given server, GenericConnection, sCodLoja and bMatriz. The store
            ' code it leaves is tested right after.
            If Not ProPublicas.VerDadosInicial(wTela, server, GenericConnection, False, False, sCodLoja, bMatriz) Then
                MessageBox.Show(wTela, "Não Foi Possível Conectar ao Banco de Dados.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If sCodLoja = String.Empty Then
                MessageBox.Show(wTela, "Por Favor Configure o Contrato da Loja.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            If drEmpresa IsNot Nothing AndAlso drEmpresa("FLG_FISCAL") IsNot DBNull.Value AndAlso drEmpresa("FLG_FISCAL").ToString <> String.Empty Then
                If drEmpresa("FLG_FISCAL").ToString = "B" Then
                    If Not ConectarRemoto(cn, bMatriz) Then Exit Sub
                ElseIf drEmpresa("FLG_FISCAL").ToString = "I" Then
                Else
                    Exit Sub
                End If
            End If
            ' The Nothing test here also protects the drEmpresa accesses in the dispatch below.
            If drEmpresa Is Nothing OrElse drEmpresa("COD_REGIME") Is DBNull.Value Then
                MessageBox.Show(wTela, "Por Favor Configure o Regime em Que a Loja Trabalha.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If drEmpresa Is Nothing OrElse drEmpresa("NRO_CNPJ") Is DBNull.Value OrElse drEmpresa("NRO_CNPJ").ToString.Trim = String.Empty Then
                MessageBox.Show(wTela, "Por Favor Configure o CNPJ/CPF Para a Loja.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            If drEmpresa("FLG_FISCAL").ToString = "B" Then
                BaseRemota(iTipo, wTela)
            ElseIf drEmpresa("FLG_FISCAL").ToString.Trim = "I" Then
                ' The provider defaults to "1" before the store configuration is read. A
                ' non-numeric result is reset to "1" so the conversion cannot fail, and a value
                ' matching neither the XML nor the JSON mode returns silently.
                sProvedor = "1"
                ProPublicas.Configuracao(wTela, "CALRELIA", "COMUNICACAO", sProvedor, ProPublicas.ConfiguracaoEnum.CadastroLoja, String.Empty, sCodLoja)
                If Not objAUX.TestNumero(sProvedor) Then sProvedor = "1"
                Select Case Convert.ToInt32(sProvedor)
                    Case FormSistema.ModoCalrelia.XML
                        Calrelia(iTipo, wTela)
                    Case FormSistema.ModoCalrelia.JSON
                        CalreliaJson(iTipo, wTela)
                    Case Else
                        Exit Sub
                End Select
            Else
                MessageBox.Show("Não Existe Configuração Para Base Fiscal.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

        Catch ex As Exception
            Throw New Exception("PesquisaRemota - " & vbNewLine & ex.Message)
        Finally
            FechaShow(_oMsg)
        End Try

    End Sub

    ''' <summary>
    ''' Does nothing when the percentage is zero or negative or the UF is empty. Otherwise it runs
    ''' the insert built by StringConexao.InsertFCP, and skips it if that builder returns an empty
    ''' command.
    ''' </summary>
    Private Shared Sub VerificaFCP(ByVal sCodProd As String, ByVal sUF As String, ByVal dPerFcp As Decimal)
        Dim dtBusca As New DataTable
        Dim frmTela As New FormbrowsePrd
        Dim gcDados As New GenericCommand
        Dim altForm As New FormTab001.AlterForm

        Try
            If dPerFcp <= 0 OrElse sUF = String.Empty Then Exit Sub
            gcDados.Connection = GenericConnection
            gcDados.CommandText = StringConexao.InsertFCP(sCodProd, sUF, dPerFcp)
            If gcDados.CommandText <> String.Empty Then
                _oAdo.GenericExecSqlNonQuery(gcDados, True, False, True, True)
            End If
        Catch ex As Exception
            Throw New Exception("VerificaClassificacao" & vbNewLine & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' drClasfis is returned by reference. It holds the first row matching the description, or
    ''' Nothing when the builder gives no command, no row is found, or creating one does not
    ''' succeed.
    ''' </summary>
    Private Shared Sub VerificaClassificacao(ByVal sDscClas As String, ByRef drClasfis As DataRow)
        Dim dtBusca As New DataTable
        Dim frmTela As New FormbrowsePrd
        Dim gcDados As New GenericCommand
        Dim altForm As FormTab001.AlterForm

        Try
            drClasfis = Nothing
            gcDados.Connection = GenericConnection
            gcDados.CommandText = StringConexao.Classificacao("", sDscClas, "", sCodLoja)
            If gcDados.CommandText <> String.Empty Then
                If _oAdo.GenericReadSql(dtBusca, gcDados, "Classificacao") AndAlso dtBusca.Rows.Count > 0 Then
                    drClasfis = dtBusca.Rows(0)
                    ' When the classification already exists, AtuClasFis is run with its code
                    ' before returning.
                    gcDados.CommandText = LandeZaOn.AtuClasFis(drClasfis("COD_CLASSIFICACAO"))
                    _oAdo.GenericExecSqlNonQuery(gcDados, False, False, True, True)
                Else
                    dtBusca = New DataTable
                    ' When it is not found, CodClassfis supplies a free code. The first row's
                    ' CODIGO and the description prefill an AlterForm in automatic mode, which is
                    ' shown modally.
                    gcDados.CommandText = StringConexao.CodClassfis
                    If _oAdo.GenericReadSql(dtBusca, gcDados, "Classfis") AndAlso
                       dtBusca.Rows.Count > 0 Then
                        altForm = New FormTab001.AlterForm
                        altForm.bProduto = True
                        altForm.sCad = "CLASSIFICACAO"
                        altForm.descricaoTextBox.Text = sDscClas
                        altForm.bAutomatic = True
                        altForm.codigoTextBox.Text = dtBusca.Rows(0).Item("CODIGO").ToString
                        altForm.ShowDialog()

                        ' The same lookup is run again only when the form reports success, so that
                        ' the new row can be returned.
                        If altForm.bSucesso Then
                            dtBusca = New DataTable
                            gcDados.CommandText = StringConexao.Classificacao("", sDscClas, "", sCodLoja)
                            If _oAdo.GenericReadSql(dtBusca, gcDados, "Classificacao") AndAlso dtBusca.Rows.Count > 0 Then
                                drClasfis = dtBusca.Rows(0)
                            End If
                        End If
                    Else
                        ' If no free code is found, an exception tells the user which auxiliary
                        ' table to check.
                        Throw New Exception("(Sistema) Não foi Possível Localizar uma Numeração Livre para a" & vbNewLine &
                                            "nova Classificação [" & sDscClas & "]" & vbNewLine &
                                            "Verifique a Tabela de Classificação Fiscal em: " & vbNewLine &
                                            "Escritório: Cadastro / Tabelas Auxiliares / Classificação Fiscal")
                    End If
                End If
            End If


        Catch ex As Exception
            Throw New Exception("VerificaClassificacao" & vbNewLine & ex.Message)
        End Try

    End Sub

#Region "Classes"

#End Region

End Class
