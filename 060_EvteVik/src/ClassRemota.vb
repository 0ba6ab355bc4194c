' Copies fiscal data for the store's products from a remote SQL Server database into the local
' database, and can also delete the store's remote-product rows. BaseRemota opens the remote
' connection through ConectarRemoto and checks that the company CNPJ exists remotely. It then
' walks the local product list, fetching each product's remote classification and fiscal rows and
' writing them locally through CadastraMva, CadastraPis, CadastraCofins and a fiscal operation
' insert. The helpers share the class-wide _oAdo executor and the caller's command object, so
' parameters left on that command by one call are seen by the next. BaseRemota and
' DeletaProdutoRemoto each replace the shared progress form _oMsg at the start and close it in
' Finally.
Imports Conexao.ADOSeven
Imports Conexao.RotDapper
Imports Auxiliares
Imports Almevik

Partial Public Class ClassRemota
    ''' <summary>
    ''' Shared executor used by every method here. GenericReadSql fills the given table and
    ''' GenericExecSqlNonQuery runs a statement, and the callers treat each Boolean result as
    ''' success or failure.
    ''' </summary>
    Private Shared _oAdo As New GenericSql
    ''' <summary>
    ''' Date formatter shared by the class: BaseRemota uses DToCT for the report's start and end
    ''' stamps, and DeletaProdutoRemoto uses DToS for the logged billing date.
    ''' </summary>
    Private Shared _oData As New Auxiliares.Data
    ''' <summary>
    ''' Progress window shared across calls; each routine passes the previous instance to
    ''' Auxiliar.FechaShow and then replaces it with a new one.
    ''' </summary>
    Private Shared _oMsg As New Auxiliares.FrmShowAlert

    ''' <summary>
    ''' Runs these steps in order: remote connect, CNPJ check, local product selection by iTipo,
    ''' then a per-product remote lookup, classification sync and fiscal row inserts, ending with
    ''' the BaseFiscal.txt report. Every Exit Sub or exception still runs Finally, which closes the
    ''' remote connection, the report stream and the progress form.
    ''' </summary>
    Private Shared Sub BaseRemota(iTipo As Tipo_Comunica, wTela As IWin32Window)
        Dim oConexaoRemota As New SqlClient.SqlConnection
        Dim oComandoRemoto As New Conexao.GenericCommand
        Dim oComando As New Conexao.GenericCommand

        Dim dtProdutoRemoto As New DataTable
        Dim dtProduto As New DataTable
        Dim dtFiscal As New DataTable
        Dim dsFiscal As New DataSet

        Dim sProdutoRemoto As String = New String("")
        Dim sRetorno As String = New String("")
        Dim sHoraInicio As String = New String("")
        Dim drClass As DataRow = Nothing
        Dim oUtil As New Conexao.Util
        Dim oStreamEstoque As IO.StreamWriter = Nothing
        Dim sbProduto As New Text.StringBuilder
        ' Stays False unless ConectarRemoto finds all four connection settings, which decides
        ' whether the "no configuration" message appears.
        Dim bConfig As Boolean
        Try
            ' Captured before any work so that the report's last line spans the whole run.
            sHoraInicio = _oData.DToCT(Date.Now)
            Auxiliar.FechaShow(_oMsg)
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Conectando ao Banco Fiscal"
            _oMsg.Show(wTela)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()


            'Caso nao consiga conectar na base do contabilista. 
            If ConectarRemoto(oConexaoRemota, bConfig) Then
                oComandoRemoto.Connection = oConexaoRemota
                ' Remote queries go through oComandoRemoto, while local reads and writes go
                ' through oComando on the shared local connection; swapping them would read or
                ' write the wrong database.
                oComando.Connection = Conexao.GenericCommand.GenericConnection

                _oMsg.lblMSG.Text = "Verificando Loja"
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                oComandoRemoto.CommandText = LandeZaOn.RemotoLoja()
                oComandoRemoto.Parameters.Clear()
                ' The CNPJ parameter is added once and never cleared from oComandoRemoto, so it
                ' stays attached to every later remote query in the loop.
                oComandoRemoto.Parameters.AddWithValue("@NROCNPJ", Publicas.drEmpresa("NRO_CNPJ").ToString.Trim)
                ' Stops the whole run when the remote query fails or returns no row for this CNPJ:
                ' the user sees one message and no product is touched.
                If Not _oAdo.GenericReadSql(dtFiscal, oComandoRemoto, "Produto", Nothing, True) OrElse dtFiscal.Rows.Count = 0 Then
                    MessageBox.Show(wTela, "CNPJ Não Cadastrado na Base Fiscal.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Question)
                    Exit Sub
                End If
                ' Reset so that the CNPJ lookup rows don't mix with the per-product fiscal rows
                ' filled later into this variable.
                dtFiscal = New DataTable

                _oMsg.lblMSG.Text = "Selecionando Produtos Ativo"
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                'dtProduto
                If iTipo = Tipo_Comunica.ProdutoAtivo Then
                    oComando.CommandText = LandeZaOn.ProdutoAtivo(ProPublicas.sCodLoja)
                Else
                    oComando.CommandText = LandeZaOn.ProdutoRemoto(ProPublicas.sCodLoja)
                End If
                If _oAdo.GenericReadSql(dtProduto, oComando, "Produto", Nothing, True) Then
                    If dtProduto.Rows.Count > 0 Then
                        For iCont As Integer = 0 To dtProduto.Rows.Count - 1
                            Dim drProduto As DataRow = dtProduto.Rows(iCont)
                            sProdutoRemoto = String.Empty
                            ' A fresh table for each product, so that Rows(0) can't still hold the
                            ' previous product's remote row.
                            dtProdutoRemoto = New DataTable
                            ' Starts the product's report line; the code and description are
                            ' passed to PadR with widths 14 and 30 so that the flags appended
                            ' later sit in columns.
                            sProdutoRemoto = "Produto: " & Publicas.objSTR.PadR(drProduto("COD_PRODUTO").ToString, 14, " "c) & "-" & Publicas.objSTR.PadR(drProduto("DSC_PRODUTO").ToString, 30, " "c)
                            oComandoRemoto.CommandText = LandeZaOn.PesquisaRemota(drProduto("COD_PRODUTO").ToString)
                            _oMsg.lblMSG.Text = "Verificando Informação " & drProduto("COD_PRODUTO").ToString
                            _oMsg.lblMSG.Refresh()
                            _oMsg.Refresh()

                            ' Only the first remote row is used. When the lookup fails or finds
                            ' nothing, the product falls to the Else branch and gets only a padded
                            ' "Dados Fiscais: Não" entry.
                            If _oAdo.GenericReadSql(dtProdutoRemoto, oComandoRemoto, "Produto", Nothing, True) AndAlso dtProdutoRemoto.Rows.Count > 0 Then
                                ' A null or blank remote classification leaves nothing to sync, so
                                ' the product is logged with "Classificao: Nenhum" and the loop
                                ' skips its fiscal lookups.
                                If dtProdutoRemoto.Rows(0).Item("DSC_CLASSIFICACAO") Is DBNull.Value OrElse dtProdutoRemoto.Rows(0).Item("DSC_CLASSIFICACAO").ToString.Trim = String.Empty Then
                                    sProdutoRemoto = sProdutoRemoto & " Classificao: Nenhum "
                                    sbProduto.AppendLine(sProdutoRemoto)
                                    Continue For
                                End If

                                _oMsg.lblMSG.Text = "Verificando Classificacao " & dtProdutoRemoto.Rows(0).Item("DSC_CLASSIFICACAO").ToString.Trim
                                _oMsg.lblMSG.Refresh()
                                _oMsg.Refresh()

                                ' drClass is read right after this call for its description and
                                ' code, so this call is what provides it for the current product.
                                VerificaClassificacao(dtProdutoRemoto.Rows(0).Item("DSC_CLASSIFICACAO").ToString.Trim, drClass)
                                _oMsg.lblMSG.Text = "Verificando Dados Fiscais " & drProduto("COD_PRODUTO").ToString
                                _oMsg.lblMSG.Refresh()
                                _oMsg.Refresh()
                                dtFiscal = New DataTable
                                ' Only the command text is set here; the fiscal query runs later
                                ' at the GenericReadSql below, after the classification update has
                                ' used oComando.
                                oComandoRemoto.CommandText = LandeZaOn.PesquisaDadosRemoto(drProduto("COD_PRODUTO").ToString, Publicas.drEmpresa("UF").ToString, Publicas.drEmpresa("COD_REGIME").ToString)

                                sProdutoRemoto = sProdutoRemoto & " Classificação: Sim "
                                ' Compares trimmed descriptions, not codes: the local product is
                                ' moved to the remote classification code only when the
                                ' descriptions differ. A failed update is logged as "Trocou
                                ' Classificacao: Não", the same as an unchanged one.
                                If dtProduto.Rows(iCont).Item("DSC_CLASSIFICACAO").ToString.Trim <> drClass.Item("DSC_CLASSIFICACAO").ToString.Trim Then
                                    oComando.CommandText = LandeZaOn.ProdClass(dtProduto.Rows(iCont).Item("COD_PRODUTO").ToString.Trim, drClass.Item("COD_CLASSIFICACAO").ToString.Trim)
                                    If _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                                        sProdutoRemoto = sProdutoRemoto & " Trocou Classificacao: Sim "
                                    Else
                                        sProdutoRemoto = sProdutoRemoto & " Trocou Classificacao: Não "
                                    End If
                                Else
                                    sProdutoRemoto = sProdutoRemoto & " Trocou Classificacao: Não "
                                End If

                                ' Each fiscal row returned for this product, the company UF and
                                ' the tax regime becomes one local fiscal operation, after its
                                ' MVA, PIS and COFINS entries are registered.
                                If _oAdo.GenericReadSql(dtFiscal, oComandoRemoto, "", Nothing, True) AndAlso dtFiscal.Rows.Count > 0 Then
                                    _oMsg.lblMSG.Text = "Cadastrando Dados Fiscais " & drProduto("COD_PRODUTO").ToString
                                    _oMsg.lblMSG.Refresh()
                                    _oMsg.Refresh()

                                    sProdutoRemoto = sProdutoRemoto & " Dados Fiscais: Sim "
                                    For iFiscal As Integer = 0 To dtFiscal.Rows.Count - 1
                                        Dim drFisica As DataRow = dtFiscal.Rows(iFiscal)
                                        ' MVA, PIS and COFINS are each registered only when their
                                        ' code column is non-empty. Their return values are
                                        ' ignored, so a failed registration does not stop the
                                        ' operation insert.
                                        If drFisica("COD_MVA").ToString <> String.Empty Then
                                            CadastraMva(drFisica("COD_MVA").ToString, drFisica("DSC_MVA").ToString, CDec(drFisica("PER_ESTADUAL")), CDec(drFisica("PER_INTER_ESTADUAL")), ProPublicas.sCodLoja, oComando)
                                        End If

                                        If drFisica("COD_PIS").ToString <> String.Empty Then
                                            CadastraPis(drFisica("COD_PIS").ToString, drFisica("FLG_PIS").ToString, CType(drFisica("PER_PIS"), Decimal), oComando)
                                        End If

                                        If drFisica("COD_COFINS").ToString <> String.Empty Then
                                            CadastraCofins(drFisica("COD_COFINS").ToString, drFisica("FLG_COFINS").ToString, CType(drFisica("PER_COFINS").ToString, Decimal), oComando)
                                        End If
                                        oComando.CommandText = StringConexao.InserirOperacaoFisca(False)
                                        ' Clearing is needed because CadastraMva leaves its own
                                        ' five parameters on the shared oComando; without it the
                                        ' insert would carry those extra names.
                                        oComando.Parameters.Clear()
                                        oComando.Parameters.AddWithValue("@CODCLASSIFICACAO", drClass("COD_CLASSIFICACAO"))
                                        oComando.Parameters.AddWithValue("@CODTRIBUTACAO", drFisica("COD_TRIBUTACAO"))
                                        oComando.Parameters.AddWithValue("@PERTRIBUTACAO", drFisica("PER_TRIBUTACAO"))
                                        oComando.Parameters.AddWithValue("@CODSITUACAO", drFisica("COD_SITUACAO"))
                                        ' Situation, reduction and ST reduction percentages are
                                        ' inserted as zero whatever the remote row holds.
                                        oComando.Parameters.AddWithValue("@PERSITUACAO", 0)
                                        oComando.Parameters.AddWithValue("@PERREDUCAO", 0)
                                        oComando.Parameters.AddWithValue("@PERREDUCAOST", 0)
                                        ' FLG_OPERACAO "S" produces a sale: flag V, CFOP looked up
                                        ' from "5102", principal S, CGCPF N. Any other value
                                        ' produces a purchase: flag B, CFOP from "2102", principal
                                        ' N, CGCPF S.
                                        If drFisica("FLG_OPERACAO") = "S" Then
                                            oComando.Parameters.AddWithValue("@FLAGTIPOOPERACAO", "V")
                                            oComando.Parameters.AddWithValue("@DSCOPERACAO", "VENDA FISCAL")
                                            oComando.Parameters.AddWithValue("@IDECFOP", ProPublicas.GetCodTab("5102", "CFOP", DBNull.Value, Nothing))
                                            oComando.Parameters.AddWithValue("@IDECFOPANT", ProPublicas.GetCodTab("5102", "CFOP", DBNull.Value, Nothing))
                                            oComando.Parameters.AddWithValue("@FLAGTIPOOPERACAOANT", "V")
                                            oComando.Parameters.AddWithValue("@FLAGPRINCIPAL", "S")
                                            oComando.Parameters.AddWithValue("@FLAGCGCPF", "N")
                                        Else
                                            oComando.Parameters.AddWithValue("@FLAGTIPOOPERACAO", "B")
                                            oComando.Parameters.AddWithValue("@DSCOPERACAO", "COMPRA FISCAL")
                                            oComando.Parameters.AddWithValue("@IDECFOP", ProPublicas.GetCodTab("2102", "CFOP", DBNull.Value, Nothing))
                                            oComando.Parameters.AddWithValue("@IDECFOPANT", ProPublicas.GetCodTab("2102", "CFOP", DBNull.Value, Nothing))
                                            oComando.Parameters.AddWithValue("@FLAGTIPOOPERACAOANT", "B")
                                            oComando.Parameters.AddWithValue("@FLAGPRINCIPAL", "N")
                                            oComando.Parameters.AddWithValue("@FLAGCGCPF", "S")
                                        End If
                                        oComando.Parameters.AddWithValue("@FLAGOPERACAO", drFisica("FLG_OPERACAO"))
                                        oComando.Parameters.AddWithValue("@CODORIGEM", drFisica("COD_ORIGEM"))
                                        oComando.Parameters.AddWithValue("@VLRIPI", drFisica("VLR_IPI"))
                                        oComando.Parameters.AddWithValue("@FLAGDEFAULT", "S")
                                        oComando.Parameters.AddWithValue("@FLAGESTADO", "D")
                                        oComando.Parameters.AddWithValue("@FLGPIS", drFisica("FLG_PIS"))
                                        oComando.Parameters.AddWithValue("@FLGCOFINS", drFisica("FLG_COFINS"))
                                        oComando.Parameters.AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                                        ' The change date is the company's billing date from
                                        ' drEmpresa, not the current clock time.
                                        oComando.Parameters.AddWithValue("@DTAULTALTERACAO", Publicas.drEmpresa("DTA_FATURAMENTO"))
                                        oComando.Parameters.AddWithValue("@FLAGCGCPFANT", "N")
                                        oComando.Parameters.AddWithValue("@FLAGESTADOANT", "D")
                                        oComando.Parameters.AddWithValue("@FLAGOPERACAOANT", drFisica("FLG_OPERACAO"))
                                        oComando.Parameters.AddWithValue("@IDEMVA", drFisica("COD_MVA"))
                                        oComando.Parameters.AddWithValue("@CODPIS", drFisica("COD_PIS"))
                                        oComando.Parameters.AddWithValue("@CODCOFINS", drFisica("COD_COFINS"))
                                        oUtil.RetornParametros(oComando)
                                        ' The insert's result is not checked, so the report still
                                        ' says "Dados Fiscais: Sim" when some inserts fail.
                                        _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True)
                                    Next
                                Else
                                    sProdutoRemoto = sProdutoRemoto & " Dados Fiscais: Não "
                                End If
                            Else
                                ' Space(47) keeps the columns aligned: " Classificação: Sim " is
                                ' 20 characters and " Trocou Classificacao: Não " is 27, so 47 is
                                ' the width that other rows have before "Dados Fiscais".
                                sProdutoRemoto = sProdutoRemoto & Space(47) & " Dados Fiscais: Não "
                            End If
                            sbProduto.AppendLine(sProdutoRemoto)
                        Next

                        ' Every loop path appends a line, so the report is written whenever at
                        ' least one local product was selected.
                        If sbProduto.ToString <> String.Empty Then
                            ' Deleting first matters because FileMode.OpenOrCreate does not
                            ' truncate; a shorter report written over an older, longer file would
                            ' leave the old tail in place.
                            If IO.File.Exists(CurDir() & "\BaseFiscal.txt") Then
                                IO.File.Delete(CurDir() & "\BaseFiscal.txt")
                            End If

                            ' The file is placed in the process's working directory at the time of
                            ' writing, as returned by CurDir().
                            sbProduto.AppendLine("Iniciou: " & sHoraInicio & " e Terminou: " & _oData.DToCT(Date.Now))
                            oStreamEstoque = New IO.StreamWriter(New IO.FileStream(CurDir() & "\BaseFiscal.txt", IO.FileMode.OpenOrCreate), System.Text.Encoding.Default)
                            oStreamEstoque.WriteLine(sbProduto.ToString)
                            oStreamEstoque.Close()
                        End If
                    End If
                End If
            Else
                ' A False result with bConfig True gets no message here; a connection error throws
                ' from ConectarRemoto and reaches the Catch below instead.
                If Not bConfig Then
                MessageBox.Show("Não Existe Configuração Para Base Fiscal.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            ' Only the message text is kept, prefixed with the routine name, so callers see
            ' "BaseRemota - " followed by the inner message.
            Throw New Exception("BaseRemota - " & vbNewLine & ex.Message)
        Finally
            ' Checked because the connection is never opened when the configuration fields are
            ' missing.
            If oConexaoRemota.State <> ConnectionState.Closed Then
                oConexaoRemota.Close()
            End If
            ' Closes the writer if an exception interrupted the write; calling Close again on an
            ' already closed StreamWriter has no effect.
            If Not oStreamEstoque Is Nothing Then oStreamEstoque.Close()
            Auxiliar.FechaShow(_oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Returns an XML declaration, an opening &lt;EnvioDados&gt; and a complete &lt;Cabecalho&gt;;
    ''' &lt;EnvioDados&gt; is not closed in this string. The CNPJ is inserted untrimmed and the UF
    ''' trimmed.
    ''' </summary>
    Private Shared Function CabecalhoXml(sCodRegime As String) As String
        Dim sTipo As String = New String("")
        Try
            ' The integer converts implicitly to the string "2", which is the value handed to
            ' VarIni for section Fiscal, key Tipo, in Online.ini.
            sTipo = 2
            Publicas.objINI.VarIni("Fiscal", "Tipo", sTipo, CurDir() & "\Online.ini", "RW")
            ' Whatever sTipo holds after the VarIni call is what goes into tpConsulta.
            CabecalhoXml = "<?xml version=""1.0"" standalone=""yes""?>" & vbNewLine & _
                           "<EnvioDados>" & vbNewLine & _
                           "<Cabecalho>" & vbNewLine & _
                           "<CNPJ>" & Publicas.drEmpresa("NRO_CNPJ") & "</CNPJ>" & vbNewLine & _
                           "<UF>" & Publicas.drEmpresa("UF").ToString.Trim & "</UF>" & vbNewLine & _
                           "<CRT>" & sCodRegime & "</CRT>" & vbNewLine & _
                           "<tpConsulta>" & sTipo & "</tpConsulta>" & vbNewLine & _
                           "<versao>2.0</versao>" & vbNewLine & _
                           "</Cabecalho>"


        Catch ex As Exception
            Throw New Exception("Erro CabecalhoXml - " & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds the statement text from LandeZaOn.CadastraCFOP with the given values and runs it on
    ''' the caller's command, leaving any parameters already on it untouched. Returns the executor's
    ''' flag, and exceptions are rewrapped with the method name.
    ''' </summary>
    Private Shared Function CadastraCFOP(ByVal sCFOP As String, ByVal sFlgCFop As String, ByVal sFlgOperacao As String, ByRef oComando As Conexao.GenericCommand) As Boolean
        Try
            oComando.CommandText = LandeZaOn.CadastraCFOP(sCFOP, sFlgCFop, sFlgOperacao)
            Return _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True)
        Catch ex As Exception
            Throw New Exception("Erro CadastraCFOP -" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same shape as CadastraCFOP, for COFINS: the statement comes from LandeZaOn.CadastraCofins,
    ''' existing parameters stay on the shared command, and the executor's flag is returned.
    ''' </summary>
    Private Shared Function CadastraCofins(ByVal sCodCofins As String, ByVal sFlgCofins As String, ByVal dPer As Decimal, ByRef oComando As Conexao.GenericCommand) As Boolean
        Try
            oComando.CommandText = LandeZaOn.CadastraCofins(sCodCofins, sFlgCofins, dPer)
            Return _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True)
        Catch ex As Exception
            Throw New Exception("CadastraCofins -" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Unlike the PIS and COFINS helpers, this uses named parameters and clears the collection
    ''' first, so exactly these five parameters remain on the shared command for whatever runs next.
    ''' </summary>
    Private Shared Function CadastraMva(ByVal sCodMva As String, ByVal sDscMva As String, ByVal dPerEst As Decimal, ByVal dPerInt As Decimal, ByVal sCodLoja As String, ByRef oComando As Conexao.GenericCommand) As Boolean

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
            Return _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True)
        Catch ex As Exception
            Throw New Exception("CadastraMva -" & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' PIS counterpart of CadastraCofins: the text is rebuilt on each call and the executor's flag
    ''' is returned.
    ''' </summary>
    Private Shared Function CadastraPis(ByVal sCodPis As String, ByVal sFlgPis As String, ByVal dPer As Decimal, ByRef oComando As Conexao.GenericCommand) As Boolean

        Try
            oComando.CommandText = LandeZaOn.CadastraPis(sCodPis, sFlgPis, dPer)
            Return _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True)
        Catch ex As Exception
            Throw New Exception("CadastraPis -" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Always assigns a new SqlConnection to the ByRef argument, discarding the caller's earlier
    ''' instance. Returns False without any network call when IP, user, database or password in
    ''' drEmpresa is null or empty; otherwise it opens the connection, and errors from Open are
    ''' rewrapped with the method name.
    ''' </summary>
    Private Shared Function ConectarRemoto(ByRef oConexao As SqlClient.SqlConnection, ByRef bConfig As Boolean) As Boolean
        Try
            ConectarRemoto = False
            oConexao = New SqlClient.SqlConnection

            ' The DBNull checks come first and AndAlso short-circuits, so the empty-string
            ' comparisons only ever see non-null values.
            If Publicas.drEmpresa("NRO_IP") IsNot DBNull.Value AndAlso Publicas.drEmpresa("DSC_USUARIO") IsNot DBNull.Value AndAlso Publicas.drEmpresa("DSC_BANCO") IsNot DBNull.Value AndAlso Publicas.drEmpresa("PWD_BANCO") IsNot DBNull.Value AndAlso Publicas.drEmpresa("NRO_IP") <> String.Empty AndAlso Publicas.drEmpresa("DSC_USUARIO") <> String.Empty AndAlso Publicas.drEmpresa("DSC_BANCO") <> String.Empty AndAlso Publicas.drEmpresa("PWD_BANCO") <> String.Empty Then
                bConfig = True
                oConexao.ConnectionString = "Data Source=" & Publicas.drEmpresa("NRO_IP") & "; " & _
                                            "Initial Catalog=" & Publicas.drEmpresa("DSC_BANCO") & "; " & _
                                            "User Id=" & Publicas.drEmpresa("DSC_USUARIO") & "; " & _
                                            "Password=" & Publicas.drEmpresa("PWD_BANCO") & ";"
                oConexao.Open()
                ' After a synchronous Open the state is Open, so this is True whenever Open
                ' returned without throwing.
                ConectarRemoto = oConexao.State <> ConnectionState.Connecting
            Else
                bConfig = False
            End If
        Catch ex As Exception
            Throw New Exception("ConectarRemoto - " & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Writes request and response to Calrelia\Debug&lt;product&gt;.xml only when sDebug is "S" in
    ''' any case; the folder is created if missing. Errors are shown, not rethrown.
    ''' </summary>
    Private Shared Sub DebugCalrelia(wTela As IWin32Window, sDebug As String, sbProduto As System.Text.StringBuilder, sbRetorno As System.Text.StringBuilder, sProd As String)
        Dim oStreamEstoque As System.IO.StreamWriter = Nothing
        Dim sDirEstoque As String = New String("")
        Try
            If sDebug.ToUpper = "S" Then
                If sbProduto.ToString <> String.Empty Then
                    ' The product text becomes part of the file name; for example, sProd "123"
                    ' gives Calrelia\Debug123.xml under the current directory.
                    sDirEstoque = CurDir() & "\Calrelia\Debug" & sProd & ".xml"
                    ' Se o sub-diretório não existir, cria ele
                    If Not IO.Directory.Exists(IO.Path.GetDirectoryName(sDirEstoque)) Then
                        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sDirEstoque))
                    End If
                    ' Se o arquivo já existir deleta.
                    If System.IO.File.Exists(sDirEstoque) Then
                        ' For the same reason as BaseFiscal.txt: OpenOrCreate keeps old bytes past
                        ' the new end, so the old file is removed first.
                        IO.File.Delete(sDirEstoque)
                    End If
                    oStreamEstoque = New System.IO.StreamWriter(New System.IO.FileStream(sDirEstoque, System.IO.FileMode.OpenOrCreate), System.Text.Encoding.Default)
                    ' Writes the request text, two blank lines, a separator, two blank lines, then
                    ' the response text.
                    oStreamEstoque.WriteLine(sbProduto.ToString)
                    oStreamEstoque.WriteLine("")
                    oStreamEstoque.WriteLine("")
                    oStreamEstoque.WriteLine("*********************************Retorno*********************************")
                    oStreamEstoque.WriteLine("")
                    oStreamEstoque.WriteLine("")
                    oStreamEstoque.WriteLine(sbRetorno.ToString)
                    oStreamEstoque.Close()
                Else
                    ' Only reached when debugging is on; an empty request writes no file and shows
                    ' a warning instead.
                    MessageBox.Show(wTela, "Arquivo XML Vazio", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(wTela, ex.Message, "Erro DebugCalrelia", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Closes the writer when an exception stopped the write before the Close above.
            If Not oStreamEstoque Is Nothing Then oStreamEstoque.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Returns False without deleting when VerDadosInicial fails or no store code is configured,
    ''' because Exit Function leaves the Boolean at its default. Otherwise it records an occurrence,
    ''' runs the delete for the store, and returns the executor's flag.
    ''' </summary>
    Public Shared Function DeletaProdutoRemoto(ByVal wTela As IWin32Window) As Boolean
        Dim oClasseServer As Conexao.Util.Server
        Dim oComando As New Conexao.GenericCommand
        Try
            Auxiliar.FechaShow(_oMsg)
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Verificando Configurações"
            _oMsg.Show(wTela)
            _oMsg.Refresh()

            ' oComando.Connection is handed to VerDadosInicial, and the delete below runs on
            ' oComando; the empty store code is checked only after this call succeeds.
            If Not ProPublicas.VerDadosInicial(wTela, oClasseServer, oComando.Connection, False, False, ProPublicas.sCodLoja, False, False, False, Auxiliar.TipoConexao.Normal, False) Then
                MessageBox.Show(wTela, "Não Foi Possível Conectar ao Banco de Dados.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function
            ElseIf ProPublicas.sCodLoja = String.Empty Then
                MessageBox.Show(wTela, "Por Favor Configure o Contrato da Loja.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function
            End If

            _oMsg.lblMSG.Text = "Limpando Tabela!"
            ' The occurrence is written before the delete, so the entry exists even when the
            ' delete then fails; the billing date is converted with DToS.
            Conexao.Util.Registra_Ocor("Limpando Tabela Produto Fiscal Remoto!", _oData.DToS(Publicas.drEmpresa("DTA_FATURAMENTO")), ProPublicas.sCodLoja, "9", ProPublicas.sCodLoja, ProPublicas.sUser, Nothing)
            oComando.CommandText = LandeZaOn.DeleteProdutoRemoto(ProPublicas.sCodLoja)
            Return _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True)
        Catch ex As Exception
            Throw New Exception("DeletaProdutoRemoto" & vbNewLine & ex.Message)
        Finally
            ' Runs on every exit, including the early returns and exceptions, so the progress form
            ' is closed by the time the call ends.
            Auxiliar.FechaShow(_oMsg)
        End Try
    End Function


End Class
