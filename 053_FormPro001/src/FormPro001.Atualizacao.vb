' Saves the edits made on the product form back to the database, either for the current store or,
' in multi-store mode, for every store chosen in _frmLoja. UpdatePro fills the shared _oComando
' parameters from the form controls. It compares the prices against the row loaded in _drPesquisa
' to decide which change dates to stamp, then runs one batched update built by StringConexao.
' After a successful update it may refresh promotions through ProPublicas. In multi-store mode it
' then inserts the product into stores that lack it, and in every successful case it logs the
' changes through Util.Registra_Ocor, while a waiting alert stays on screen until the Finally
' block closes it.
Imports Conexao.Conexao
Imports Conexao
Imports CL_FormControl001
Imports Almevik
Imports Auxiliares

Imports System.Windows.Forms

Partial Public Class FormPro001
    Inherits Form

    ''' <summary>
    ''' Relies on _drPesquisa holding the product row as it was loaded before editing, because every
    ''' price and date decision compares the screen against it; _oComando, _oAdo and, in multi-store
    ''' mode, _frmLoja must already be set up by the form.
    ''' </summary>
    Private Sub UpdatePro(Optional ByVal arrLojas As ArrayList = Nothing)

		'@CODLINHA, @CODATRIBUTO1, @CODATRIBUTO2, @CODFABRICANTE, @CODGRUPO, @CODTIPO, @DSCUNIDADE
		'@CODLOJAREMOTA, @NOMEPRODUTO, @NOMETECNICO, @DTAVALIDADE, @FLAGKIT, @FLAGCONTROLE, @FLAGMAXIMO, @EMBALAGEM
		'@CONVERSOR, @PORCENTODESCONTO, @MARGEM, @DESCONTOMAXIMO, @VALORPRCAN, @VALORVENDA, @VALORDESCONTO_1, @VALORCOMPRA
		'@DTAVLRVENDA, @DTAALTERACAOVENDA, @VALORVENDAANTERIOR, @CODENDERECO, @FLAGENDERECO, @QTADEMANDAINFORMADA, @QTAESTOQUE, @QTAESTOQUEMINIMO, @CODLOTE
		'@CODPROD, @CODMED, @DTAULT, @QTAINFO, @FLAGARRED, @FLAGPROPRIO, @FLGMARGEM, @IMPRIME, @FLGREDUCAO

		Dim oDtSeg As New DataTable
        ' Overall outcome of the save; it stays False when the user declines the multi-store
        ' confirmation, so that path ends with the "Produto Não Atualizado" warning.
        Dim bResult As Boolean = False
        ' Filled by VerMultiLoja and handed to StringConexao.AtualizaProduto for the per-store
        ' part of the statement; in single-store mode it is never filled or used.
        Dim dadosAlterados As StringConexao.Dados_Alterado = New StringConexao.Dados_Alterado
        ' Set when the purchase price on screen differs from the loaded one; it makes sure
        ' @DTAVLRVENDA is added exactly once, either at the purchase check or in the later
        ' sale-price check.
        Dim bAltVlr As Boolean = False
        Try
            ' Closes any alert left from a previous call before the reference is replaced.
            FechaShow(_oMsg)

            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Aguarde ..."
            _oMsg.Show(Me)
            ' Explicit refreshes paint the message now, because the UI thread stays busy with the
            ' database work that follows.
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            ' One timestamp string reused by most date parameters below, so the columns stamped in
            ' this save share a single value.
            _sData = _oData.DToST(Util.PegaData(), False)

            ' Atualiza Produto
            _oComando.Parameters.Clear()
            ' Parameters are cleared first because _oComando is a form field and may still carry
            ' parameters from an earlier command; this one set serves every statement later joined
            ' into CommandText.
            With _oComando.Parameters
                .AddWithValue("@CODLOJA", Trim(sCodLoja))
                ' Combo texts become table codes through GetCodTab, each call naming its table,
                ' such as LINHA, GRUPO or MEDIDA.
                .AddWithValue("@CODLINHA", GetCodTab(LinhaComboBox.Text, "LINHA", DBNull.Value, Nothing))
                .AddWithValue("@CODATRIBUTO1", GetCodTab(Atributo1ComboBox.Text, "ATRIBUTO1", DBNull.Value, Nothing))
                .AddWithValue("@CODATRIBUTO2", GetCodTab(Atributo2ComboBox.Text, "ATRIBUTO2", DBNull.Value, Nothing))
                ' An empty manufacturer box sends an empty string rather than DBNull; otherwise
                ' the code held in _sCodFab is sent.
                .AddWithValue("@CODFABRICANTE", IIf(FabricanteTextBox.Text = "", String.Empty, _sCodFab))
                .AddWithValue("@CODGRUPO", GetCodTab(GrupoComboBox.Text, "GRUPO", DBNull.Value, Nothing))
                .AddWithValue("@CODTIPO", GetCodTab(TipoComboBox.Text, "TIPO", DBNull.Value, Nothing))
                .AddWithValue("@DSCUNIDADE", GetCodTab(UnidadeComboBox.Text, "UNIDADE", DBNull.Value, Nothing))
                .AddWithValue("@CODLOJAREMOTA", GetCodTab(RemotaComboBox.Text, "LOJA", DBNull.Value, Nothing))
                ' Product and technical names are trimmed and passed through TiraAcento before
                ' saving.
                .AddWithValue("@NOMEPRODUTO", objAUX.TiraAcento(Trim(DescricaoTextBox.Text)))
                .AddWithValue("@NOMETECNICO", objAUX.TiraAcento(Trim(TecnicaTextBox.Text)))
                ' The masked date counts as empty when only slashes and mask underscores remain;
                ' for example "__/__/____" reduces to "" and stores DBNull.
                If Trim(ValidoTEditData.Text.Replace("/", "").Replace("_", "")) <> "" Then
                    .AddWithValue("@DTAVALIDADE", _oData.CToD(ValidoTEditData.Text))
                Else
                    .AddWithValue("@DTAVALIDADE", DBNull.Value)
                End If
                .AddWithValue("@FLAGKIT", IIf(KitCheckBox.Checked, "S", "N"))
                .AddWithValue("@FLAGCONTROLE", IIf(ControleCheckBox.Checked, "S", "N"))
                ' Only the first character of the label text is stored; a blank label stores
                ' DBNull.
                If Trim(MaxSimNaoLabel.Text) <> String.Empty Then
                    .AddWithValue("@FLAGMAXIMO", MaxSimNaoLabel.Text.Substring(0, 1))
                Else
                    .AddWithValue("@FLAGMAXIMO", DBNull.Value)
                End If
                ' Numbers typed with dot thousands and comma decimals are normalised for Val,
                ' which reads only a period as the decimal point: "1.234,56" becomes "1234,56",
                ' then "1234.56", giving 1234.56, and text starting with a non-digit gives 0.
                .AddWithValue("@EMBALAGEM", Val(EmbalagemTextBox.Text.Replace(".", "").Replace(",", ".")))
                ' @CONVERSOR is 1 only when the entry box holds X in either case; otherwise it is
                ' 0.
                .AddWithValue("@CONVERSOR", IIf(EntradaTextBox.Text.ToUpper = "X", 1, 0))
                .AddWithValue("@PORCENTODESCONTO", Val(DescontoTextBox.Text.Replace(".", "").Replace(",", ".")))
                .AddWithValue("@MARGEM", Val(MargemTextBox.Text.Replace(".", "").Replace(",", ".")))
                .AddWithValue("@DESCONTOMAXIMO", Val(MaximoTextBox.Text.Replace(".", "").Replace(",", ".")))
                ' The previous-price column is always written as zero on update.
                .AddWithValue("@VALORPRCAN", Val("0.00"))
                .AddWithValue("@VALORVENDA", Val(PrecoVendaTextBox.Text.Replace(".", "").Replace(",", ".")))
                .AddWithValue("@VALORDESCONTO_1", Val(ValorDescontoTextBox.Text.Replace(".", "").Replace(",", ".")))
                .AddWithValue("@VALORCOMPRA", Val(PrecocompraTextBox.Text.Replace(".", "").Replace(",", ".")))
                ' The check compares strings: the loaded purchase price, formatted with iCasasVlr
                ' decimals, is matched against the box text, so any difference in formatting also
                ' counts as a change.
                If objAUX.FormatDec(_drPesquisa.Item("VALOR_COMPRA").ToString, iCasasVlr, True) <> PrecocompraTextBox.Text Then
                    .AddWithValue("@DTAVLRVENDA", _sData)
                    bAltVlr = True
                End If
                '
                If objAUX.FormatDec(_drPesquisa.Item("VALOR_VENDA").ToString, iCasasVlr, True) <> PrecoVendaTextBox.Text Then
                    ' When the sale price changed, the loaded price is kept as @VALORVENDAANTERIOR
                    ' and the change date is stamped; otherwise both previous values are copied
                    ' unchanged from _drPesquisa.
                    .AddWithValue("@DTAALTERACAOVENDA", _sData)
                    .AddWithValue("@VALORVENDAANTERIOR", _drPesquisa.Item("VALOR_VENDA"))
                Else
                    .AddWithValue("@DTAALTERACAOVENDA", _drPesquisa.Item("DTA_ALTERACAO_VENDA"))
                    .AddWithValue("@VALORVENDAANTERIOR", _drPesquisa.Item("VALOR_VENDA_ANTERIOR"))
                End If

                .AddWithValue("@CODENDERECO", GetCodTab(EnderecoComboBox.Text, "ENDERECO", DBNull.Value, Nothing))

                ' A classification code is sent only when the box has text and _drClasfis holds
                ' the selected classification row.
                If Trim(ClassificacaoTextBox.Text) <> String.Empty AndAlso
                        Not _drClasfis Is Nothing Then
                    .AddWithValue("@CODCLASSIFICACAO", _drClasfis.Item("COD_CLASSIFICACAO"))
                Else
                    .AddWithValue("@CODCLASSIFICACAO", DBNull.Value)
                End If

				'04-2019
				'CEST
				If CestTextBox.Text.Trim <> String.Empty Then
					.AddWithValue("@DSCCEST", CestTextBox.Text.Trim)
				Else
					.AddWithValue("@DSCCEST", DBNull.Value)
				End If

                ' This date comes from Date.Now on this machine rather than from _sData.
                .AddWithValue("@DTAESTZR", _oData.DToST(Date.Now, False))
                If Trim(EndSimNaoLabel.Text) <> String.Empty Then
                    .AddWithValue("@FLAGENDERECO", EndSimNaoLabel.Text.Substring(0, 1))
                Else
                    .AddWithValue("@FLAGENDERECO", DBNull.Value)
                End If
                .AddWithValue("@QTADEMANDAINFORMADA", Val(DinformadaTextBox.Text.Replace(".", "").Replace(",", ".")))
                .AddWithValue("@QTAESTOQUE", Val(EstoqueTextBox.Text.Replace(".", "").Replace(",", ".")))
                .AddWithValue("@QTAESTOQUEMINIMO", Val(MinimoTextBox.Text.Replace(".", "").Replace(",", ".")))
                .AddWithValue("@CODLOTE", DBNull.Value)
                .AddWithValue("@CODPROD", Trim(CodigoTextBox.Text))
                .AddWithValue("@CODMED", GetCodTab(ComplComboBox.Text, "MEDIDA", DBNull.Value, Nothing))
                .AddWithValue("@DTAULT", _sData)
                .AddWithValue("@QTAINFO", Val(ComplTextBox.Text.Replace(".", "").Replace(",", ".")))
                .AddWithValue("@FLAGARRED", IIf(ArredCheckBox.Checked, "S", "N"))
                .AddWithValue("@FLAGPROPRIO", IIf(ProprioCheckBox.Checked, "S", "N"))
                .AddWithValue("@FLGMARGEM", IIf(MargemCheckBox.Checked, "S", "N"))
                ' @IMPRIME is N for the second combo entry or an empty combo, and S for any other
                ' entry.
                If EtiquetaComboBox.SelectedIndex = 1 OrElse EtiquetaComboBox.Text = "" Then
                    .AddWithValue("@IMPRIME", "N")
                Else
                    .AddWithValue("@IMPRIME", "S")
                End If

                ' Reached only when the purchase price was unchanged: a changed sale price stamps
                ' _sData, otherwise the stored DTA_ALTERACAO_VALOR is kept.
                If Not bAltVlr Then
                    If objAUX.FormatDec(_drPesquisa.Item("VALOR_VENDA").ToString, iCasasVlr, True) <> PrecoVendaTextBox.Text Then
                        .AddWithValue("@DTAVLRVENDA", _sData)
                    Else
                        .AddWithValue("@DTAVLRVENDA", _drPesquisa.Item("DTA_ALTERACAO_VALOR"))
                    End If
                End If

                .AddWithValue("@FLGREDUCAO", IIf(ReducaoCheckBox.Checked, "S", "N"))

                .AddWithValue("@DSCOBSERVACAO", ObservacaoTextBox.Text.Trim)

                .AddWithValue("@CODLARGURA", GetCodTab(LarguraComboBox.Text, "MEDIDA", DBNull.Value, Nothing))
                .AddWithValue("@NROLARGURA", Val(LarguraTextBox.Text.Replace(".", "").Replace(",", ".")))
                .AddWithValue("@CODALTURA", GetCodTab(AlturaComboBox.Text, "MEDIDA", DBNull.Value, Nothing))
                .AddWithValue("@NROALTURA", Val(AlturaTextBox.Text.Replace(".", "").Replace(",", ".")))
                .AddWithValue("@CODCOMPRIMENTO", GetCodTab(ComprimentoComboBox.Text, "MEDIDA", DBNull.Value, Nothing))
                .AddWithValue("@NROCOMPRIMENTO", Val(ComprimentoTextBox.Text.Replace(".", "").Replace(",", ".")))
                .AddWithValue("@CODTUSS", TussTextBox.Text.Trim)
                .AddWithValue("@FLAGFIDELIDADE", IIf(FidelidadeCheckBox.Checked, "S", "N"))
            End With

            ' Multi-store path: the same parameters drive an update across the stores picked in
            ' _frmLoja, but only after the user confirms.
            If bMultiloja Then

                _frmInfo = New FormInfo
                _frmInfo.arrDscLojas = _frmLoja.arrDscLojas
                _frmInfo.sMsg = " Cadastrar Produto Para as Seguinte(s) Loja(s): "
                ' Modal confirmation listing the store descriptions; nothing is written unless
                ' bResult comes back True.
                _frmInfo.ShowDialog(Me)
                If _frmInfo.bResult Then

                    VerMultiLoja(dadosAlterados)
                    ' CommandText joins two statements from AtualizaProduto, the second receiving
                    ' the chosen store codes and dadosAlterados. Both read the parameters set
                    ' above, and the trailing line break separates any statements appended below.
                    _oComando.CommandText = StringConexao.AtualizaProduto("B"c, Nothing, Nothing) & StringConexao.AtualizaProduto("E"c, _frmLoja.arrCodLojas, dadosAlterados) & vbCrLf

                    ' When the product already had a classification and a different one is now
                    ' selected, one DeletaDadosOper statement per chosen store is appended for the
                    ' old classification, so it runs in the same execution as the update.
                    If Not _drClasfis Is Nothing AndAlso _drPesquisa.Item("COD_CLASSIFICACAO").ToString <> String.Empty AndAlso _drClasfis.Item("COD_CLASSIFICACAO").ToString <> _drPesquisa.Item("COD_CLASSIFICACAO").ToString Then
                        For x As Integer = 0 To _frmLoja.arrCodLojas.Count - 1
                            _oComando.CommandText &= CommandProduto.DeletaDadosOper(_drPesquisa.Item("COD_CLASSIFICACAO").ToString, _frmLoja.arrCodLojas(x), Trim(CodigoTextBox.Text))
                        Next
                    End If
                    ' The whole batch runs in one call; its result decides whether the promotion,
                    ' insert and logging steps follow.
                    bResult = _oAdo.GenericExecSqlNonQuery(_oComando, False, False, True, True)

                    If bResult Then
                        ' Promotions are refreshed here only when the sale price changed; _bAltVda
                        ' keeps that fact for the insert step further down.
                        If objAUX.FormatDec(_drPesquisa.Item("VALOR_VENDA").ToString, iCasasVlr, True) <> PrecoVendaTextBox.Text Then
                            If objAUX.FormatDec(_drPesquisa.Item("VALOR_VENDA").ToString, iCasasVlr, True) <> PrecoVendaTextBox.Text Then
                                _bAltVda = True
                            End If

                            Dim dValor As Decimal
                            ' A percentage is passed only when margin mode is off, the purchase
                            ' price changed and the sale price did not; every other case sends 0.
                            If MargemCheckBox.Checked = False AndAlso
                               Convert.ToDecimal(PrecocompraTextBox.Text) <> _drPesquisa.Item("VALOR_COMPRA") AndAlso
                               Convert.ToDecimal(PrecoVendaTextBox.Text) = _drPesquisa.Item("VALOR_VENDA") Then
                                ' Example: an old cost of 10.00 and a new cost of 5.00 give 100 -
                                ' (500 / 10) = 50.00, rounded to 2 decimals by FormatDec.
                                dValor = objAUX.FormatDec(100 - ((Convert.ToDecimal(PrecocompraTextBox.Text) * 100) / _drPesquisa.Item("VALOR_COMPRA")), 2, True)
                                '50         100 - ((valor de custo novo * 100) / Valor de custo velho) = PERCENTUAL
                            Else
                                dValor = 0.00
                            End If
                            ' The command text is rebuilt from scratch with one promotion
                            ' statement per chosen store, while the parameter set is left as it
                            ' is.
                            _oComando.CommandText = String.Empty
                            For x As Integer = 0 To _frmLoja.arrCodLojas.Count - 1
                                _oComando.CommandText &= ProPublicas.AtualizaPromocao(_drPesquisa.Item("COD_PRODUTO").ToString, _frmLoja.arrCodLojas(x), _oComando.Connection, dValor)
                            Next

                            ' An empty result means no promotion statement applies, so nothing
                            ' runs and bResult keeps its True value.
                            If _oComando.CommandText <> String.Empty Then
                                bResult = _oAdo.GenericExecSqlNonQuery(_oComando, False, False, True, True)
                            End If
                            ' A promotion failure only warns; bResult is set back to True so the
                            ' product update, which already succeeded, is still logged.
                            If Not bResult Then
                                MessageBox.Show(Me, "Não Foi Possivel Atualizar Produto Na Promoção!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                bResult = True
                            End If
                        End If
                    End If
                End If
            Else

                ' Single-store path: the same two-part statement is built, but the second part
                ' gets no store list and no changed-data object.
                _oComando.CommandText = StringConexao.AtualizaProduto("B"c, Nothing, Nothing) & StringConexao.AtualizaProduto("E"c, Nothing, Nothing) & vbCrLf

                ' Same classification cleanup as the multi-store path, here for sCodLoja only.
                If Not _drClasfis Is Nothing AndAlso _drPesquisa.Item("COD_CLASSIFICACAO").ToString <> String.Empty AndAlso _drClasfis.Item("COD_CLASSIFICACAO").ToString <> _drPesquisa.Item("COD_CLASSIFICACAO").ToString Then
                    _oComando.CommandText &= CommandProduto.DeletaDadosOper(_drPesquisa.Item("COD_CLASSIFICACAO").ToString, sCodLoja, Trim(CodigoTextBox.Text))
                End If

                bResult = _oAdo.GenericExecSqlNonQuery(_oComando, False, False, True, True)
                If bResult Then
                    ' Here a change in either the purchase price or the sale price triggers the
                    ' promotion step, whereas the multi-store path requires a sale-price change.
                    If objAUX.FormatDec(_drPesquisa.Item("VALOR_COMPRA").ToString, iCasasVlr, True) <> PrecocompraTextBox.Text OrElse objAUX.FormatDec(_drPesquisa.Item("VALOR_VENDA").ToString, iCasasVlr, True) <> PrecoVendaTextBox.Text Then
                        If objAUX.FormatDec(_drPesquisa.Item("VALOR_VENDA").ToString, iCasasVlr, True) <> PrecoVendaTextBox.Text Then
                            _bAltVda = True
                        End If
                        Dim dValor As Decimal
                        ' _bAltVda is only ever set to True in this method and never cleared, so
                        ' any True value it holds, even from an earlier save, sends 0.
                        If _bAltVda = False AndAlso Convert.ToDecimal(PrecocompraTextBox.Text) <> _drPesquisa.Item("VALOR_COMPRA") Then
                            ' Here the result is the new cost over the old minus 100: an old cost
                            ' of 10.00 and a new cost of 12.00 give (1200 / 10) - 100 = 20.00.
                            dValor = objAUX.FormatDec(((Convert.ToDecimal(PrecocompraTextBox.Text) * 100) / _drPesquisa.Item("VALOR_COMPRA")) - 100, 2, True)
                        Else
                            dValor = 0.00
                        End If
                        ' One promotion statement for the current store replaces the command text.
                        _oComando.CommandText = ProPublicas.AtualizaPromocao(_drPesquisa.Item("COD_PRODUTO").ToString, sCodLoja, _oComando.Connection, dValor)
                        If _oComando.CommandText <> String.Empty Then
                            bResult = _oAdo.GenericExecSqlNonQuery(_oComando, False, False, True, True)
                        End If
                        If Not bResult Then
                            MessageBox.Show(Me, "Não Foi Possivel Atualizar Produto Na Promoção!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            bResult = True
                        End If
                    End If
                End If

            End If

            ' Reached with bResult False when the update failed or the multi-store confirmation
            ' was declined.
            If Not bResult Then
                MessageBox.Show(Me, "Produto Não Atualizado.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                If bMultiloja Then
                    ' For each chosen store, the product is inserted where VerificaProduto reports
                    ' it absent, and an occurrence is logged whether or not an insert ran.
                    For x As Integer = 0 To _frmLoja.arrCodLojas.Count - 1
                        If Not VerificaProduto(Trim(_frmLoja.arrCodLojas(x)), CodigoTextBox.Text) Then

                            ' The parameters are cleared and rebuilt for the insert, so the update
                            ' parameters no longer exist once the first absent store is handled.
                            _oComando.CommandText = StringConexao.InserirProduto("E"c)
                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODLOJA", Trim(_frmLoja.arrCodLojas(x)))
                                .AddWithValue("@CODPRODUTO", Trim(CodigoTextBox.Text))
                                .AddWithValue("@DTACOMPRA", _sData)
                                .AddWithValue("@DTAATUAL", _sData)
                                ' Validity is DBNull when CToD yields Date.MinValue; otherwise it
                                ' is the CToS string of the box.
                                .AddWithValue("@DTAVALIDADE", IIf(_oData.CToD(ValidoTEditData.Text) = Date.MinValue, DBNull.Value, _oData.CToS(ValidoTEditData.Text)))
                                .AddWithValue("@FLAGMAXIMO", MaxSimNaoLabel.Text)
                                .AddWithValue("@EMBALAGEM", Val(EmbalagemTextBox.Text.Replace(".", "").Replace(",", ".")))
                                .AddWithValue("@CONVERSOR", IIf(EntradaTextBox.Text.ToUpper = "X", 1, 0))
                                .AddWithValue("@PORCENTODESCONTO", Val(DescontoTextBox.Text.Replace(".", "").Replace(",", ".")))
                                .AddWithValue("@MARGEM", Val(MargemTextBox.Text.Replace(".", "").Replace(",", ".")))
                                .AddWithValue("@DESCONTOMAXIMO", Val(MaximoTextBox.Text.Replace(".", "").Replace(",", ".")))
                                .AddWithValue("@STATUSPRODUTO", "A")
                                .AddWithValue("@VALORPRCAN", Val("0.00"))
                                .AddWithValue("@VALORVENDA", Val(PrecoVendaTextBox.Text.Replace(".", "").Replace(",", ".")))
                                .AddWithValue("@VALORDESCONTO_1", Val(ValorDescontoTextBox.Text.Replace(".", "").Replace(",", ".")))
                                .AddWithValue("@VALORCOMPRA", Val(PrecocompraTextBox.Text.Replace(".", "").Replace(",", ".")))
                                .AddWithValue("@CODENDERECO", GetCodTab(EnderecoComboBox.Text, "ENDERECO", DBNull.Value, Nothing))
                                ' New store rows start with D in all four curve fields, status A,
                                ' zero @VALORPMU and @QTADEMANDACALCULADA, and DBNull pending
                                ' quantities; most dates are stamped with _sData.
                                .AddWithValue("@CURVAABCQ", "D")
                                .AddWithValue("@CURVAABCv", "D")
                                .AddWithValue("@CURVARANKQ", "D")
                                .AddWithValue("@CURVARANKV", "D")
                                .AddWithValue("@DTAESTZR", _sData)
                                .AddWithValue("@DTAULTIMACOMPRA", _sData)
                                .AddWithValue("@DTAULTIMAENTRADA", _sData)
                                .AddWithValue("@DTAULTIMAVENDA", _sData)
                                .AddWithValue("@FLAGCONTROLE", IIf(ControleCheckBox.Checked, "S", "N"))
                                .AddWithValue("@FLGMARGEM", IIf(MargemCheckBox.Checked, "S", "N"))
                                .AddWithValue("@FLAGENDERECO", EndSimNaoLabel.Text)
                                .AddWithValue("@QTADEMANDACALCULADA", Val("0.00"))
                                .AddWithValue("@QTADEMANDAINFORMADA", Val(DinformadaTextBox.Text.Replace(".", "").Replace(",", ".")))
                                .AddWithValue("@QTAEMPE", DBNull.Value)
                                .AddWithValue("@QTAFALTA", DBNull.Value)
                                .AddWithValue("@QTAESTOQUE", Val(EstoqueTextBox.Text.Replace(".", "").Replace(",", ".")))
                                .AddWithValue("@QTAESTOQUEMINIMO", Val(MinimoTextBox.Text.Replace(".", "").Replace(",", ".")))
                                .AddWithValue("@QTAPENDENTE", DBNull.Value)
                                .AddWithValue("@VALORPMU", Val("0.00"))
                                .AddWithValue("@CODMED", GetCodTab(ComplComboBox.Text, "MEDIDA", DBNull.Value, Nothing))
                                .AddWithValue("@DTAULT", _sData)
                                .AddWithValue("@DTAVLRVENDA", _sData)
                                If EtiquetaComboBox.SelectedIndex = 1 OrElse EtiquetaComboBox.Text = "" Then
                                    .AddWithValue("@IMPRIME", "N")
                                Else
                                    .AddWithValue("@IMPRIME", "S")
                                End If
                                .AddWithValue("@CODLOTE", DBNull.Value)
                                .AddWithValue("@FLAGKIT", IIf(KitCheckBox.Checked, "S", "N"))

                                ' _bAltVda, set during the update when the sale price changed,
                                ' decides whether the new row records the current time and the
                                ' loaded price as its change history, or copies the loaded
                                ' history.
                                If _bAltVda Then
                                    .AddWithValue("@DTAALTERACAOVENDA", DateTime.Now)
                                    .AddWithValue("@VALORVENDAANTERIOR", _drPesquisa.Item("VALOR_VENDA").ToString)
                                Else
                                    .AddWithValue("@DTAALTERACAOVENDA", _drPesquisa.Item("DTA_ALTERACAO_VENDA"))
                                    .AddWithValue("@VALORVENDAANTERIOR", _drPesquisa.Item("VALOR_VENDA_ANTERIOR").ToString)
                                End If

                            End With

                            ' The loop moves on to logging whatever this call returns.
                            _oAdo.GenericExecSqlNonQuery(_oComando, False, False, True, True)
                        End If
                        ' VerTela supplies the screen summary; the log is written once per chosen
                        ' store, under that store's code.
                        Util.Registra_Ocor("Alterações Efetuadas (MULTILOJA): " & vbCrLf & VerTela(), _sData, _frmLoja.arrCodLojas(x), "P", Trim(CodigoTextBox.Text), sUser, Nothing)
                    Next
                Else
                    ' Single-store log entry, recorded under sCodLoja.
                    Util.Registra_Ocor("Alterações Efetuadas: " & vbCrLf & VerTela(), _sData, Trim(sCodLoja.ToString), "P", Trim(CodigoTextBox.Text), sUser, Nothing)
                End If
            End If

        Catch ex As Exception
            ' Any exception, including conversion errors from Convert.ToDecimal on the price
            ' boxes, ends the save with this message; statements already executed are not undone
            ' here.
            MessageBox.Show(Me, ex.Message, "Erro UpdatePro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Closes the waiting alert on every exit path.
            FechaShow(_oMsg)
        End Try
    End Sub

End Class
