' Looks up fiscal data for the product being registered on the form and saves it through the
' form's shared `_oComando` and `_oAdo`, then fills the classification, unit, description and
' technical fields. The company row `drEmpresa` selects the source. Flag "B" reads a remote SQL
' database: it checks the CNPJ, reads the product, then inserts one fiscal operation per tax row.
' Flag "I" has `ClassFiscal.CalreliaXml` fill a `Calrelia` object, maps its PIS/COFINS codes to
' rates by tax regime and runs one insert. The rest of the file colours fields on focus and
' validates the product code, either as a new code or as a change handled by `AlteraCodigo`.
Imports Conexao.ADOSeven
Imports System.Data.OleDb
Imports Almevik.StringConexao
Imports Conexao.Str
Imports Auxiliares
Imports Conexao
Imports Almevik
Imports Almevik.ProPublicas
Imports System.Data.SqlClient
Imports Sel001.Sel001


Partial Public Class FormPro001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when the lookup finished or there was nothing to fetch. It returns False when
    ''' the CNPJ is missing, the regime is null, the connection fails with `bConectado` False, or
    ''' the Calrelia call fails. Some False cases show no message, such as a failed Calrelia call
    ''' with an empty `sXml`. Callers must treat False as "stop", not as "product not found".
    ''' </summary>
    Private Function PesquisaRemota(ByVal sPesquisa As String) As Boolean
        Dim bConectado As Boolean = False
        Dim oCon As New SqlClient.SqlConnection
        Dim oComand As New GenericCommand
        Dim dt As New DataTable
        Dim dtLoja As New DataTable
        Dim ds As New DataSet
        Dim oCalrelia As New ProPublicas.Calrelia
        Dim oProduto As New Calrelia.ConsultaProdutosSoapClient
        Dim oUtil As New Util
        Dim drDados As DataRow = Nothing
        Dim sXml As New String(String.Empty)
        Dim sDados As New String(String.Empty)

        Try

            ' Set first so that each `Exit Function` and each branch that never sets the result
            ' returns False.
            PesquisaRemota = False
            ' Closes any alert still open from an earlier call, so only one "communicating" window
            ' exists at a time.
            Auxiliar.FechaShow(_oMsg)
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Comunicando Dados Fiscais !"
            _oMsg.Show(Me)
            ' Forces the label to paint now, because the remote calls that follow block the UI
            ' thread.
            _oMsg.lblMSG.Refresh()

            ' "B" takes the database path and "I" takes the Calrelia path. Any other flag returns
            ' True without a lookup.
            If drEmpresa("FLG_FISCAL").ToString = "B" Then

                ' When this fails, `bConectado` picks the outcome below. False shows the
                ' connection error and returns False; True returns True and lets the caller
                ' continue.
                If ConectarRemoto(oCon, bConectado) Then

                    oComand.CommandText = CommandProduto.RemotoLoja()
                    oComand.Connection = oCon
                    oComand.Parameters.Clear()
                    ' This parameter is never cleared from `oComand`, so it stays bound when the
                    ' product and regime queries reuse the command.
                    oComand.Parameters.AddWithValue("@NROCNPJ", drEmpresa("NRO_CNPJ").ToString.Trim)
                    ' A failed read is treated the same as an unknown CNPJ. `Exit Function` still
                    ' runs `Finally`, which closes the connection and the alert.
                    If Not _oAdo.GenericReadSql(dtLoja, oComand, "Produto", Nothing, True) OrElse dtLoja.Rows.Count = 0 Then
                        Auxiliar.FechaShow(_oMsg)
                        MessageBox.Show(Me, "CNPJ Não Cadastrado na Base Fiscal.", _
                                             "Atenção", _
                                             MessageBoxButtons.OK, _
                                             MessageBoxIcon.Question)
                        Exit Function
                    End If

                    ' Product code is trimmed and searched with the same "B" flag. If no row is
                    ' found, the method returns True and the caller carries on without remote
                    ' data.
                    oComand.CommandText = CommandProduto.PesquisaRemota(Trim(CodigoTextBox.Text), "B")
                    If _oAdo.GenericReadSql(dt, oComand, "Produto", Nothing, True) AndAlso dt.Rows.Count > 0 Then

                        ' An empty remote classification becomes the eight-zero string, so
                        ' `VerificaClassificacao` always receives a value.
                        If dt.Rows(0)("DSC_CLASSIFICACAO").ToString = String.Empty Then
                            ClassificacaoTextBox.Text = "00000000"
                        Else
                            ClassificacaoTextBox.Text = dt.Rows(0)("DSC_CLASSIFICACAO").ToString
                        End If

                        ' Runs after the text is set, so it checks the remote classification
                        ' rather than what the user typed.
                        VerificaClassificacao(True)

                        UnidadeComboBox.Text = "UNIDADE"

                        ' Description and technical text are filled only when blank, so user input
                        ' is never overwritten. The remote text is upper-cased, passed through
                        ' `PadL` with widths 30 and 50, and then trimmed.
                        If DescricaoTextBox.Text.Trim = String.Empty Then
                            DescricaoTextBox.Text = objSTR.PadL(dt.Rows(0)("DSC_PRODUTO").ToString.ToUpper, 30, " "c).Trim
                        End If

                        If TecnicaTextBox.Text.Trim = String.Empty Then
                            TecnicaTextBox.Text = objSTR.PadL(dt.Rows(0)("DSC_TECNICO").ToString.ToUpper, 50, " "c).Trim
                        End If

                        ' Without a regime no tax rows can be selected. The method then warns and
                        ' returns False, but the description fields above are already filled.
                        If drEmpresa("COD_REGIME") IsNot DBNull.Value Then

                            oComand.CommandText = CommandProduto.PesquisaDadosRemoto( _
                                                    Trim(CodigoTextBox.Text), _
                                                    drEmpresa("UF").ToString, drEmpresa("COD_REGIME").ToString)

                            ' A fresh table, so the CNPJ rows read earlier into `dtLoja` don't mix
                            ' with the tax rows.
                            dtLoja = New DataTable

                            ' A query that returns no rows still counts as success (True), because
                            ' nothing needs inserting.
                            If _oAdo.GenericReadSql(dtLoja, oComand, "", Nothing, True) AndAlso dtLoja.Rows.Count > 0 Then

                                ' Each tax row first registers its optional MVA, PIS and COFINS
                                ' entries, only when the code is non-empty, then runs one
                                ' operation insert. These calls use `_oComando` before it is reset
                                ' below, so their order matters.
                                For Each drLoja As DataRow In dtLoja.Rows

                                    If drLoja("COD_MVA").ToString <> String.Empty Then
                                        CadastraMva(drLoja("COD_MVA").ToString, _
                                                    drLoja("DSC_MVA").ToString, _
                                                    drLoja("PER_ESTADUAL"), _
                                                    drLoja("PER_INTER_ESTADUAL"), _
                                                    sCodLoja, _oComando)
                                    End If

                                    If drLoja("COD_PIS").ToString <> String.Empty Then
                                        CadastraPis(drLoja("COD_PIS").ToString, drLoja("FLG_PIS").ToString, _
                                                    drLoja("PER_PIS"), _oComando)
                                    End If

                                    If drLoja("COD_COFINS").ToString <> String.Empty Then
                                        CadastraCofins(drLoja("COD_COFINS").ToString, drLoja("FLG_COFINS").ToString, _
                                                       drLoja("PER_COFINS").ToString, _oComando)
                                    End If

                                    ' Operation insert and classification update are joined with a
                                    ' newline into one batch that runs as a single command.
                                    _oComando.CommandText = InserirOperacaoFisca(False) _
                                        & vbNewLine & CommandProduto.AtuClasFis()

                                    ' Cleared because the `Cadastra*` calls and the previous loop
                                    ' pass leave their parameters on the shared `_oComando`.
                                    _oComando.Parameters.Clear()
                                    _oComando.Parameters.AddWithValue("@CODCLASSIFICACAO", _drClasfis("COD_CLASSIFICACAO"))
                                    _oComando.Parameters.AddWithValue("@CODTRIBUTACAO", drLoja("COD_TRIBUTACAO"))
                                    _oComando.Parameters.AddWithValue("@PERTRIBUTACAO", drLoja("PER_TRIBUTACAO"))
                                    _oComando.Parameters.AddWithValue("@CODSITUACAO", drLoja("COD_SITUACAO"))
                                    ' On this path the situation and both reduction percentages
                                    ' are always zero; only the tax code and rate come from the
                                    ' remote row.
                                    _oComando.Parameters.AddWithValue("@PERSITUACAO", 0)
                                    _oComando.Parameters.AddWithValue("@PERREDUCAO", 0)
                                    _oComando.Parameters.AddWithValue("@PERREDUCAOST", 0)


                                    ' FLG_OPERACAO "S" becomes a sale ("V", CFOP 5102). Every
                                    ' other value becomes a purchase ("B", CFOP 2102). The
                                    ' "previous" fields mirror the new ones, and this path always
                                    ' sets FLAGPRINCIPAL to "N".
                                    If drLoja("FLG_OPERACAO").ToString = "S" Then
                                        _oComando.Parameters.AddWithValue("@FLAGTIPOOPERACAO", "V")
                                        _oComando.Parameters.AddWithValue("@DSCOPERACAO", "VENDA FISCAL")
                                        _oComando.Parameters.AddWithValue("@IDECFOP", GetCodTab("5102", "CFOP", DBNull.Value, Nothing))
                                        _oComando.Parameters.AddWithValue("@IDECFOPANT", GetCodTab("5102", "CFOP", DBNull.Value, Nothing))
                                        _oComando.Parameters.AddWithValue("@FLAGTIPOOPERACAOANT", "V")
                                        _oComando.Parameters.AddWithValue("@FLAGPRINCIPAL", "N")
                                    Else
                                        _oComando.Parameters.AddWithValue("@FLAGTIPOOPERACAO", "B")
                                        _oComando.Parameters.AddWithValue("@DSCOPERACAO", "COMPRA FISCAL")
                                        _oComando.Parameters.AddWithValue("@IDECFOP", GetCodTab("2102", "CFOP", DBNull.Value, Nothing))
                                        _oComando.Parameters.AddWithValue("@IDECFOPANT", GetCodTab("2102", "CFOP", DBNull.Value, Nothing))
                                        _oComando.Parameters.AddWithValue("@FLAGTIPOOPERACAOANT", "B")
                                        _oComando.Parameters.AddWithValue("@FLAGPRINCIPAL", "N")
                                    End If

                                    _oComando.Parameters.AddWithValue("@FLAGOPERACAO", drLoja("FLG_OPERACAO"))
                                    _oComando.Parameters.AddWithValue("@CODORIGEM", drLoja("COD_ORIGEM"))
                                    _oComando.Parameters.AddWithValue("@FLAGCGCPF", "N")
                                    _oComando.Parameters.AddWithValue("@VLRIPI", drLoja("VLR_IPI"))
                                    _oComando.Parameters.AddWithValue("@FLAGDEFAULT", "S")
                                    _oComando.Parameters.AddWithValue("@FLAGESTADO", "D")
                                    _oComando.Parameters.AddWithValue("@FLGPIS", drLoja("FLG_PIS"))
                                    _oComando.Parameters.AddWithValue("@FLGCOFINS", drLoja("FLG_COFINS"))
                                    _oComando.Parameters.AddWithValue("@CODLOJA", sCodLoja)
                                    ' The company billing date is stored as the operation's
                                    ' last-change date.
                                    _oComando.Parameters.AddWithValue("@DTAULTALTERACAO", drEmpresa("DTA_FATURAMENTO"))
                                    _oComando.Parameters.AddWithValue("@FLAGCGCPFANT", "N")
                                    _oComando.Parameters.AddWithValue("@FLAGESTADOANT", "D")
                                    _oComando.Parameters.AddWithValue("@FLAGOPERACAOANT", drLoja("FLG_OPERACAO"))
                                    _oComando.Parameters.AddWithValue("@IDEMVA", drLoja("COD_MVA"))
                                    _oComando.Parameters.AddWithValue("@CODPIS", drLoja("COD_PIS"))
                                    _oComando.Parameters.AddWithValue("@CODCOFINS", drLoja("COD_COFINS"))

                                    ' Runs once per tax row, so a regime with two rows, one "S"
                                    ' and one other, produces one sale and one purchase operation.
                                    _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)

                                Next

                                PesquisaRemota = True

                            Else

                                PesquisaRemota = True

                            End If

                        Else

                            Auxiliar.FechaShow(_oMsg)
                            MessageBox.Show(Me, "Regime da Loja Não Cadstrada!", _
                                                "Atenção", _
                                                 MessageBoxButtons.OK, _
                                                 MessageBoxIcon.Information)

                        End If

                    Else

                        PesquisaRemota = True

                    End If

                Else

                    ' `bConectado` True with a failed `ConectarRemoto` is treated as nothing to
                    ' fetch, so the method returns True.
                    If Not bConectado Then

                        Auxiliar.FechaShow(_oMsg)
                        MessageBox.Show(Me, "Não Foi Possível Conectar a Base Fiscal!", _
                                            "Atenção", _
                                             MessageBoxButtons.OK, _
                                             MessageBoxIcon.Information)

                    Else

                        PesquisaRemota = True

                    End If

                End If

            ElseIf drEmpresa("FLG_FISCAL").ToString = "I" Then

                ' `CalreliaXml` fills `oCalrelia` and may put an error text in `sXml`. A failure
                ' with a non-empty `sXml` shows that text and returns False; a failure with an
                ' empty `sXml` returns False silently.
                If ClassFiscal.CalreliaXml(CodigoTextBox.Text, DescricaoTextBox.Text, oCalrelia, sXml, Me) Then

                    ' Without an NCM nothing is written and the method returns True.
                    If Not oCalrelia.sNcm Is Nothing AndAlso oCalrelia.sNcm.Trim <> String.Empty Then

                        ' Fills `drDados` with the local classification row used below for the
                        ' `@CODCLASSIFICACAO` parameter and the classification text box.
                        VerificaClasfis(oCalrelia.sNcm.Trim, drDados)

                        If Not oCalrelia.sPisSaida Is Nothing AndAlso _
                                oCalrelia.sPisSaida <> String.Empty Then

                            '================> Regime Tributario do Calrelia é diferente da nossa 26/08/2013
                            If drEmpresa("COD_REGIME").ToString.Trim = 1 AndAlso _
                                objAUX.TestNumero(oCalrelia.sPisSaida) AndAlso _
                                    Convert.ToInt32(oCalrelia.sPisSaida) = 1 Then

                                ' For regime 1, an outbound PIS code of 1 is replaced by "49" for
                                ' both PIS and COFINS. The COFINS check below then fails, so such
                                ' a product keeps 0 and 0 rates.
                                oCalrelia.sPisSaida = "49"

                                oCalrelia.sCofinsSaida = "49"

                            End If

                            ' Rates are reset before each mapping, so any code other than COFINS 1
                            ' ends with 0 and 0.
                            oCalrelia.dPerPis = 0

                            oCalrelia.dPerCofins = 0

                            ' With outbound COFINS code 1, regime 2 gives PIS 0.65 / COFINS 3 and
                            ' regime 3 gives 1.65 / 7.6. Any other regime keeps 0 and 0. The whole
                            ' mapping runs only when an outbound PIS code exists.
                            If objAUX.TestNumeroInt(oCalrelia.sCofinsSaida) AndAlso Convert.ToInt32(oCalrelia.sCofinsSaida) = 1 Then

                                If drEmpresa("COD_REGIME").ToString.Trim = 2 Then

                                    oCalrelia.dPerPis = 0.65D

                                    oCalrelia.dPerCofins = 3

                                ElseIf drEmpresa("COD_REGIME").ToString.Trim = 3 Then

                                    oCalrelia.dPerPis = 1.65D

                                    oCalrelia.dPerCofins = 7.6D

                                End If

                            End If

                        End If

                        If Not oCalrelia.sPisEntrada Is Nothing AndAlso oCalrelia.sPisEntrada <> String.Empty Then

                            ' Entry code 50 gets the same rates as outbound: 0.65/3 for regime 2,
                            ' 1.65/7.6 for regime 3. With code 50 and any other regime, the entry
                            ' rates keep whatever oCalrelia already held. Any other code zeroes
                            ' them.
                            If objAUX.TestNumero(oCalrelia.sPisEntrada) AndAlso Convert.ToInt32(oCalrelia.sPisEntrada) = 50 Then

                                If drEmpresa("COD_REGIME").ToString.Trim = 2 Then
                                    oCalrelia.dEntPis = 0.65D
                                    oCalrelia.dEntCofins = 3
                                ElseIf drEmpresa("COD_REGIME").ToString.Trim = 3 Then
                                    oCalrelia.dEntPis = 1.65D
                                    oCalrelia.dEntCofins = 7.6D
                                End If

                            Else

                                oCalrelia.dEntPis = 0

                                oCalrelia.dEntCofins = 0

                            End If

                        End If

                        ' Builds the full parameter set for the product insert and the operation
                        ' batch assigned below.
                        _oComando.Parameters.Clear()

                        _oComando.Parameters.AddWithValue("@CODCLASSIFICACAO", drDados("COD_CLASSIFICACAO"))

                        _oComando.Parameters.AddWithValue("@CODTRIBUTACAO", oCalrelia.sIcms)

                        ' `Val` reads the leading number with a period as decimal point, so
                        ' "18.00" gives 18 and an empty or non-numeric string gives 0.
                        _oComando.Parameters.AddWithValue("@PERTRIBUTACAO", Val(oCalrelia.spIcms))

                        _oComando.Parameters.AddWithValue("@CODSITUACAO", oCalrelia.sCST)

                        _oComando.Parameters.AddWithValue("@FLAGTIPOOPERACAO", "V")
                        _oComando.Parameters.AddWithValue("@DSCOPERACAO", "VENDA FISCAL")

                        ' ICMS code "F" selects CFOP 5405; any other code selects 5102. The same
                        ' choice is repeated further down for `@CODCFOP`, which gets the raw code
                        ' rather than the `GetCodTab` value.
                        If oCalrelia.sIcms = "F" Then

                            _oComando.Parameters.AddWithValue("@IDECFOP", GetCodTab("5405", "CFOP", DBNull.Value, Nothing))
                            _oComando.Parameters.AddWithValue("@IDECFOPANT", GetCodTab("5405", "CFOP", DBNull.Value, Nothing))

                        Else

                            _oComando.Parameters.AddWithValue("@IDECFOP", GetCodTab("5102", "CFOP", DBNull.Value, Nothing))
                            _oComando.Parameters.AddWithValue("@IDECFOPANT", GetCodTab("5102", "CFOP", DBNull.Value, Nothing))


                        End If

                        _oComando.Parameters.AddWithValue("@FLAGTIPOOPERACAOANT", "V")
                        ' Unlike the database path, this single Calrelia operation is saved as a
                        ' principal sale.
                        _oComando.Parameters.AddWithValue("@FLAGPRINCIPAL", "S")

                        _oComando.Parameters.AddWithValue("@FLAGOPERACAO", "S")
                        _oComando.Parameters.AddWithValue("@FLGOPERACAO", "S")
                        _oComando.Parameters.AddWithValue("@FLGPIS", "S")
                        _oComando.Parameters.AddWithValue("@FLGCOFINS", "S")
                        _oComando.Parameters.AddWithValue("@FLAGOPERACAOANT", "S")

                        _oComando.Parameters.AddWithValue("@CODORIGEM", "0")
                        _oComando.Parameters.AddWithValue("@FLAGCGCPF", "N")
                        _oComando.Parameters.AddWithValue("@VLRIPI", Val(oCalrelia.spIPI))

                        _oComando.Parameters.AddWithValue("@FLAGDEFAULT", "S")
                        _oComando.Parameters.AddWithValue("@FLAGESTADO", "D")

                        _oComando.Parameters.AddWithValue("@CODLOJA", sCodLoja)
                        _oComando.Parameters.AddWithValue("@DTAULTALTERACAO", drEmpresa("DTA_FATURAMENTO"))
                        _oComando.Parameters.AddWithValue("@FLAGCGCPFANT", "N")
                        _oComando.Parameters.AddWithValue("@FLAGESTADOANT", "D")

                        ' No MVA record is linked here; the MVA rate goes in as `@PERMVA` instead.
                        _oComando.Parameters.AddWithValue("@IDEMVA", DBNull.Value)

                        _oComando.Parameters.AddWithValue("@CODPIS", oCalrelia.sPisSaida)

                        _oComando.Parameters.AddWithValue("@CODCOFINS", oCalrelia.sCofinsSaida)

                        ' The reduction percent goes into `@PERSITUACAO`, through `Val`, so an
                        ' empty value becomes 0.
                        _oComando.Parameters.AddWithValue("@PERSITUACAO", Val(oCalrelia.spReducao))

                        _oComando.Parameters.AddWithValue("@CODPRODUTO", CodigoTextBox.Text.Trim)

                        If oCalrelia.sIcms = "F" Then
                            _oComando.Parameters.AddWithValue("@CODCFOP", "5405")
                        Else
                            _oComando.Parameters.AddWithValue("@CODCFOP", "5102")
                        End If

                        _oComando.Parameters.AddWithValue("@PERCOFINS", oCalrelia.dPerCofins)
                        _oComando.Parameters.AddWithValue("@PERPIS", oCalrelia.dPerPis)
                        _oComando.Parameters.AddWithValue("@PERMVA", Val(oCalrelia.spMVAST))
                        _oComando.Parameters.AddWithValue("@DSCCLASSIFICACAO", oCalrelia.sNcm.ToString.Trim)
                        _oComando.Parameters.AddWithValue("@FLGFISCAL", drEmpresa("FLG_FISCAL").ToString.Trim)
                        _oComando.Parameters.AddWithValue("@FLGSTATUSREMOTO", "S")
                        _oComando.Parameters.AddWithValue("@PERDESONERADO", oCalrelia.dPerDesonerado)

                        ' Inserts the product and its operation data in one batch, so every
                        ' parameter above must be set before this runs.
                        _oComando.CommandText = CommandProduto.InsertProdutoRemoto() _
                            & vbNewLine & CommandProduto.Dados_operacao(String.Empty)

                        _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)

                        ' Shows the description from the local classification row, not the raw NCM
                        ' returned by Calrelia.
                        ClassificacaoTextBox.Text = drDados("DSC_CLASSIFICACAO").ToString

                        VerificaClassificacao(True)

                        UnidadeComboBox.Text = "UNIDADE"

                        ' Fills blank fields from the Calrelia description. Unlike the "B" path,
                        ' the emptiness test does not trim and the text is not upper-cased.
                        If oCalrelia.sDescricao IsNot Nothing Then
                            If DescricaoTextBox.Text = String.Empty Then
                                DescricaoTextBox.Text = objSTR.PadL(oCalrelia.sDescricao, 30, " "c).Trim
                            End If

                            If TecnicaTextBox.Text = String.Empty Then
                                TecnicaTextBox.Text = objSTR.PadL(oCalrelia.sDescricao, 50, " "c).Trim
                            End If

                        End If

                        PesquisaRemota = True

                    Else

                        ' Missing NCM means there is nothing to save, not an error.
                        PesquisaRemota = True 'Continua!!!

                    End If

                ElseIf sXml <> String.Empty Then
                    Auxiliar.FechaShow(_oMsg)
                    MessageBox.Show(Me, sXml, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Exit Function

                End If

            Else
                ' Companies with any other fiscal flag skip the lookup and may continue.
                PesquisaRemota = True
            End If

        Catch ex As Exception

            ' Only the message is carried over, prefixed with the method name, so the caller gets
            ' a plain `Exception` without the original type or stack trace.
            Throw New Exception("PesquisaRemota - " & vbNewLine & ex.Message)

        Finally

            ' `ConnectionState` is converted to Boolean: Closed (0) is False and Open (1) is True.
            ' A connection that was never opened, such as on the "I" path, is therefore left
            ' alone.
            If oCon.State Then oCon.Close()

            ' Runs on every exit, including exceptions and early `Exit Function`, so the alert
            ' never stays open.
            Auxiliar.FechaShow(_oMsg)

        End Try

    End Function

    ''' <summary>
    ''' One handler for every input field. `sender` is late-bound, so any control whose type lacks
    ''' `BackColor` or `SelectAll` throws, and the error is shown in a message box instead of
    ''' escaping.
    ''' </summary>
    Private Sub Campos_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles ComplTextBox.GotFocus, EstoqueTextBox.GotFocus, MinimoTextBox.GotFocus, _
    DcalculadaTextBox.GotFocus, DinformadaTextBox.GotFocus, FabricanteTextBox.GotFocus, TecnicaTextBox.GotFocus, _
    MaximoTextBox.GotFocus, ValorDescontoTextBox.GotFocus, DescontoTextBox.GotFocus, PrecoVendaTextBox.GotFocus, _
    MargemTextBox.GotFocus, EmbalagemTextBox.GotFocus, PrecocompraTextBox.GotFocus, DescricaoTextBox.GotFocus, _
    CodigoTextBox.GotFocus, ClassificacaoTextBox.GotFocus, IpiTextBox.GotFocus, TributacaoTextBox.GotFocus, _
    SituacaoTextBox.GotFocus, PerCofinsTextBox.GotFocus, PerPisTextBox.GotFocus, PisTextBox.GotFocus, _
    CofinsTextBox.GotFocus, SitTextBox.GotFocus, MvaTextBox.GotFocus, TribTextBox.GotFocus, CfopTextBox.GotFocus, _
    OrigemTextBox.GotFocus, InterTextBox.GotFocus, EstadualTextBox.GotFocus, ObservacaoTextBox.GotFocus, _
    LarguraTextBox.GotFocus, AlturaTextBox.GotFocus, ComprimentoTextBox.GotFocus, ValidoTEditData.GotFocus

        Try

            ' Highlights the focused field; `Campos_Validating` restores white when focus leaves.
            sender.BackColor = Color.CornflowerBlue

            ' Selecting all the text lets typing replace the old value.
            sender.SelectAll()

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro Campos_GotFocus", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' ComprimentoTextBox is hooked on its `Validated` event and every other control on
    ''' `Validating`. For CodigoTextBox this handler runs alongside `CodigoTextBox_Validating`.
    ''' </summary>
    Private Sub Campos_Validating(ByVal sender As Object, ByVal e As System.EventArgs) _
       Handles ComplTextBox.Validating, EstoqueTextBox.Validating, MinimoTextBox.Validating, _
      DcalculadaTextBox.Validating, DinformadaTextBox.Validating, FabricanteTextBox.Validating, TecnicaTextBox.Validating, _
      MaximoTextBox.Validating, ValorDescontoTextBox.Validating, DescontoTextBox.Validating, PrecoVendaTextBox.Validating, _
      MargemTextBox.Validating, EmbalagemTextBox.Validating, PrecocompraTextBox.Validating, DescricaoTextBox.Validating, _
      CodigoTextBox.Validating, ClassificacaoTextBox.Validating, IpiTextBox.Validating, TributacaoTextBox.Validating, _
      SituacaoTextBox.Validating, PerCofinsTextBox.Validating, PerPisTextBox.Validating, PisTextBox.Validating, _
      CofinsTextBox.Validating, SitTextBox.Validating, MvaTextBox.Validating, TribTextBox.Validating, CfopTextBox.Validating, _
      OrigemTextBox.Validating, InterTextBox.Validating, EstadualTextBox.Validating, ObservacaoTextBox.Validating, _
      LarguraTextBox.Validating, AlturaTextBox.Validating, ComprimentoTextBox.Validated, ValidoTEditData.Validating

        Try

            ' Undoes the highlight set in `Campos_GotFocus`.
            sender.BackColor = Color.White

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro Campos_Validating", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Two modes. When F4 is disabled and F9 is neither focused nor capturing the mouse, the code
    ''' is checked as a new product code. Otherwise the `_bAlteraCodigo` change path runs.
    ''' `e.Cancel` is never set, so after an error focus is moved back by hand.
    ''' </summary>
    Private Sub CodigoTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
        Handles CodigoTextBox.Validating

        Dim dt As New DataTable

        Try

            ' Testing F9 focus and capture lets a click on F9 leave the field without triggering
            ' the new-code checks.
            If Not F4Button.Enabled AndAlso Not F9Button.Focused AndAlso Not F9Button.Capture Then

                If Trim(CodigoTextBox.Text) <> String.Empty Then

                    ' Only the first character is tested, so "A123" is rejected while "1ABC"
                    ' passes this check.
                    If Not objAUX.TestNumero(Trim(CodigoTextBox.Text).Substring(0, 1)) Then

                        MessageBox.Show("Código Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        CodigoTextBox.Focus()
                        CodigoTextBox.Select()

                        Exit Sub

                    End If

                    With _oComando

                        .CommandText = CommandProduto.Codigo_Produto()

                        With .Parameters

                            .Clear()

                            .AddWithValue("@CODPRODUTO", Trim(CodigoTextBox.Text))

                        End With

                        ' Any existing row means the code is taken. The name of the product that
                        ' owns it is shown and the box is cleared so a new code must be typed.
                        If _oAdo.GenericReadSql(dt, _oComando, "Produto", Nothing, True) AndAlso dt.Rows.Count > 0 Then

                            MessageBox.Show(Me, "Código já Cadastrado Para o Produto " & dt.Rows(0)("DSC_PRODUTO") & " !", _
                                        "Atenção", _
                                         MessageBoxButtons.OK, _
                                         MessageBoxIcon.Information)

                            CodigoTextBox.Text = String.Empty
                            CodigoTextBox.Select()
                            Exit Sub

                        End If

                    End With

                ElseIf Not F9Button.Focused Then

                    ' An empty code is rejected unless F9 has focus, and the box is selected
                    ' again.
                    MessageBox.Show(Me, "Código de Produto em Branco.", "Atenção", _
                                            MessageBoxButtons.OK, _
                                            MessageBoxIcon.Information)

                    CodigoTextBox.Select()

                    Exit Sub

                End If

            Else 'Alterar Codigo Produto

                ' Runs only in change mode, and only when the typed code differs from the loaded
                ' row's COD_PRODUTO. Re-entering the same code does nothing.
                If _bAlteraCodigo AndAlso _drPesquisa("COD_PRODUTO") <> CodigoTextBox.Text.Trim Then

                    With _oComando

                        .CommandText = CommandProduto.Codigo_Produto()

                        With .Parameters

                            .Clear()

                            .AddWithValue("@CODPRODUTO", Trim(CodigoTextBox.Text))

                        End With

                        ' Same duplicate check as for new codes, so a change cannot take a code
                        ' already in use.
                        If _oAdo.GenericReadSql(dt, _oComando, "Produto", Nothing, True) AndAlso dt.Rows.Count > 0 Then

                            MessageBox.Show(Me, "Código já Cadastrado Para o Produto " & dt.Rows(0)("DSC_PRODUTO") & " !", _
                                        "Atenção", _
                                         MessageBoxButtons.OK, _
                                         MessageBoxIcon.Information)

                            CodigoTextBox.Text = String.Empty
                            CodigoTextBox.Select()
                            Exit Sub

                        End If

                    End With

                    Try

                        ' Success, failure and exception all end the same way: the code box is
                        ' disabled, focus moves to the description and `_bAlteraCodigo` is
                        ' cleared. On failure `preenche` is also called with `_drPesquisa`.
                        If AlteraCodigo() Then
                            CodigoTextBox.Enabled = False
                            DescricaoTextBox.Focus()
                            DescricaoTextBox.Select()
                            _bAlteraCodigo = False
                        Else
                            _bAlteraCodigo = False
                            CodigoTextBox.Enabled = False
                            DescricaoTextBox.Focus()
                            DescricaoTextBox.Select()
                            preenche(_drPesquisa, Nothing)
                        End If

                    Catch ex As Exception

                        ' The inner `Catch` keeps the form out of change mode even when
                        ' `AlteraCodigo` throws, and gives the error its own title.
                        MessageBox.Show(Me, ex.Message, "Erro CodigoTextBox_Validating (ALtera Codigo)", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        CodigoTextBox.Enabled = False
                        DescricaoTextBox.Focus()
                        DescricaoTextBox.Select()
                        _bAlteraCodigo = False

                    End Try

                End If

            End If

        Catch ex As Exception

            ' Errors from the lookups are shown here; no `Exception` leaves the event handler.
            MessageBox.Show(Me, ex.Message, "Erro CodigoTextBox_Validating", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

End Class
