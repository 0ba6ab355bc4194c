' Saves the fiscal operation being edited on this form to the database, either as a new rule or as
' a change to an existing one. Both paths build one parameterised command on the shared _oComando:
' they pick the statement text through StringConexao and Comando, fill about thirty parameters
' from the form controls, and run it through _oAdo once, or once per store when multi-store mode
' is on. After a successful write the form is cleared, disabled and refilled by searching the
' classification again, with _bSelOper set only while VerificaOperacao runs. The method reads and
' writes shared form state such as _drClassificacao, _drOperacao, _dtOpera, _sCodProd, _arrLojas
' and the progress form _oMsg.
Imports System.Data.SqlClient
Imports Almevik
Imports Auxiliares
Imports Conexao

Partial Public Class FormFiscal001
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs when the save button is clicked. The state of F4button picks the path: when F4button is
    ''' disabled the form is in insertion mode; otherwise it is altering the tax data of the rule
    ''' already loaded. Every Exit Sub inside the Try still runs the Finally block, so the button is
    ''' always re-enabled and any progress form is closed.
    ''' </summary>
    Private Sub F12button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F12button.Click

        ' Filled only by the convênio copy further down, with the classifications that get a copy
        ' of the new rule.
        Dim oDt12 As New DataTable

        Dim oDt12Loja As New DataTable
        Dim sTipoOper As New String(String.Empty)
        Dim sEntSai As New String(String.Empty)
        Dim sDentroForaEstado As New String(String.Empty)
        Dim sTipoPessoa As New String(String.Empty)

        Try

            ' Re-entry guard. The button is disabled at once, so a second click while the save is
            ' running fails this test and does nothing.
            If F12button.Enabled Then
                F12button.Focus()
                F12button.Enabled = False

                ' The command object is shared with the rest of the form, so text left over from
                ' an earlier query is dropped before the command is built again.
                _oComando.CommandText = String.Empty

                ' Only the operation type is trimmed before the check. The later checks compare
                ' the raw text, so a description made only of spaces passes.
                If Trim(TipoComboBox.Text) = String.Empty Then
                    MessageBox.Show(Me, "Selecione Uma Operação !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    TipoComboBox.Select()
                    Exit Sub
                End If

                If DescricaotextBox.Text = String.Empty Then
                    MessageBox.Show(Me, "Digite Uma Descrição !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    DescricaotextBox.Select()
                    Exit Sub
                End If

                If SituacaocomboBox.Text = String.Empty Then
                    MessageBox.Show(Me, "Selecione Uma Situação !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    SituacaocomboBox.Select()
                    Exit Sub
                End If

                If TributacaocomboBox.Text = String.Empty Then
                    MessageBox.Show(Me, "Selecione Uma Tributação !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    TributacaocomboBox.Select()
                    Exit Sub
                End If

                If CFOPcomboBox.Text = String.Empty Then
                    MessageBox.Show(Me, "Selecione Um Cfop !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    CFOPcomboBox.Select()
                    Exit Sub
                End If

                ' When this screen was not opened for the principal record and the classification
                ' already has a principal rule ("S"), the user picks: Yes saves this rule as
                ' non-principal, No cancels the whole save.
                If bPrincipal = False Then
                    If PrincipalcheckBox.Checked Then
                        If _drClassificacao("Principal").ToString = "S" Then
                            If MessageBox.Show(Me, "Já Existe Um Cadastro Principal Para Essa Classificação.Continua ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                                PrincipalcheckBox.Checked = False
                            Else
                                Exit Sub
                            End If
                        End If
                    End If
                End If

                ' A principal rule is accepted only when the operation type maps to code "V" in
                ' TIPO_OPERACAO. Otherwise Yes saves it as non-principal and No cancels.
                If PrincipalcheckBox.Checked Then
                    If ProPublicas.GetCodTab(TipoComboBox.Text, "TIPO_OPERACAO", DBNull.Value, Nothing) <> "V" Then
                        If MessageBox.Show(Me, "Cadastro Principal é Somente Válido Para a Operação 'Venda'.Continua ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                            PrincipalcheckBox.Checked = False
                        Else
                            Exit Sub
                        End If
                    End If
                End If

                ' A disabled F4button marks insertion mode. The Else branch handles an edit of an
                ' existing rule.
                If F4button.Enabled = False Then

                    'Inserção ou Alteração De Produto


                    _oComando.Parameters.Clear()
                    ' The product-specific command is used only when a product code is loaded and
                    ' the rule is still principal after the checks above.
                    If _sCodProd <> String.Empty AndAlso PrincipalcheckBox.Checked Then
                        If Operacao() Then
                            MessageBox.Show(Me, "Dados Fiscal Sera Alterado Somente Para Esse Prdoduto.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)


                            If Me.CnpjradioButton.Checked = True Then
                                sTipoPessoa = "S"

                            Else
                                sTipoPessoa = "N"

                            End If
                            If Me.DentroradioButton.Checked Then
                                sDentroForaEstado = "D"
                            Else
                                sDentroForaEstado = "F"
                            End If
                            sTipoOper = ProPublicas.GetCodTab(Me.TipoComboBox.Text, "TIPO_OPERACAO", DBNull.Value, Nothing)
                            sEntSai = IIf(Me.EntradaradioButton.Checked, "E", "S")

                            'Antes de Fazer o Insert , Verifica se Há Algum Dado Diferente
                            Dim bDadosfiscaisDiferent = _
                                (_drClassificacao("COD_CLASSIFICACAO") <> _drOperacao("COD_CLASSIFICACAO").ToString _
                                OrElse ProPublicas.sCodLoja <> _drOperacao("COD_LOJA").ToString _
                                OrElse sTipoPessoa <> _drOperacao("FLG_CGCPF").ToString _
                                OrElse sDentroForaEstado <> _drOperacao("FLG_ESTADO").ToString _
                                OrElse sTipoOper <> _drOperacao("FLG_TIPO_OPERACAO").ToString _
                                OrElse sEntSai <> _drOperacao("FLG_OPERACAO").ToString)
                        End If

                        ' InserirOperacaoFisca(True) gives the product variant of the statement,
                        ' which is why @CODPRODUTO is added only on this branch. The trailing
                        ' newline separates it from the text appended next.
                        _oComando.CommandText = StringConexao.InserirOperacaoFisca(True) & vbNewLine
                        _oComando.Parameters.AddWithValue("@CODPRODUTO", _sCodProd)


                        ' The enclosing test already requires the box to be checked, so on this
                        ' branch the ProdutoFiscalProd text is always appended.
                        If PrincipalcheckBox.Checked Then
                            _oComando.CommandText &= Comando.ProdutoFiscalProd(ProPublicas.sCodLoja, _sCodProd, _drClassificacao("COD_CLASSIFICACAO"))
                        End If
                    Else
                        ' General rule for the classification, with no product parameter.
                        _oComando.CommandText = StringConexao.InserirOperacaoFisca(False) & vbNewLine
                    End If


                    ' The parameters from here down are shared by the product and general commands
                    ' and by every store in the loop below.
                    _oComando.Parameters.AddWithValue("@CODCLASSIFICACAO", _drClassificacao("COD_CLASSIFICACAO"))
                    _oComando.Parameters.AddWithValue("@CODTRIBUTACAO", ProPublicas.GetCodTab(TributacaocomboBox.Text, "TRIBUTACAO", DBNull.Value, Nothing))
                    ' Percentages are sent as text with the comma turned into a point, for example
                    ' "12,5" becomes "12.5". AddWithValue with a string produces a text parameter,
                    ' so the numeric conversion happens on the SQL side.
                    _oComando.Parameters.AddWithValue("@PERTRIBUTACAO", TributacaotextBox.Text.Replace(",", "."))
                    _oComando.Parameters.AddWithValue("@PERSITUACAO", SituacaoTextBox.Text.Replace(",", "."))


                    ' The reductions keep whatever the loaded operation row holds when that column
                    ' exists. Otherwise they are 0. The alteration path keeps the stored ones.
                    If _drOperacao IsNot Nothing Then
                        If _drOperacao.Table.Columns.IndexOf("PER_REDUCAO") >= 0 Then
                            _oComando.Parameters.AddWithValue("@PERREDUCAO", _drOperacao("PER_REDUCAO"))
                        Else
                            _oComando.Parameters.AddWithValue("@PERREDUCAO", 0)
                        End If
                    Else
                        _oComando.Parameters.AddWithValue("@PERREDUCAO", 0)
                    End If

                    If _drOperacao IsNot Nothing Then
                        If _drOperacao.Table.Columns.IndexOf("PER_REDUCAOST") >= 0 Then
                            _oComando.Parameters.AddWithValue("@PERREDUCAOST", _drOperacao("PER_REDUCAOST"))
                        Else
                            _oComando.Parameters.AddWithValue("@PERREDUCAOST", 0)
                        End If
                    Else
                        _oComando.Parameters.AddWithValue("@PERREDUCAOST", 0)
                    End If



                    ' The situation code is the piece of the combo text that RetString returns for
                    ' separator "-" and index 1, with spaces trimmed.
                    _oComando.Parameters.AddWithValue("@CODSITUACAO", objSTR.RetString(SituacaocomboBox.Text, "-", 1).Trim)
                    _oComando.Parameters.AddWithValue("@CODORIGEM", ProPublicas.GetCodTab(OrigemcomboBox.Text, "ORIGEM", DBNull.Value, Nothing))
                    _oComando.Parameters.AddWithValue("@IDEMVA", ProPublicas.GetCodTab(MvacomboBox.Text, "MVA", DBNull.Value, Nothing))
                    _oComando.Parameters.AddWithValue("@VLRIPI", IpitextBox.Text.Replace(",", "."))
                    _oComando.Parameters.AddWithValue("@DSCOPERACAO", DescricaotextBox.Text)
                    ' New rules are always saved as non-default. The principal flag follows the
                    ' checkbox as it stands after the confirmations above.
                    _oComando.Parameters.AddWithValue("@FLAGDEFAULT", "N")
                    _oComando.Parameters.AddWithValue("@FLAGPRINCIPAL", IIf(PrincipalcheckBox.Checked, "S", "N"))
                    ' An empty PIS combo, or one showing the "Adicionar" entry, stores NULL for
                    ' both the code and its E/S flag. Otherwise the flag follows the entry/exit
                    ' radio button. COFINS below follows the same rule.
                    _oComando.Parameters.AddWithValue("@CODPIS", IIf(PiscomboBox.Text <> String.Empty AndAlso PiscomboBox.Text <> "Adicionar", PiscomboBox.Text, DBNull.Value))
                    _oComando.Parameters.AddWithValue("@FLGPIS", IIf(PiscomboBox.Text <> String.Empty AndAlso PiscomboBox.Text <> "Adicionar", IIf(EntradaradioButton.Checked, "E", "S"), DBNull.Value))
                    _oComando.Parameters.AddWithValue("@CODCOFINS", IIf(CofinscomboBox.Text <> String.Empty AndAlso CofinscomboBox.Text <> "Adicionar", CofinscomboBox.Text, DBNull.Value))
                    _oComando.Parameters.AddWithValue("@FLGCOFINS", IIf(CofinscomboBox.Text <> String.Empty AndAlso CofinscomboBox.Text <> "Adicionar", IIf(EntradaradioButton.Checked, "E", "S"), DBNull.Value))
                    _oComando.Parameters.AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                    ' The CFOP id is looked up from the code part of the combo text, taken the
                    ' same way as the situation code.
                    _oComando.Parameters.AddWithValue("@IDECFOP", ProPublicas.GetCodTab(objSTR.RetString(CFOPcomboBox.Text, "-", 1), "CFOP", DBNull.Value, Nothing))

                    ' The change date comes from the company row's billing date, not the machine
                    ' clock.
                    _oComando.Parameters.AddWithValue("@DTAULTALTERACAO", Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"))
                    ' No earlier rule exists on the insertion path, so every *ANT parameter gets
                    ' the same value as its current counterpart.
                    _oComando.Parameters.AddWithValue("@IDECFOPANT", ProPublicas.GetCodTab(objSTR.RetString(CFOPcomboBox.Text, "-", 1), "CFOP", DBNull.Value, Nothing))
                    _oComando.Parameters.AddWithValue("@FLAGCGCPF", IIf(CnpjradioButton.Checked, "S", "N"))
                    _oComando.Parameters.AddWithValue("@FLAGCGCPFANT", IIf(CnpjradioButton.Checked, "S", "N"))
                    _oComando.Parameters.AddWithValue("@FLAGESTADO", IIf(DentroradioButton.Checked, "D", "F"))
                    _oComando.Parameters.AddWithValue("@FLAGESTADOANT", IIf(DentroradioButton.Checked, "D", "F"))
                    _oComando.Parameters.AddWithValue("@FLAGTIPOOPERACAO", ProPublicas.GetCodTab(TipoComboBox.Text, "TIPO_OPERACAO", DBNull.Value, Nothing))
                    _oComando.Parameters.AddWithValue("@FLAGTIPOOPERACAOANT", ProPublicas.GetCodTab(TipoComboBox.Text, "TIPO_OPERACAO", DBNull.Value, Nothing))
                    _oComando.Parameters.AddWithValue("@FLAGOPERACAO", IIf(EntradaradioButton.Checked, "E", "S"))
                    _oComando.Parameters.AddWithValue("@FLAGOPERACAOANT", IIf(EntradaradioButton.Checked, "E", "S"))
                    _oComando.Parameters.AddWithValue("@PERDESONERADO", DesoneradoTextBox.Text.Replace(",", "."))
                    ' SelectedValue is passed as it is. If nothing is selected, the parameter is
                    ' built from whatever that property returns.
                    _oComando.Parameters.AddWithValue("@FLGDESONERADO", DesoneradoComboBox.SelectedValue)


                    ' In multi-store mode the same command runs once per store in _arrLojas, and
                    ' only @CODLOJA is swapped between runs.
                    If ProPublicas.bMultiloja AndAlso _arrLojas.Count > 0 Then
                        For i As Integer = 0 To _arrLojas.Count - 1
                            _oComando.Parameters.RemoveAt("@CODLOJA")
                            _oComando.Parameters.AddWithValue("@CODLOJA", _arrLojas(i))


                            ' The first store that fails stops the loop with a message naming that
                            ' store. Stores already written before it are not revisited here.
                            If Not _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                                MessageBox.Show(Me, "Não Foi Possível Adicionar Operação Fiscal Para Loja " & _arrLojas(i) & " ." & vbNewLine & "Entre Em Contato com Seu Suporte !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub


                            End If

                        Next

                    Else
                        ' Single store: the rule is written for ProPublicas.sCodLoja only. The
                        ' convênio copy offer below exists only on this path.
                        If Not _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                            MessageBox.Show(Me, "Não Foi Possível Adicionar Operação Fiscal." & vbNewLine & "Entre Em Contato com Seu Suporte !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        ElseIf _sCodProd = String.Empty Then
                            ' The comparison is with the exact displayed text, accents and
                            ' capitals included.
                            If TipoComboBox.Text = "CONVÊNIO" Then
                                ' Only users with _bAdmin or _bTotal set get the offer to copy
                                ' this rule to other classifications.
                                If _bAdmin OrElse _bTotal Then
                                    If MessageBox.Show(Me, "Copia Essa Operação Fiscal Para Todos os Ncm sem Operação de Convênio?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                                        ' An occurrence is logged before the copy, with the
                                        ' billing date formatted by DToS, the store, the user and
                                        ' the source classification.
                                        Call Util.Registra_Ocor("Copiou Operacao fiscal Double NCM " & _drClassificacao("cod_classificacao") & " Para Todos os NCM sem Operacao de Convenio", _oData.DToS(CDate(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"))), ProPublicas.sCodLoja, "9", _drClassificacao("cod_classificacao"), ProPublicas.sUser, Nothing)


                                        ' The command text is replaced by the ClasProd query. The
                                        ' insert parameters stay in the collection and are reused
                                        ' after the read.
                                        _oComando.CommandText = Comando.ClasProd(_drClassificacao("COD_CLASSIFICACAO"), ProPublicas.sCodLoja)
                                        If _oAdo.GenericReadSql(oDt12, _oComando, "Clssificacao", Nothing, True) AndAlso oDt12.Rows.Count > 0 Then
                                            ' The read left the query in CommandText, so the
                                            ' general insert text is put back before the loop.
                                            ' @CODPRODUTO was never added on this path.
                                            _oComando.CommandText = StringConexao.InserirOperacaoFisca(False) & vbNewLine

                                            ' Any progress form still open is closed before a new
                                            ' one is created, so only one is shown at a time.
                                            Call Auxiliar.FechaShow(_oMsg)

                                            _oMsg = New FrmShowAlert
                                            _oMsg.lblMSG.Text = "Selecinando NCM !"
                                            _oMsg.Show(Me)
                                            _oMsg.Refresh()

                                            ' Each NCM reuses every parameter of the original rule
                                            ' and swaps only @CODCLASSIFICACAO. One failing NCM
                                            ' does not stop the loop; the failures are counted and
                                            ' shown in one message at the end.
                                            Dim iFalhas As Integer = 0
                                            ' Progress shows a 1-based counter, so with 3
                                            ' classifications the label reads "NCM 1", "NCM 2",
                                            ' "NCM 3".
                                            For y As Integer = 0 To oDt12.Rows.Count - 1
                                                _oMsg.lblMSG.Text = "NCM " & y + 1
                                                _oMsg.Refresh()
                                                _oMsg.lblMSG.Refresh()
                                                ' Removing and re-adding moves the parameter to the
                                                ' end of the collection. The parameters are named,
                                                ' so their order does not change the statement.
                                                _oComando.Parameters.RemoveAt("@CODCLASSIFICACAO")
                                                _oComando.Parameters.AddWithValue("@CODCLASSIFICACAO", oDt12.Rows(y).Item("COD_CLASSIFICACAO"))
                                                If Not _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                                                    iFalhas += 1
                                                End If
                                            Next

                                            Call Auxiliar.FechaShow(_oMsg)
                                            If iFalhas > 0 Then
                                                MessageBox.Show(Me, "Não Foi Possível Copiar Operação Fiscal Para " & iFalhas & " NCM." & vbNewLine & "Entre Em Contato com Seu Suporte !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If

                    End If

                    ' Insertion mode ends by re-enabling F4 and F6, which puts the form back into
                    ' its normal state.
                    F4button.Enabled = True
                    F6Button.Enabled = True

                    ' The form is cleared, disabled and refilled from the database, so what is
                    ' shown is the stored data and not the typed values.
                    LimpaTela(False, False)
                    Habilita(False, False)

                    ' _bSelOper is set only around VerificaOperacao, so that call can tell a
                    ' reload after a save from a user selection. If the classification is no
                    ' longer found, the form is cleared and focus returns to the code box.
                    If PesquisaClassificacao(ClassificacaotextBox.Text) Then
                        _bSelOper = True
                        VerificaOperacao()
                        _bSelOper = False

                    Else
                        LimpaTela(False, False)
                        ClassificacaotextBox.Select()
                    End If

                Else 'Alteração de Tributação

                    ' lertela is called with _sTela and the comparison follows. The save goes on
                    ' only when _sTabela and _sTela differ; equal values skip the write and just
                    ' reload.
                    lertela(_sTela)

                    If _sTabela <> _sTela Then

                        If MessageBox.Show(Me, "Confirma Alterações?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then

                            ' Parameters from any earlier command are cleared, so each name below
                            ' is added only once.
                            _oComando.Parameters.Clear()

                            ' Same choice as in insertion mode: product variant plus
                            ' ProdutoFiscalProd when a product is loaded and the rule is
                            ' principal.
                            If _sCodProd <> String.Empty AndAlso PrincipalcheckBox.Checked Then

                                If Operacao() Then
                                    MessageBox.Show(Me, "Dados Fiscal Será Alterado Somente Para Esse Produto.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If

                                _oComando.CommandText = StringConexao.InserirOperacaoFisca(True) & vbNewLine
                                _oComando.Parameters.AddWithValue("@CODPRODUTO", _sCodProd)

                                _oComando.CommandText &= Comando.ProdutoFiscalProd(ProPublicas.sCodLoja, _sCodProd, _drClassificacao("COD_CLASSIFICACAO"))
                            Else


                                ' For a general principal rule, the Comando.ProdutoFiscal text is
                                ' appended instead of the product-specific one.
                                _oComando.CommandText = StringConexao.InserirOperacaoFisca(False) & vbNewLine


                                If PrincipalcheckBox.Checked Then
                                    _oComando.CommandText &= Comando.ProdutoFiscal
                                End If
                            End If

                            ' The type, direction, person and state flags are taken once here and
                            ' reused below as parameters.
                            sTipoOper = ProPublicas.GetCodTab(TipoComboBox.Text, "TIPO_OPERACAO", DBNull.Value, Nothing)
                            sEntSai = IIf(EntradaradioButton.Checked, "E", "S")
                            If CnpjradioButton.Checked Then
                                sTipoPessoa = "S"
                            Else
                                sTipoPessoa = "N"
                            End If
                            If DentroradioButton.Checked Then
                                sDentroForaEstado = "D"
                            Else
                                sDentroForaEstado = "F"
                            End If

                            _oComando.Parameters.AddWithValue("@CODCLASSIFICACAO", _drClassificacao("COD_CLASSIFICACAO"))
                            _oComando.Parameters.AddWithValue("@CODTRIBUTACAO", ProPublicas.GetCodTab(TributacaocomboBox.Text, "TRIBUTACAO", DBNull.Value, Nothing))
                            _oComando.Parameters.AddWithValue("@PERTRIBUTACAO", TributacaotextBox.Text.Replace(",", "."))
                            _oComando.Parameters.AddWithValue("@PERSITUACAO", SituacaoTextBox.Text.Replace(",", "."))
                            ' Zero placeholders. They are replaced below by the stored reductions
                            ' when the read succeeds.
                            _oComando.Parameters.AddWithValue("@PERREDUCAO", 0)
                            _oComando.Parameters.AddWithValue("@PERREDUCAOST", 0)
                            _oComando.Parameters.AddWithValue("@CODSITUACAO", objSTR.RetString(SituacaocomboBox.Text, "-", 1).Trim)
                            _oComando.Parameters.AddWithValue("@FLAGTIPOOPERACAO", sTipoOper)
                            _oComando.Parameters.AddWithValue("@FLAGOPERACAO", sEntSai)
                            _oComando.Parameters.AddWithValue("@CODORIGEM", ProPublicas.GetCodTab(OrigemcomboBox.Text, "ORIGEM", DBNull.Value, Nothing))
                            _oComando.Parameters.AddWithValue("@IDEMVA", ProPublicas.GetCodTab(MvacomboBox.Text, "MVA", DBNull.Value, Nothing))
                            _oComando.Parameters.AddWithValue("@FLAGCGCPF", sTipoPessoa)
                            _oComando.Parameters.AddWithValue("@VLRIPI", IpitextBox.Text.Replace(",", "."))
                            _oComando.Parameters.AddWithValue("@DSCOPERACAO", DescricaotextBox.Text)
                            _oComando.Parameters.AddWithValue("@FLAGDEFAULT", "N")
                            If PrincipalcheckBox.Checked Then
                                _oComando.Parameters.AddWithValue("@FLAGPRINCIPAL", "S")

                            Else
                                _oComando.Parameters.AddWithValue("@FLAGPRINCIPAL", "N")
                            End If
                            _oComando.Parameters.AddWithValue("@FLAGESTADO", sDentroForaEstado)

                            If PiscomboBox.Text <> String.Empty AndAlso PiscomboBox.Text <> "Adicionar" Then
                                _oComando.Parameters.AddWithValue("@CODPIS", PiscomboBox.Text)
                            Else
                                _oComando.Parameters.AddWithValue("@CODPIS", DBNull.Value)
                            End If

                            If CofinscomboBox.Text <> String.Empty AndAlso CofinscomboBox.Text <> "Adicionar" Then
                                _oComando.Parameters.AddWithValue("@CODCOFINS", CofinscomboBox.Text)
                            Else
                                _oComando.Parameters.AddWithValue("@CODCOFINS", DBNull.Value)
                            End If


                            _oComando.Parameters.AddWithValue("@FLGPIS", IIf(PiscomboBox.Text <> String.Empty AndAlso PiscomboBox.Text <> "Adicionar", IIf(EntradaradioButton.Checked, "E", "S"), DBNull.Value))
                            _oComando.Parameters.AddWithValue("@FLGCOFINS", IIf(CofinscomboBox.Text <> String.Empty AndAlso CofinscomboBox.Text <> "Adicionar", IIf(EntradaradioButton.Checked, "E", "S"), DBNull.Value))

                            _oComando.Parameters.AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                            _oComando.Parameters.AddWithValue("@IDECFOP", ProPublicas.GetCodTab(objSTR.RetString(CFOPcomboBox.Text, "-", 1), "CFOP", DBNull.Value, Nothing))
                            _oComando.Parameters.AddWithValue("@PERDESONERADO", DesoneradoTextBox.Text.Replace(",", "."))
                            _oComando.Parameters.AddWithValue("@FLGDESONERADO", DesoneradoComboBox.SelectedValue)
                            _oComando.Parameters.AddWithValue("@DTAULTALTERACAO", Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"))
                            ' The *ANT parameters come from the first row of _dtOpera, the rule as
                            ' it was loaded. So they differ from the current values when the user
                            ' changed the CFOP, person type, state or direction. This needs
                            ' _dtOpera to hold at least one row; an empty table raises an error
                            ' that the general Catch reports.
                            _oComando.Parameters.AddWithValue("@IDECFOPANT", _dtOpera.Rows(0)("IDE_CFOP"))
                            _oComando.Parameters.AddWithValue("@FLAGCGCPFANT", _dtOpera.Rows(0)("FLG_CGCPF"))
                            _oComando.Parameters.AddWithValue("@FLAGESTADOANT", _dtOpera.Rows(0)("FLG_ESTADO"))
                            _oComando.Parameters.AddWithValue("@FLAGOPERACAOANT", _dtOpera.Rows(0)("FLG_OPERACAO"))
                            _oComando.Parameters.AddWithValue("@FLAGTIPOOPERACAOANT", _dtOpera.Rows(0)("FLG_TIPO_OPERACAO"))

                            ' The screen has no reduction fields, so the stored reductions are read
                            ' with the parameters above and written back unchanged.
                            Dim sOperacao As String = _oComando.CommandText
                            Dim dtReducao As New DataTable
                            ' The reduction lookup uses parameters already in the collection,
                            ' which is why it runs after they are added. The *ANT flags find the
                            ' stored row even when the key fields were edited on screen.
                            _oComando.CommandText = "SELECT PER_REDUCAO, PER_REDUCAOST FROM TB_OPERACAO_FISCAL WHERE COD_CLASSIFICACAO = @CODCLASSIFICACAO AND COD_LOJA = @CODLOJA AND " &
                                                    "FLG_TIPO_OPERACAO = @FLAGTIPOOPERACAOANT AND FLG_OPERACAO = @FLAGOPERACAOANT AND FLG_CGCPF = @FLAGCGCPFANT AND FLG_ESTADO = @FLAGESTADOANT"
                            ' When the read succeeds, the zero placeholders are swapped for the
                            ' values in the first row returned.
                            If _oAdo.GenericReadSql(dtReducao, _oComando, "Reducao", Nothing, True) Then
                                _oComando.Parameters.RemoveAt("@PERREDUCAO")
                                _oComando.Parameters.AddWithValue("@PERREDUCAO", dtReducao.Rows(0)("PER_REDUCAO"))
                                _oComando.Parameters.RemoveAt("@PERREDUCAOST")
                                _oComando.Parameters.AddWithValue("@PERREDUCAOST", dtReducao.Rows(0)("PER_REDUCAOST"))
                            End If
                            ' The saved write statement is restored. The parameters now hold the
                            ' stored reductions.
                            _oComando.CommandText = sOperacao

                            ' In multi-store mode the reductions read for the current store are
                            ' reused for every store in _arrLojas. As in insertion mode, the first
                            ' failure stops the loop.
                            If ProPublicas.bMultiloja AndAlso _arrLojas.Count > 0 Then
                                For i As Integer = 0 To _arrLojas.Count - 1
                                    _oComando.Parameters.RemoveAt("@CODLOJA")
                                    _oComando.Parameters.AddWithValue("@CODLOJA", _arrLojas(i))


                                    If Not _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                                        MessageBox.Show(Me, "Não Foi Possível Adicionar Operação Fiscal Para Loja " & _arrLojas(i) & " ." & vbNewLine & "Entre Em Contato com Seu Suporte !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Exit Sub
                                    End If
                                Next
                            Else
                                If Not _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                                    MessageBox.Show(Me, "Não Foi Possível Adicionar Operação Fiscal." & vbNewLine & "Entre Em Contato com Seu Suporte !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End If

                            End If

                            ' After a confirmed change, the form is reloaded from the database and
                            ' focus goes to the operation combo, with its text selected for the
                            ' next choice.
                            LimpaTela(False, False)
                            Habilita(False, False)


                            If PesquisaClassificacao(ClassificacaotextBox.Text) Then
                                _bSelOper = True
                                VerificaOperacao()
                                _bSelOper = False
                            End If

                            OperacaocomboBox.Select()
                            OperacaocomboBox.SelectAll()


                        Else


                            ' The user declined the confirmation: nothing is written, and the form
                            ' is reloaded the same way as after a save.
                            LimpaTela(False, False)
                            Habilita(False, False)


                            If PesquisaClassificacao(ClassificacaotextBox.Text) Then
                                _bSelOper = True
                                VerificaOperacao()
                                _bSelOper = False
                            End If

                            OperacaocomboBox.Select()
                            OperacaocomboBox.SelectAll()


                        End If

                    Else

                        ' No difference was found, so nothing is written. If the classification
                        ' cannot be found again, the form is cleared and focus returns to the code
                        ' box with its text selected.
                        LimpaTela(False, False)
                        Habilita(False, False)

                        If PesquisaClassificacao(ClassificacaotextBox.Text) Then
                            _bSelOper = True
                            VerificaOperacao()
                            _bSelOper = False

                        Else
                            LimpaTela(False, False)
                            ClassificacaotextBox.Select()
                            ClassificacaotextBox.SelectAll()

                        End If


                    End If

                End If

            End If
        Catch ex As SqlException
            Dim sqlEx As SqlException = ex
            ' SQL Server error 2627 is a primary key or unique constraint violation. Here it means
            ' a rule with the same key already exists, and the user gets a specific message
            ' instead of the raw error.
            If sqlEx.Number = 2627 Then
                MessageBox.Show(Me, "Operação Já Cadastrada Para Essa Operação Fiscal !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                MessageBox.Show(Me, ex.Message, "Erro F12button_Click SQL", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch __exception As Exception
            ' Any other error shows its message and title.
            F12button.Enabled = True
            MessageBox.Show(Me, __exception.Message, "Erro F12button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on every exit, including each Exit Sub and both Catch blocks, so the button is
            ' usable again and the convênio progress form never stays open.
            F12button.Enabled = True
            Call Auxiliar.FechaShow(_oMsg)

        End Try


    End Sub


End Class
