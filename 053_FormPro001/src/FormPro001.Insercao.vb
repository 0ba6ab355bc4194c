' Inserts a new product from the form's fields into the main store and every other registered
' store, and snapshots the form's field values into one string. Insert shows a wait alert, then
' loads the store list into ProPublicas.dtLoja. It picks the primary store, reads that store's ABC
' curve and fills one parameter set from the form. After a duplicate-code check it runs the insert
' for the primary store, then reuses the same parameters for each remaining store, changing only
' the store code and status. LerTabela is independent of Insert and only reads controls into
' _sTabela.
Imports Conexao
Imports Almevik

Partial Public Class FormPro001
    Inherits System.Windows.Forms.Form

#Region "Métodos"

    ''' <summary>
    ''' Returns the success flag of the last SQL execution performed. Exit Function on a duplicate
    ''' code leaves the function's own return value at its default of False. Any exception is
    ''' rewrapped with an "Insert" prefix, and the alert is closed in Finally on every path.
    ''' </summary>
    Private Function Insert() As Boolean

        Dim _scomando As String = New String(String.Empty)
        Dim scomando1 As String = New String(String.Empty)
        Dim scomando2 As String = New String(String.Empty)
        Dim _sCommand As String = New String(String.Empty)
        Dim _bCommand As Boolean

        Dim _Loja As String = New String(String.Empty)
        Dim _sMultLoja As String = New String(String.Empty)
        Dim _sCurvaQ As String = New String(String.Empty)
        Dim _sCurvaV As String = New String(String.Empty)

        ' dt receives the Produto_Basico lookup, and _dtProdLoja is filled by VerificaCodigo with
        ' the existing product row when the code is already taken.
        Dim dt As DataTable = New DataTable
        Dim _dtProdLoja As DataTable = New DataTable
        Dim _dtCurva As DataTable = New DataTable
        Dim _dtLoja As DataTable = New DataTable

        ' A fresh command object per call, so parameters and command text from an earlier insert
        ' or lookup are not carried into this one.
        _oComando = New GenericCommand

        Try
            _bCommand = False

            Auxiliares.Auxiliar.FechaShow(_oMsg)

            ' Any previous alert is closed first, so only one wait window is open; the explicit
            ' Refresh calls paint it before the blocking database work starts on the UI thread.
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Aguarde . . "
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            System.Threading.Thread.Sleep(500)

            ' One date value is computed once and reused for every date parameter and for the
            ' occurrence log, so all stamps of this insert match.
            _sData = _oData.DToST(Util.PegaData, False)

            _oComando.Connection() = GenericCommand.GenericConnection
            _oComando.CommandText = StringConexao.Loja(String.Empty)

            ' The store list is replaced in shared ProPublicas state; the per-store loop below
            ' iterates this table after the primary insert.
            ProPublicas.dtLoja = New DataTable
            _oAdo.GenericReadSql(ProPublicas.dtLoja, _oComando, "Loja")

            With _oComando.Parameters
                .Clear()

                ' Primary store: the company's own store in single-store mode, otherwise the first
                ' store the user selected in _frmLoja.
                If Not ProPublicas.bMultiloja Then
                    _Loja = Trim(Auxiliares.Publicas.drEmpresa.Item("COD_LOJA").ToString)
                Else
                    _Loja = _frmLoja.arrCodLojas(0)
                End If

                _oComando.CommandText = CommandProduto.Curva(_Loja)
                ' Both curves default to "D" and are overridden only by non-empty VALOR/QTD values
                ' from the first row of the store's curve query; a failed or empty read keeps "D".
                _sCurvaQ = "D" : _sCurvaV = "D"

                If _oAdo.GenericReadSql(_dtCurva, _oComando, "Curva") Then
                    If _dtCurva.Rows.Count > 0 Then
                        If Not _dtCurva.Rows(0).Item("VALOR").ToString = String.Empty Then _sCurvaV = _dtCurva.Rows(0).Item("VALOR").ToString
                        If Not _dtCurva.Rows(0).Item("QTD").ToString = String.Empty Then _sCurvaQ = _dtCurva.Rows(0).Item("QTD").ToString
                    End If
                End If

                ' From here every parameter is shared by the duplicate check, the base/store
                ' inserts and the stock-info insert, so the names must match what the
                ' StringConexao SQL expects.
                .AddWithValue("@CODLOJA", _Loja)
                .AddWithValue("@CODPRODUTO", Trim(CodigoTextBox.Text))
                .AddWithValue("@CODLINHA", ProPublicas.GetCodTab(LinhaComboBox.Text, "LINHA", DBNull.Value))
                .AddWithValue("@CODATRIBUTO1", ProPublicas.GetCodTab(Atributo1ComboBox.Text, "ATRIBUTO1", DBNull.Value))
                .AddWithValue("@CODATRIBUTO2", ProPublicas.GetCodTab(Atributo2ComboBox.Text, "ATRIBUTO2", DBNull.Value))
                ' Blank manufacturer text sends an empty string rather than DBNull; otherwise the
                ' code held in _sCodFab (set elsewhere in the form) is sent.
                .AddWithValue("@CODFABRICANTE", IIf(Trim(FabricanteTextBox.Text) = "", String.Empty, _sCodFab))
                .AddWithValue("@CODGRUPO", ProPublicas.GetCodTab(GrupoComboBox.Text, "GRUPO", DBNull.Value))
                .AddWithValue("@CODTIPO", ProPublicas.GetCodTab(TipoComboBox.Text, "TIPO", DBNull.Value))
                .AddWithValue("@DSCUNIDADE", ProPublicas.GetCodTab(UnidadeComboBox.Text, "UNIDADE", DBNull.Value))
                .AddWithValue("@NOMEPRODUTO", Auxiliares.Publicas.objAUX.TiraAcento(DescricaoTextBox.Text))
                .AddWithValue("@NOMETECNICO", Auxiliares.Publicas.objAUX.TiraAcento(TecnicaTextBox.Text))
                .AddWithValue("@DTACOMPRA", _sData)
                .AddWithValue("@DTAATUAL", _sData)
                ' CToD yielding the default Date value (midnight) is treated as "no expiry" and
                ' sent as DBNull; any other value is sent in CToS format.
                .AddWithValue("@DTAVALIDADE", IIf(_oData.CToD(ValidoTEditData.Text) = #12:00:00 AM#, DBNull.Value, _oData.CToS(ValidoTEditData.Text)))
                .AddWithValue("@FLAGKIT", IIf(KitCheckBox.Checked, "S", "N"))
                .AddWithValue("@FLAGCONTROLE", IIf(ControleCheckBox.Checked, "S", "N"))
                .AddWithValue("@FLAGMAXIMO", MaxSimNaoLabel.Text)
                ' Numeric text is in the pt-BR format: dots (thousands) are removed and the comma
                ' becomes a decimal point so Val can parse it, e.g. "1.234,56" -> "1234.56" ->
                ' 1234.56. Empty text gives 0.
                .AddWithValue("@EMBALAGEM", Val(EmbalagemTextBox.Text.Replace(".", "").Replace(",", ".")))
                ' The entry field is a marker: "x" or "X" stores 1, anything else 0.
                .AddWithValue("@CONVERSOR", IIf(EntradaTextBox.Text.ToUpper = "X", 1, 0))
                .AddWithValue("@PORCENTODESCONTO", Val(DescontoTextBox.Text.Replace(".", "").Replace(",", ".")))
                .AddWithValue("@MARGEM", Val(MargemTextBox.Text.Replace(".", "").Replace(",", ".")))
                .AddWithValue("@DESCONTOMAXIMO", Val(MaximoTextBox.Text.Replace(".", "").Replace(",", ".")))
                ' The primary store's row is always active ("A"); the loop below replaces this
                ' parameter for the other stores.
                .AddWithValue("@STATUSPRODUTO", "A")
                .AddWithValue("@VALORPRCAN", Val("0.00"))
                .AddWithValue("@VALORVENDA", Val(PrecoVendaTextBox.Text.Replace(".", "").Replace(",", ".")))
                .AddWithValue("@VALORDESCONTO_1", Val(ValorDescontoTextBox.Text.Replace(".", "").Replace(",", ".")))
                .AddWithValue("@VALORCOMPRA", Val(PrecocompraTextBox.Text.Replace(".", "").Replace(",", ".")))
                .AddWithValue("@CODENDERECO", ProPublicas.GetCodTab(EnderecoComboBox.Text, "ENDERECO", DBNull.Value))

                ' The classification code comes from the row selected in _drClasfis, and only when
                ' the text box is not blank; otherwise NULL is stored.
                If Not Trim(ClassificacaoTextBox.Text) = String.Empty Then
                    If Not _drClasfis Is Nothing Then
                        .AddWithValue("@CODCLASSIFICACAO", _drClasfis.Item("COD_CLASSIFICACAO"))
                    Else
                        .AddWithValue("@CODCLASSIFICACAO", DBNull.Value)
                    End If
                Else
                    .AddWithValue("@CODCLASSIFICACAO", DBNull.Value)
                End If

                If Not CestTextBox.Text.Trim = String.Empty Then
                    .AddWithValue("@DSCCEST", CestTextBox.Text.Trim)
                Else
                    .AddWithValue("@DSCCEST", DBNull.Value)
                End If

                .AddWithValue("@CURVAABCQ", _sCurvaQ)
                .AddWithValue("@CURVAABCv", _sCurvaV)
                ' New products start with the curve rank 999999 and no purchase, entry or sale
                ' dates.
                .AddWithValue("@CURVARANKQ", "999999")
                .AddWithValue("@CURVARANKV", "999999")
                .AddWithValue("@DTAESTZR", _sData)
                .AddWithValue("@DTAULTIMACOMPRA", DBNull.Value)
                .AddWithValue("@DTAULTIMAENTRADA", DBNull.Value)
                .AddWithValue("@DTAULTIMAVENDA", DBNull.Value)
                .AddWithValue("@TRIBUTACAO", Val(Trim(TributacaoTextBox.Text).Replace(".", "").Replace(",", ".")))
                .AddWithValue("@FLAGENDERECO", EndSimNaoLabel.Text)
                .AddWithValue("@QTADEMANDACALCULADA", Val("0.00"))
                .AddWithValue("@QTADEMANDAINFORMADA", Val(DinformadaTextBox.Text.Replace(".", "").Replace(",", ".")))
                .AddWithValue("@QTAEMPE", DBNull.Value)
                .AddWithValue("@QTAFALTA", DBNull.Value)
                .AddWithValue("@QTAESTOQUE", Val(EstoqueTextBox.Text.Replace(".", "").Replace(",", ".")))
                .AddWithValue("@QTAESTOQUEMINIMO", Val(MinimoTextBox.Text.Replace(".", "").Replace(",", ".")))
                .AddWithValue("@QTAPENDENTE", DBNull.Value)
                ' Unit cost is the purchase price divided by the package quantity, both parsed as
                ' above, e.g. 120,00 / 12 = 10.
                .AddWithValue("@VALORPMU", Val(PrecocompraTextBox.Text.Replace(".", "").Replace(",", ".")) _
                                                        / Val(EmbalagemTextBox.Text.Replace(".", "").Replace(",", ".")))
                .AddWithValue("@VALORIPI", Val(IpiTextBox.Text.Replace(".", "").Replace(",", ".")))
                .AddWithValue("@CODMED", ProPublicas.GetCodTab(LinhaComboBox.Text, "MEDIDA", DBNull.Value))
                .AddWithValue("@DTAULT", _sData)
                .AddWithValue("@QTAINFO", Val(ComplTextBox.Text.Replace(".", "").Replace(",", ".")))
                .AddWithValue("@FLAGARRED", IIf(ArredCheckBox.Checked, "S", "N"))
                .AddWithValue("@FLAGPROPRIO", IIf(ProprioCheckBox.Checked, "S", "N"))
                .AddWithValue("@DTAVLRVENDA", _sData)

                ' Label printing is off when the second option (index 1) is chosen or nothing is
                ' chosen; any other choice prints.
                If EtiquetaComboBox.SelectedIndex = 1 OrElse EtiquetaComboBox.Text = "" Then
                    .AddWithValue("@IMPRIME", "N")
                Else
                    .AddWithValue("@IMPRIME", "S")
                End If

                .AddWithValue("@CODLOTE", DBNull.Value)
                .AddWithValue("@FLGMARGEM", IIf(MargemCheckBox.Checked, "S", "N"))
                .AddWithValue("@FLGREDUCAO", IIf(ReducaoCheckBox.Checked, "S", "N"))
                .AddWithValue("@DSCOBSERVACAO", ObservacaoTextBox.Text.Trim)
                .AddWithValue("@CODLARGURA", ProPublicas.GetCodTab(LarguraComboBox.Text, "MEDIDA", DBNull.Value))
                .AddWithValue("@NROLARGURA", Val(LarguraTextBox.Text.Replace(".", "").Replace(",", ".")))
                .AddWithValue("@CODALTURA", ProPublicas.GetCodTab(AlturaComboBox.Text, "MEDIDA", DBNull.Value))
                .AddWithValue("@NROALTURA", Val(AlturaTextBox.Text.Replace(".", "").Replace(",", ".")))
                .AddWithValue("@CODCOMPRIMENTO", ProPublicas.GetCodTab(ComprimentoComboBox.Text, "MEDIDA", DBNull.Value))
                .AddWithValue("@NROCOMPRIMENTO", Val(ComprimentoTextBox.Text.Replace(".", "").Replace(",", ".")))
                .AddWithValue("@CODTUSS", TussTextBox.Text.Trim)
                .AddWithValue("@CODLOJAREMOTA", ProPublicas.GetCodTab(RemotaComboBox.Text, "LOJA", DBNull.Value))
                .AddWithValue("@DTAALTERACAOVENDA", DBNull.Value)
                .AddWithValue("@FLAGFIDELIDADE", IIf(FidelidadeCheckBox.Checked, "S", "N"))

            End With

            ' The same parameters are first used to look for an existing base product row.
            _oComando.CommandText = StringConexao.Produto_Basico

            ' The duplicate check uses the company store code. When the code is free, the base
            ' ("B") record is inserted only if the lookup found no existing row, and the store
            ' ("E") record is always inserted.
            If Not VerificaCodigo(Trim(CodigoTextBox.Text), Trim(Auxiliares.Publicas.drEmpresa.Item("COD_LOJA").ToString), _dtProdLoja) Then
                ' Verifica Se Existe Outro Produto Cadastrado Antes de Salvar
                If _oAdo.GenericReadSql(dt, _oComando, "Produto") AndAlso dt.Rows.Count > 0 Then
                    _oComando.CommandText = StringConexao.InserirProduto("E")
                Else
                    _oComando.CommandText = StringConexao.InserirProduto("B") & StringConexao.InserirProduto("E")
                End If

                ' Faz o Insert Para Gerar Informação de Estoque
                ' Verifica Se o Produto Tem Estoque
                If Convert.ToDecimal(EstoqueTextBox.Text) > 0 Then
                    _oComando.CommandText += StringConexao.Insert_Info_Estoque(Trim(CodigoTextBox.Text), "P", "E", Convert.ToDecimal(EstoqueTextBox.Text), "A", _
                                                                            ProPublicas.sUser, _
                                                                            Trim(Auxiliares.Publicas.drEmpresa.Item("COD_LOJA").ToString), 1) + vbNewLine
                End If
            Else
                ' The alert is closed before the message box so it does not stay over the dialog;
                ' the message names the main product when the code is registered as an
                ' alternative.
                Auxiliares.Auxiliar.FechaShow(_oMsg)
                If Not _dtProdLoja.Rows(0).Item("COD_ALTERNATIVO").ToString = String.Empty Then
                    MessageBox.Show(Me, "Código de Produto já Cadastrado Como Alternativo Para o Produto " & _dtProdLoja.Rows(0).Item("COD_PROD_ALTERNATIVO").ToString & " !", _
                                    "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show(Me, "Código de Produto já Cadastrado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                Exit Function
            End If

            ' The primary batch runs once with all parameters prepared above.
            _oUtil.RetornParametros(_oComando)
            _bCommand = _oAdo.GenericExecSqlNonQuery(_oComando, True)

            If ProPublicas.dtLoja.Rows.Count > 0 Then
                For i As Integer = 0 To ProPublicas.dtLoja.Rows.Count - 1
                    ' Every store except the primary one gets its own store row. In multi-store
                    ' mode each is active ("A"); otherwise it starts as "E" and becomes "A" only
                    ' if its code appears among the selected stores.
                    If Not ProPublicas.dtLoja.Rows(i).Item("COD_LOJA").ToString = _Loja Then
                        If ProPublicas.bMultiloja Then
                            _sMultLoja = "A"
                        Else
                            _sMultLoja = "E"
                            For a As Integer = 0 To _frmLoja.arrCodLojas.Count - 1
                                If _frmLoja.arrCodLojas(a) = Trim(ProPublicas.dtLoja.Rows(i).Item("COD_LOJA").ToString) Then
                                    _sMultLoja = "A"
                                    Exit For
                                End If
                            Next
                        End If
                        With _oComando.Parameters
                            ' Only store code and status change per store; removing and re-adding
                            ' them keeps the rest of the parameter set intact for reuse.
                            .RemoveAt("@CODLOJA")
                            .RemoveAt("@STATUSPRODUTO")

                            .AddWithValue("@CODLOJA", Trim(ProPublicas.dtLoja.Rows(i).Item("COD_LOJA").ToString))
                            .AddWithValue("@STATUSPRODUTO", _sMultLoja)
                        End With
                        ' Only the store ("E") insert runs here, since the base row was written
                        ' with the primary batch.
                        _oComando.CommandText = StringConexao.InserirProduto("E") + vbNewLine

                        ' Faz o Insert Para Gerar Informação de Estoque
                        ' Verifica Se o Produto Tem Estoque
                        If Convert.ToDecimal(EstoqueTextBox.Text) > 0 Then
                            _oComando.CommandText += StringConexao.Insert_Info_Estoque(Trim(CodigoTextBox.Text), "P", "E", Convert.ToDecimal(EstoqueTextBox.Text), "A", _
                                                                                    ProPublicas.sUser, _
                                                                                    Trim(ProPublicas.dtLoja.Rows(i).Item("COD_LOJA").ToString), 1) + vbNewLine
                        End If
                        ' Each execution overwrites _bCommand, so the reported result is that of
                        ' the last store processed, or of the primary batch when there are no
                        ' other stores.
                        _bCommand = _oAdo.GenericExecSqlNonQuery(_oComando)
                    End If
                Next
            End If

            If Not _bCommand Then
                MessageBox.Show(Me, "Cadastro de Produto Não Realizado, Tente Novamente ou Entre em Contato com o Suporte!", _
                                    "Atenção", _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Information, _
                                    MessageBoxDefaultButton.Button1)
            Else

                ' In reception mode, saving the product that the reception asked for marks it as
                ' saved.
                If _bRecepcao AndAlso _strRecepcao.sCodPrd.Trim = CodigoTextBox.Text.Trim Then _bSalva = True

                ' One occurrence is logged per selected store in multi-store mode, otherwise one
                ' for the company store.
                If ProPublicas.bMultiloja Then
                    For _iCodLoja As Integer = 0 To _frmLoja.arrCodLojas.Count - 1
                        _oUtil.Registra_Ocor("Cadastramento do Produto (MULTILOJA) " & DescricaoTextBox.Text & _
                                         " Com Estoque " & EstoqueTextBox.Text, _sData, _
                                         _frmLoja.arrCodLojas(_iCodLoja).ToString, "P", Trim(CodigoTextBox.Text), ProPublicas.sUser)

                    Next
                Else
                    _oUtil.Registra_Ocor("Cadastramento do Produto " & DescricaoTextBox.Text & _
                                             " Com Estoque " & EstoqueTextBox.Text, _sData, _
                                             Trim(Auxiliares.Publicas.drEmpresa.Item("COD_LOJA").ToString), "P", Trim(CodigoTextBox.Text), ProPublicas.sUser)

                End If

                ' Habilita os botões
                HabButton(True)

                ' The form is reloaded from the database so the displayed values are those
                ' actually stored; the code box is then locked and insert mode is left.
                If PesquisaProd() Then
                    preenche(_drPesquisa, Nothing)
                Else
                    MessageBox.Show(Me, "Produto Não Encontrado.", "Atençao", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                ' Não deixa o código ser alterado
                CodigoTextBox.Enabled = False
                _bInserir = False
            End If

        Catch ex As Exception
            Throw New Exception("Insert " & vbNewLine & ex.Message)
        Finally
            Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try

        Return _bCommand
    End Function

    ''' <summary>
    ''' Builds a single string from the trimmed values of the editable controls in a fixed order.
    ''' Check boxes contribute "True" or "False" via Trim, so two snapshots match only when every
    ''' field and check state is the same.
    ''' </summary>
    Private Sub LerTabela()

        _sTabela = Trim(Atributo1ComboBox.Text) + _
                Trim(Atributo2ComboBox.Text) + _
                Trim(ClassificacaoTextBox.Text) + _
                Trim(CodigoTextBox.Text) + _
                Trim(ControleCheckBox.Checked) + _
                Trim(DcalculadaTextBox.Text) + _
                Trim(DinformadaTextBox.Text) + _
                Trim(DescontoTextBox.Text) + _
                Trim(DescricaoTextBox.Text) + _
                Trim(EmbalagemTextBox.Text) + _
                Trim(EnderecoComboBox.Text) + _
                Trim(EstoqueTextBox.Text) + _
                Trim(EtiquetaComboBox.Text) + _
                Trim(EntradaTextBox.Text) + _
                Trim(GrupoComboBox.Text) + _
                Trim(KitCheckBox.Checked) + _
                Trim(LinhaComboBox.Text) + _
                Trim(MargemTextBox.Text) + _
                Trim(MaximoTextBox.Text) + _
                Trim(MaxSimNaoLabel.Text) + _
                Trim(MinimoTextBox.Text) + _
                Trim(PrecocompraTextBox.Text) + _
                Trim(PrecoVendaTextBox.Text) + _
                Trim(TecnicaTextBox.Text) + _
                Trim(TipoComboBox.Text) + _
                Trim(UnidadeComboBox.Text) + _
                Trim(ValidoTEditData.Text) + _
                Trim(ValorDescontoTextBox.Text) + _
                Trim(ArredCheckBox.Checked) + _
                Trim(ProprioCheckBox.Checked) + _
                Trim(ComplTextBox.Text) + _
                Trim(ComplComboBox.Text) + _
                Trim(EndSimNaoLabel.Text) + _
                Trim(MargemCheckBox.Checked) + _
                Trim(ReducaoCheckBox.Checked) + _
                Trim(ObservacaoTextBox.Text) + _
                Trim(CestTextBox.Text) + _
                Trim(TussTextBox.Text)

        ' The manufacturer code is included only when the manufacturer text is filled, while the
        ' classification code is included whenever a classification row is held, regardless of the
        ' text box.
        If Not Trim(FabricanteTextBox.Text) = String.Empty Then _sTabela += _sCodFab
        If Not _drClasfis Is Nothing Then _sTabela += _drClasfis.Item("COD_CLASSIFICACAO")

        ' The dimension values, their units and the loyalty flag are appended last; the order must
        ' stay the same wherever snapshots are compared.
        _sTabela += Trim(AlturaTextBox.Text) + _
            Trim(AlturaComboBox.Text) + _
            Trim(LarguraTextBox.Text) + _
            Trim(LarguraComboBox.Text) + _
            Trim(ComprimentoTextBox.Text) + _
            Trim(ComprimentoComboBox.Text) + _
            Trim(FidelidadeCheckBox.Checked)

    End Sub


#End Region

End Class
