' Partial form code that bulk-edits every product in a selection, checks whether a product code is
' already taken, writes forced inventory records per store, fills the form's combo boxes, and sets
' focus and the store code as the form opens and closes. Altera_Selecao compares each field on
' screen with the row in _drPesquisa and asks the user about each difference. On a Yes it runs an
' update built by CommandProduto against the selection in _oSele, through the shared _oComando and
' _oAdo, and logs each success with Registra_Ocor. Altera_Selecao rewrites the shared
' ProPublicas.sCodLoja, and FormPro001_FormClosing puts back the value kept in _sCodAux. Codigo
' and the multi-store branch of ForcaInventario reuse the same _oComando and replace its
' CommandText before each read.
Imports Conexao.Util
Imports Conexao.ADOSeven

Imports Conexao
Imports ZenreRa
Imports Almevik

Partial Public Class FormPro001
    Inherits System.Windows.Forms.Form

    '--- instãncia das class de ações

    '---Retorno automático

    Private Sub Altera_Selecao()
        ' Altera_Selecao does nothing unless VerSelecaoBasica passes. It then runs nine
        ' independent blocks (line, attribute 1, attribute 2, unit, manufacturer, group, type,
        ' NCM, maximum discount). Each block compares, asks with No as the default button, builds
        ' and executes an update, and then either warns or logs. A decline or a failed execution
        ' in one block does not stop the later ones. sCodLoja starts empty, takes
        ' ProPublicas.sCodLoja at the first block that needs it, and keeps that code for the later
        ' log entries.
        Dim sCodLoja As String = String.Empty
        Dim sStringProd As String = String.Empty
        Dim sStringGrup As String = String.Empty
        Dim sStringOcor As String = String.Empty
        Dim check As Boolean = False
        Try
            ' row and _drPesquisa point to the same DataRow, and later blocks read it through
            ' either name.
            Dim row As DataRow
            row = _drPesquisa

            If VerSelecaoBasica() Then
                ' The date string is computed once, so every Registra_Ocor call in this run logs
                ' the same _sData.
                _sData = _oData.DToST(PegaData(), False)

                '----- Alterar Linha
                If _drPesquisa.Item("COD_LINHA_PRODUTO").ToString() <> ProPublicas.GetCodTab(LinhaComboBox.Text, "LINHA", "", Nothing) Then
                    ' The test above passes an empty string as GetCodTab's third argument, while
                    ' the update below passes DBNull.Value in that place.
                    If MessageBox.Show(Me, "Alterar Linha Para Todos os Produtos da Mesma Seleção ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        _oComando.CommandText = CommandProduto.Altera_Linha(ProPublicas.GetCodTab(LinhaComboBox.Text, "LINHA", DBNull.Value, Nothing), _oSele)
                        ' A False result only shows the warning and skips Registra_Ocor, so a
                        ' failed change leaves no log entry.
                        If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) = False Then
                            MessageBox.Show(Me, "Linha Não Alterada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Else
                            ' sStringProd is handed with _oSele to RetornaSelecao and is then
                            ' appended after a CR LF to the log text.
                            StringConexao.RetornaSelecao(sStringProd, _oSele, False)
                            If sCodLoja = String.Empty Then
                                sCodLoja = ProPublicas.sCodLoja
                            End If
                            ' The log text carries the code read from _drPesquisa, which by the
                            ' test above differs from the code of the chosen combo text. "P" and
                            ' the trimmed product code go to Registra_Ocor along with the current
                            ' user.
                            Registra_Ocor("Alterada Linha " & _drPesquisa.Item("COD_LINHA_PRODUTO").ToString() & " Para Todos os Produtos da Seleção  " & Chr(13) & Chr(10) & sStringProd, _sData, sCodLoja, "P", Trim(CodigoTextBox.Text), ProPublicas.sUser, Nothing)
                        End If
                    End If
                End If

                ' Attribute 1, attribute 2, unit, group and type repeat the same compare, confirm,
                ' update and log steps as the line block, each with its own GetCodTab table name
                ' and CommandProduto builder.
                If _drPesquisa.Item("COD_ATRIBUTO_1").ToString() <> ProPublicas.GetCodTab(Atributo1ComboBox.Text, "ATRIBUTO1", "", Nothing) Then
                    If MessageBox.Show(Me, "Alterar Atributo 1 Para Todos os`Produtos da Mesma Seleção?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        _oComando.CommandText = CommandProduto.Altera_Atributo1(ProPublicas.GetCodTab(Atributo1ComboBox.Text, "ATRIBUTO1", DBNull.Value, Nothing), _oSele)
                        If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) = False Then
                            MessageBox.Show(Me, "Atributo 1 Não Alterado.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Else
                            StringConexao.RetornaSelecao(sStringProd, _oSele, False)
                            If sCodLoja = String.Empty Then
                                sCodLoja = ProPublicas.sCodLoja
                            End If
                            Registra_Ocor("Alterado Atributo 1 " & _drPesquisa.Item("COD_ATRIBUTO_1").ToString() & " Para Todos os Produtos da Seleção" & Chr(13) & Chr(10) & sStringProd, _sData, sCodLoja, "P", Trim(CodigoTextBox.Text), ProPublicas.sUser, Nothing)
                        End If
                    End If
                End If

                If _drPesquisa.Item("COD_ATRIBUTO_2").ToString() <> ProPublicas.GetCodTab(Atributo2ComboBox.Text, "ATRIBUTO2", "", Nothing) Then
                    If MessageBox.Show(Me, "Alterar Atributo 2 Para Todos os Produtos da Mesma Seleção?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        _oComando.CommandText = CommandProduto.Altera_Atributo2(ProPublicas.GetCodTab(Atributo2ComboBox.Text, "ATRIBUTO2", DBNull.Value, Nothing), _oSele)
                        If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) = False Then
                            MessageBox.Show(Me, "Atributo 2 Não Alterado.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Else
                            StringConexao.RetornaSelecao(sStringProd, _oSele, False)
                            If sCodLoja = String.Empty Then
                                sCodLoja = ProPublicas.sCodLoja
                            End If
                            Registra_Ocor("Alterado Atributo 2 " & _drPesquisa.Item("COD_ATRIBUTO_2").ToString() & " Para Todos os Produtos da Seleção" & Chr(13) & Chr(10) & sStringProd, _sData, sCodLoja, "P", Trim(CodigoTextBox.Text), ProPublicas.sUser, Nothing)
                        End If
                    End If
                End If

                If _drPesquisa.Item("COD_UNIDADE").ToString() <> ProPublicas.GetCodTab(UnidadeComboBox.Text, "UNIDADE", "", Nothing) Then
                    If MessageBox.Show(Me, "Alterar  Unidade Para Todos os Produtos da Mesma Seleção ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        _oComando.CommandText = CommandProduto.Altera_Unidade(ProPublicas.GetCodTab(UnidadeComboBox.Text, "UNIDADE", DBNull.Value, Nothing), _oSele)
                        If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) = False Then
                            MessageBox.Show(Me, "Unidade Não Alterada.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Else
                            StringConexao.RetornaSelecao(sStringProd, _oSele, False)
                            If sCodLoja = String.Empty Then
                                sCodLoja = ProPublicas.sCodLoja
                            End If
                            Registra_Ocor("Alterada Unidade " & _drPesquisa.Item("COD_UNIDADE").ToString() & " Para Todos os Produtos da Seleção" & Chr(13) & Chr(10) & sStringProd, _sData, sCodLoja, "P", Trim(CodigoTextBox.Text), ProPublicas.sUser, Nothing)
                        End If
                    End If
                End If

                '----------------- Alterar Fabricante
                check = False
                ' When _sCodFab holds a code, that code is compared directly. Otherwise the code
                ' is looked up from the text box text. Example: _sCodFab = "12" and the row holds
                ' "12", so check stays False and no prompt appears whatever the text box shows.
                ' The update below always takes its code from FabricanteTextBox through GetCodTab.
                If _sCodFab <> String.Empty Then
                    If _drPesquisa.Item("COD_FABRICANTE").ToString() <> _sCodFab Then
                        check = True
                    Else
                        check = False
                    End If
                Else
                    If _drPesquisa.Item("COD_FABRICANTE").ToString() <> ProPublicas.GetCodTab(FabricanteTextBox.Text, "FABRICANTE", "", Nothing) Then
                        check = True
                    Else
                        check = False
                    End If
                End If
                ' check was reset to False before the tests above, so a value left from earlier in
                ' the method cannot trigger this prompt.
                If check = True Then
                    If MessageBox.Show(Me, "Alterar Fabricante Para Todos os Produtos da Mesma Seleção ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        _oComando.CommandText = CommandProduto.Altera_Fabricante(ProPublicas.GetCodTab(FabricanteTextBox.Text, "FABRICANTE", DBNull.Value, Nothing), _oSele)
                        If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) = False Then
                            MessageBox.Show(Me, "Fabricante Não Alterado.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Else
                            StringConexao.RetornaSelecao(sStringProd, _oSele, False)
                            If sCodLoja = String.Empty Then
                                sCodLoja = ProPublicas.sCodLoja
                            End If
                            Registra_Ocor("Alterado Fabricante " & _drPesquisa.Item("COD_Fabricante").ToString() & " Para Todos os Produtos da Seleção" & Chr(13) & Chr(10) & sStringProd, _sData, sCodLoja, "P", Trim(CodigoTextBox.Text), ProPublicas.sUser, Nothing)
                        End If
                    End If
                End If

                If _drPesquisa.Item("COD_GRUPO_PRODUTO").ToString() <> ProPublicas.GetCodTab(GrupoComboBox.Text, "GRUPO", "", Nothing) Then
                    If MessageBox.Show(Me, "Alterar Grupo Para Todos os Produtos da Mesma Seleção ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        _oComando.CommandText = CommandProduto.Altera_Grupo(ProPublicas.GetCodTab(GrupoComboBox.Text, "GRUPO", DBNull.Value, Nothing), _oSele)
                        If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) = False Then
                            MessageBox.Show(Me, "Grupo Não Alterado.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Else
                            StringConexao.RetornaSelecao(sStringProd, _oSele, False)
                            If sCodLoja = String.Empty Then
                                sCodLoja = ProPublicas.sCodLoja
                            End If
                            Registra_Ocor("Alterado Grupo " & _drPesquisa.Item("COD_GRUPO_PRODUTO").ToString() & " Para Todos os Produtos da Seleção " & Chr(13) & Chr(10) & sStringProd, _sData, sCodLoja, "P", Trim(CodigoTextBox.Text), ProPublicas.sUser, Nothing)
                        End If
                    End If
                End If

                '----- Alterar Tipo
                If _drPesquisa.Item("COD_TIPO_PRODUTO").ToString() <> ProPublicas.GetCodTab(TipoComboBox.Text, "TIPO", "", Nothing) Then
                    If MessageBox.Show(Me, "Alterar Tipo Para Todos os Produtos da Mesma Seleção ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        _oComando.CommandText = CommandProduto.Altera_Tipo(ProPublicas.GetCodTab(TipoComboBox.Text, "TIPO", DBNull.Value, Nothing), _oSele)
                        If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) = False Then
                            MessageBox.Show(Me, "Tipo Não Alterado.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Else
                            StringConexao.RetornaSelecao(sStringProd, _oSele, False)
                            If sCodLoja = String.Empty Then
                                sCodLoja = ProPublicas.sCodLoja
                            End If
                            Registra_Ocor("Alterado Tipo " & _drPesquisa.Item("COD_TIPO_PRODUTO").ToString() & " Para Todos os Produtos da Seleção" & Chr(13) & Chr(10) & sStringProd, _sData, sCodLoja, "P", Trim(CodigoTextBox.Text), ProPublicas.sUser, Nothing)
                        End If
                    End If
                End If

                ' The NCM test compares the box text with the stored description
                ' DSC_CLASSIFICACAO, not with a code.
                If ClassificacaoTextBox.Text <> row.Item("DSC_CLASSIFICACAO").ToString() Then
                    If MessageBox.Show(Me, "Alterar Ncm Para Todos os Produtos da Mesma Seleção ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        If sCodLoja = String.Empty Then
                            sCodLoja = ProPublicas.sCodLoja
                        End If
                        ' After this step, sCodLoja and ProPublicas.sCodLoja hold the same store
                        ' code, which the log entry below reports after "Loja:".
                        ProPublicas.sCodLoja = sCodLoja
                        ' The value written is the COD_CLASSIFICACAO of _drClasfis, not the box
                        ' text. A blank box or a missing _drClasfis sends an empty string to
                        ' Altera_Classificacao.
                        If Not Trim(ClassificacaoTextBox.Text) = String.Empty AndAlso Not _drClasfis Is Nothing Then
                            sStringOcor = _drClasfis.Item("COD_CLASSIFICACAO")
                        Else
                            sStringOcor = String.Empty
                        End If
                        _oComando.CommandText = CommandProduto.Altera_Classificacao(sStringOcor, _oSele)
                        If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) = False Then
                            MessageBox.Show(Me, "Ncm Não Alterada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Else
                            StringConexao.RetornaSelecao(sStringProd, _oSele, False)
                            If sCodLoja = String.Empty Then
                                sCodLoja = ProPublicas.sCodLoja
                            End If
                            ' The NCM log records the trimmed box text, that is, the description
                            ' as typed.
                            Registra_Ocor("Alterou Ncm " & ClassificacaoTextBox.Text.Trim() & " Para Todos os Produtos da Seleção  " & Chr(13) & Chr(10) & sStringProd & " Loja: " & ProPublicas.sCodLoja, _sData, sCodLoja, "P", Trim(CodigoTextBox.Text), ProPublicas.sUser, Nothing)
                        End If
                    End If

                End If

                '------ Registra Ocor do desconto máximo
                If MaximoTextBox.Text <> Auxiliares.Publicas.objAUX.FormatDec(row.Item("DESCONTO_MAXIMO").ToString(), ProPublicas.iCasasVlr, True) Then

                    ' The test above compares strings: the box text against DESCONTO_MAXIMO
                    ' formatted by FormatDec with ProPublicas.iCasasVlr places. The prompt
                    ' therefore appears whenever the text differs from that formatted form.
                    If MessageBox.Show(Me, "Alterar Desconto Máximo Para Todos os Produtos da Mesma Seleção ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        ' Multi-store mode with more than one store chosen in _frmLoja builds one
                        ' Altera_Maximo text per store into a single CommandText, which is run in
                        ' one call. Example: arrCodLojas = {"01", "02"} gives two concatenated
                        ' texts and leaves ProPublicas.sCodLoja = "02". Otherwise a single command
                        ' uses sCodLoja.
                        If ProPublicas.bMultiloja AndAlso _frmLoja.arrCodLojas.Count > 1 Then
                            ' CommandText is emptied first so that the &= below appends only this
                            ' run's store commands.
                            _oComando.CommandText = String.Empty
                            For x As Integer = 0 To _frmLoja.arrCodLojas.Count - 1
                                ' Each pass replaces ProPublicas.sCodLoja, so after this loop it
                                ' holds the last selected store code. That code is what the log
                                ' line below reports after "Loja:". FormPro001_FormClosing puts
                                ' back the value saved in _sCodAux.
                                ProPublicas.sCodLoja = _frmLoja.arrCodLojas(x)
                                ' Convert.ToDecimal throws on text that is not a number in the
                                ' current culture. The method then ends in the catch before this
                                ' block executes anything. The trimmed MaxSimNaoLabel text is
                                ' passed to every store's command.
                                _oComando.CommandText &= CommandProduto.Altera_Maximo(Convert.ToDecimal(MaximoTextBox.Text), _frmLoja.arrCodLojas(x), MaxSimNaoLabel.Text.Trim, _oSele)
                            Next
                        Else
                            If sCodLoja = String.Empty Then
                                sCodLoja = ProPublicas.sCodLoja
                            End If
                            ProPublicas.sCodLoja = sCodLoja
                            ' The same decimal conversion applies in the single-store branch, with
                            ' sCodLoja as the store.
                            _oComando.CommandText = CommandProduto.Altera_Maximo(Convert.ToDecimal(MaximoTextBox.Text), sCodLoja, MaxSimNaoLabel.Text.Trim, _oSele)
                        End If
                        If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) = False Then
                            MessageBox.Show(Me, "Desconto Máximo Não Alterada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Else
                            StringConexao.RetornaSelecao(sStringProd, _oSele, False)
                            ' In the multi-store branch sCodLoja can still be empty here, so it
                            ' takes ProPublicas.sCodLoja, which the loop left on the last store.
                            If sCodLoja = String.Empty Then
                                sCodLoja = ProPublicas.sCodLoja
                            End If
                            Registra_Ocor("Alterou Desconto Maximo " & MaximoTextBox.Text & " Para Todos os Produtos da Seleção  " & Chr(13) & Chr(10) & sStringProd & " Loja: " & ProPublicas.sCodLoja, _sData, sCodLoja, "P", Trim(CodigoTextBox.Text), ProPublicas.sUser, Nothing)
                        End If
                    End If

                End If

            End If
            ' Only the local reference is cleared; _drPesquisa still holds the row.
            row = Nothing

        Catch ex As Exception
            ' Any exception ends the remaining blocks. Updates that earlier blocks already
            ' executed stay applied.
            MessageBox.Show(Me, ex.Message, "Erro Alteracao_Selecao", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
    End Sub

    ''' <summary>
    ''' Codigo returns True only when the read succeeds and at least one row matches the trimmed
    ''' CodigoTextBox text. It then names the product from dsc_produto of the first row.
    ''' </summary>
    Private Function Codigo() As Boolean
        Dim dtProduto As New DataTable
        Try
            Codigo = False
            _oComando.CommandText = StringConexao.VerificaCodigo()
            With _oComando.Parameters
                ' _oComando is shared with the other methods, so its parameters are cleared first.
                ' Otherwise parameters left from an earlier command would be sent with this one.
                .Clear()
                .AddWithValue("@CODPRODUTO", Trim(CodigoTextBox.Text))
            End With
            ' AndAlso checks Rows.Count only after a successful read; a failed read yields False.
            Codigo = _oAdo.GenericReadSql(dtProduto, _oComando, "Barra", Nothing, True) AndAlso dtProduto.Rows.Count > 0
            If Codigo = True Then
                MessageBox.Show(Me, "Código já Utilizado Pelo Produto " & dtProduto.Rows.Item(0).Item("dsc_produto") & ".", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If
        Catch ex As Exception
            ' After an exception the message is shown and the function returns the False set at
            ' the start.
            MessageBox.Show(Me, ex.Message, "Barra", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
    End Function

    ''' <summary>
    ''' ForcaInventario returns False unless at least one store has a non-empty inventory number
    ''' from PegaNroInv; for such stores GravaInv writes the record.
    ''' </summary>
    Private Function ForcaInventario() As Boolean
        Dim sNInv As String = String.Empty
        Dim sLoja As String = String.Empty

        Try
            ForcaInventario = False

            If ProPublicas.bMultiloja Then
                ' ProPublicas.dtLoja is replaced by a new table before the read. If GenericReadSql
                ' fails, no store is processed and the result stays False.
                ProPublicas.dtLoja = New DataTable
                _oComando.CommandText = StringConexao.Loja("")
                If (_oAdo.GenericReadSql(ProPublicas.dtLoja, _oComando, "Loja", Nothing, True)) Then
                    For w As Integer = 0 To _frmLoja.arrCodLojas.Count - 1
                        ' Each pass uses the next entry of arrCodLojas. With an empty list
                        ' the loop does not run.
                        sLoja = _frmLoja.arrCodLojas(w)
                        sNInv = PegaNroInv(sLoja)
                        If sNInv <> String.Empty Then
                            ' Each pass overwrites the result, so the value returned is that of
                            ' the last store with an inventory number. Example: GravaInv True for
                            ' the first store and False for the second returns False.
                            ForcaInventario = GravaInv(sNInv, sLoja)
                        End If
                    Next
                End If
            Else
                ' The single-store path uses the current ProPublicas.sCodLoja, which
                ' Altera_Selecao can rewrite until the form closes.
                sLoja = ProPublicas.sCodLoja
                sNInv = PegaNroInv(sLoja)
                If sNInv <> String.Empty Then
                    ForcaInventario = GravaInv(sNInv, sLoja)
                End If
            End If


        Catch ex As Exception
            ' Errors are not shown here. They reach the caller as a new exception holding the
            ' method name, a line break and the original message.
            Throw New Exception("ForcaInventario " & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Each lookup combo is loaded by ProPublicas.FillCombo from its table name, and the four
    ''' measure combos all use "MEDIDA". "ADICIONAR..." is appended as the last item to every combo
    ''' except UnidadeComboBox and RemotaComboBox. EtiquetaComboBox gets two fixed items instead of
    ''' a table.
    ''' </summary>
    Private Sub fillcombo()
        ProPublicas.FillCombo(LinhaComboBox, "LINHA", False, "", Nothing) : LinhaComboBox.Items.Add("ADICIONAR...")
        ProPublicas.FillCombo(Atributo1ComboBox, "ATRIBUTO1", False, "", Nothing) : Atributo1ComboBox.Items.Add("ADICIONAR...")
        ProPublicas.FillCombo(Atributo2ComboBox, "ATRIBUTO2", False, "", Nothing) : Atributo2ComboBox.Items.Add("ADICIONAR...")
        ProPublicas.FillCombo(TipoComboBox, "TIPO", False, "", Nothing) : TipoComboBox.Items.Add("ADICIONAR...")
        ProPublicas.FillCombo(EnderecoComboBox, "ENDERECO", False, "", Nothing) : EnderecoComboBox.Items.Add("ADICIONAR...")
        ProPublicas.FillCombo(GrupoComboBox, "GRUPO", False, "", Nothing) : GrupoComboBox.Items.Add("ADICIONAR...")
        ProPublicas.FillCombo(UnidadeComboBox, "UNIDADE", False, "", Nothing)
        ProPublicas.FillCombo(ComplComboBox, "MEDIDA", False, "", Nothing) : ComplComboBox.Items.Add("ADICIONAR...")
        ProPublicas.FillCombo(AlturaComboBox, "MEDIDA", False, "", Nothing) : AlturaComboBox.Items.Add("ADICIONAR...")
        ProPublicas.FillCombo(LarguraComboBox, "MEDIDA", False, "", Nothing) : LarguraComboBox.Items.Add("ADICIONAR...")
        ProPublicas.FillCombo(ComprimentoComboBox, "MEDIDA", False, "", Nothing) : ComprimentoComboBox.Items.Add("ADICIONAR...")
        EtiquetaComboBox.Items.Add("IMPRIME") : EtiquetaComboBox.Items.Add("NÃO IMPRIME")
        ProPublicas.FillCombo(RemotaComboBox, "LOJA", False, "", Nothing)
    End Sub

    Private Sub FormPro001_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The store code is restored only when _sCodAux is non-empty. With an empty _sCodAux,
        ' whatever store code the form last set remains in ProPublicas.sCodLoja after closing.
        If _sCodAux <> String.Empty Then
            ProPublicas.sCodLoja = _sCodAux
        End If
    End Sub

    Private Sub FormPro001_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' The first activation flips bShow, runs DotComponents over the form's controls, then
        ' focuses CodigoTextBox if enabled, otherwise DescricaoTextBox.
        If bShow = False Then
            bShow = True
            Dim x As Control.ControlCollection
            x = Me.Controls
            DotComponents(x)
            ' With no active control, bShow goes back to False, so the setup runs again on the
            ' next Activated event.
            If Me.ActiveControl Is Nothing Then
                bShow = False
                Exit Sub
            End If
            If CodigoTextBox.Enabled Then
                CodigoTextBox.Focus()
                CodigoTextBox.Select()
                ' Exit Sub here keeps DescricaoTextBox from taking focus from CodigoTextBox.
                Exit Sub
            End If
            If DescricaoTextBox.Enabled Then
                DescricaoTextBox.Focus()
                DescricaoTextBox.Select()
            End If

        Else
            ' On later activations a visible form that lacks focus is activated and focused again.
            If Not Me.Focused AndAlso Me.Visible Then
                Me.Activate()
                Me.Focus()
            End If

        End If


    End Sub

End Class
