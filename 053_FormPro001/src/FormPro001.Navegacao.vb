' Holds the fiscal lookup, product navigation, store switching and exit logic of a Windows Forms
' product screen. PreencheFiscais combines the classification row in _drClasfis with the operation
' row picked in OperacaoComboBox and fills the tax fields from one fiscal row. It then compares
' that row with the product's base fiscal record to set InfoLabel. PesquisaProd, Primeiro, Proximo
' and Proxima_Loja all rebuild the SQL in the shared _oComando, load a product row into
' _drPesquisa and pass it to preenche. Proximo and Proxima_Loja open the _oMsg alert and close it
' in Finally, and Primeiro also closes it before filling the form.
Imports Almevik.ProPublicas
Imports Almevik.StringConexao

Partial Public Class FormPro001
    Inherits System.Windows.Forms.Form

#Region "Metodos Fiscais"

    ''' <summary>
    ''' Returns silently, leaving every field unchanged, when the classification text, the operation
    ''' text, _drClasfis or the combo selection is missing. Any exception raised while reading or
    ''' assigning columns is shown in a message box and not passed on.
    ''' </summary>
    Private Sub PreencheFiscais()
        Dim sDescOperacao As String = New String(String.Empty)
        Dim sFlgTipoOperacao As String = New String(String.Empty)
        Dim sCodClass As String = New String(String.Empty)
        Dim bOperacao As String = New String(String.Empty)
        Dim dtFiscalP As New DataTable
        Dim dtFiscalO As New DataTable
        Dim iOperacao As Integer = -1
        Dim bUtilizado As Boolean

        Try
            bUtilizado = False
            If ClassificacaoTextBox.Text = String.Empty Then
                Exit Sub
            End If

            If OperacaoComboBox.Text = String.Empty Then
                Exit Sub
            End If

            If _drClasfis Is Nothing Then
                Exit Sub
            End If

            ' The combo index is used directly as a row index into _dtOperacao, so the combo items
            ' must be in the same order as that table's rows. For example, picking the third item
            ' reads row 2.
            iOperacao = OperacaoComboBox.SelectedIndex
            If iOperacao < 0 Then
                Exit Sub
            End If

            ' Catches operation text made only of spaces, which passes the empty check above.
            If Trim(OperacaoComboBox.Text) = String.Empty Then
                Exit Sub
            End If

            sDescOperacao = _dtOperacao.Rows(iOperacao)("DSC_OPERACAO")
            sFlgTipoOperacao = _dtOperacao.Rows(iOperacao)("FLG_TIPO_OPERACAO")


            sCodClass = Trim(CodigoTextBox.Text)
            ' The result of Operacao chooses the query mode. False builds an "OperacaoFiscal"
            ' query in mode "T" with an empty product code. True uses mode "B1" and passes the
            ' trimmed product code from CodigoTextBox.
            If Not Operacao(_drClasfis("COD_CLASSIFICACAO").ToString, _dtOperacao.Rows(iOperacao)("FLG_CGCPF").ToString, _dtOperacao.Rows(iOperacao)("FLG_ESTADO").ToString, _dtOperacao.Rows(iOperacao)("FLG_OPERACAO"), sFlgTipoOperacao, Almevik.ProPublicas.sCodLoja, sCodClass) Then
                sCodClass = String.Empty
                _oComando.CommandText = Almevik.StringConexao.OperacaoFiscal("T", _drClasfis("COD_CLASSIFICACAO").ToString, sDescOperacao, sFlgTipoOperacao, _dtOperacao.Rows(iOperacao)("COD_CFOP").ToString, _dtOperacao.Rows(iOperacao)("FLG_OPERACAO").ToString, _dtOperacao.Rows(iOperacao)("FLG_CGCPF").ToString, _dtOperacao.Rows(iOperacao)("FLG_ESTADO").ToString, Almevik.ProPublicas.sCodLoja, String.Empty)
            Else
                _oComando.CommandText = Almevik.StringConexao.OperacaoFiscal("B1", _drClasfis("COD_CLASSIFICACAO").ToString, sDescOperacao, sFlgTipoOperacao, _dtOperacao.Rows(iOperacao)("COD_CFOP").ToString, _dtOperacao.Rows(iOperacao)("FLG_OPERACAO").ToString, _dtOperacao.Rows(iOperacao)("FLG_CGCPF").ToString, _dtOperacao.Rows(iOperacao)("FLG_ESTADO").ToString, Almevik.ProPublicas.sCodLoja, sCodClass)
            End If

            ' Fields are filled only when exactly one fiscal row comes back. Two or more rows show
            ' the warning below, and zero rows leave the screen as it was.
            If _oAdo.GenericReadSql(dtFiscalO, _oComando, "Operacao", Nothing, True) Then
                If dtFiscalO.Rows.Count > 0 Then
                    If dtFiscalO.Rows.Count = 1 Then

                        'Preenche as Decrições
                        _drOperacao = dtFiscalO.Rows(0)

                        OrigemTextBox.Text = _drOperacao("DSC_ORIGEM").ToString
                        ' MVA, COFINS and PIS codes are replaced only when the column holds a
                        ' non-empty value, so otherwise the text boxes keep what the previous
                        ' product showed. The percentage columns are assigned with no null check,
                        ' so a DBNull in them ends in the Catch.
                        If _drOperacao("DSC_MVA") IsNot DBNull.Value AndAlso _drOperacao("DSC_MVA").ToString <> String.Empty Then
                            MvaTextBox.Text = _drOperacao("DSC_MVA").ToString
                        End If

                        EstadualTextBox.Text = _drOperacao("PER_ESTADUAL")
                        ' Each numeric field is passed to FormatVal.Valor with the same arguments
                        ' (Nothing, True, 2) right after it is set, before the next field is read.
                        Auxiliares.FormatVal.Valor(Nothing, EstadualTextBox, True, 2)
                        InterTextBox.Text = _drOperacao("PER_INTER_ESTADUAL")
                        Auxiliares.FormatVal.Valor(Nothing, InterTextBox, True, 2)
                        IpiTextBox.Text = _drOperacao("VLR_IPI")
                        Auxiliares.FormatVal.Valor(Nothing, IpiTextBox, True, 2)

                        If _drOperacao("COD_COFINS") IsNot DBNull.Value AndAlso _drOperacao("COD_COFINS").ToString <> String.Empty Then
                            CofinsTextBox.Text = _drOperacao("COD_COFINS").ToString
                        End If
                        PerCofinsTextBox.Text = _drOperacao("PER_COFINS")
                        Auxiliares.FormatVal.Valor(Nothing, PerCofinsTextBox, True, 2)

                        If _drOperacao("COD_PIS") IsNot DBNull.Value AndAlso _drOperacao("COD_PIS").ToString <> String.Empty Then
                            PisTextBox.Text = _drOperacao("COD_PIS").ToString
                        End If
                        PerPisTextBox.Text = _drOperacao("PER_PIS")
                        Auxiliares.FormatVal.Valor(Nothing, PerPisTextBox, True, 2)

                        ' A null COD_TRIB chooses between two column sets. When COD_TRIB is
                        ' present, the *_TRIB, *_SIT and CFOP_ESPECIAL columns are read. When it
                        ' is null, the *_TRIBUTACAO, *_SITUACAO and COD_CFOP columns are used
                        ' instead. PER_SITUACAO is read in both cases.
                        If _drOperacao("COD_TRIB") IsNot DBNull.Value Then
                            TribTextBox.Text = _drOperacao("DSC_TRIB").ToString
                            TributacaoTextBox.Text = _drOperacao("PER_TRIB")
                            Auxiliares.FormatVal.Valor(Nothing, TributacaoTextBox, True, 2)
                            SitTextBox.Text = String.Concat(_drOperacao("COD_SIT").ToString, " - ", _drOperacao("DSC_SIT").ToString)
                            SituacaoTextBox.Text = _drOperacao("PER_SITUACAO")
                            Auxiliares.FormatVal.Valor(Nothing, SituacaoTextBox, True, 2)
                            CfopTextBox.Text = _drOperacao("CFOP_ESPECIAL").ToString
                        Else
                            TribTextBox.Text = _drOperacao("DSC_TRIBUTACAO").ToString
                            TributacaoTextBox.Text = _drOperacao("PER_TRIBUTACAO")
                            Auxiliares.FormatVal.Valor(Nothing, TributacaoTextBox, True, 2)
                            SitTextBox.Text = String.Concat(_drOperacao("COD_SITUACAO").ToString, " - ", _drOperacao("DSC_SITUACAO").ToString)
                            SituacaoTextBox.Text = _drOperacao("PER_SITUACAO")
                            Auxiliares.FormatVal.Valor(Nothing, SituacaoTextBox, True, 2)
                            CfopTextBox.Text = _drOperacao("COD_CFOP").ToString
                        End If

                        'Preenche os Codigos da Operação se houver
                        _oComando.CommandText = CommandProduto.BaseFiscal(Almevik.ProPublicas.sCodLoja, CodigoTextBox.Text.Trim)
                        ' Loads the product's base fiscal record for the current store, and only
                        ' its first row is compared.
                        If _oAdo.GenericReadSql(dtFiscalP, _oComando, "Fiscal", Nothing, True) Then
                            If dtFiscalP.Rows.Count > 0 Then
                                With dtFiscalP.Rows(0)
                                    ' Uses the same COD_TRIB test as the display so that the
                                    ' matching columns are compared. bUtilizado is True only if
                                    ' all seven values agree with the base row: PIS code, COFINS
                                    ' code, tributação code, situação code, tributação percentage,
                                    ' classification and COD_CFOP. COD_CFOP is compared in both
                                    ' branches, even though the display shows CFOP_ESPECIAL in the
                                    ' first one.
                                    If _drOperacao("COD_TRIB") IsNot DBNull.Value Then
                                        ' The PIS and COFINS codes come from the text boxes, not
                                        ' from the fiscal row, so a value kept from an earlier
                                        ' product takes part in the match.
                                        bUtilizado = PisTextBox.Text = .Item("COD_PIS").ToString AndAlso CofinsTextBox.Text = .Item("COD_COFINS").ToString AndAlso _
                                                     _drOperacao("COD_TRIB").ToString = .Item("COD_TRIBUTACAO").ToString AndAlso _
                                                     _drOperacao("COD_SIT").ToString = .Item("COD_SITUACAO").ToString AndAlso _drOperacao("PER_TRIB") = .Item("PER_TRIBUTACAO") AndAlso _
                                                     _drClasfis("COD_CLASSIFICACAO").ToString = .Item("COD_CLASSIFICACAO").ToString AndAlso _drOperacao("COD_CFOP").ToString = .Item("COD_CFOP").ToString
                                    Else
                                        bUtilizado = PisTextBox.Text = .Item("COD_PIS").ToString AndAlso CofinsTextBox.Text = .Item("COD_COFINS").ToString AndAlso _
                                                     _drOperacao("COD_TRIBUTACAO").ToString = .Item("COD_TRIBUTACAO").ToString AndAlso _
                                                     _drOperacao("COD_SITUACAO").ToString = .Item("COD_SITUACAO").ToString AndAlso _drOperacao("PER_TRIBUTACAO") = .Item("PER_TRIBUTACAO") AndAlso _
                                                     _drClasfis("COD_CLASSIFICACAO").ToString = .Item("COD_CLASSIFICACAO").ToString AndAlso _drOperacao("COD_CFOP").ToString = .Item("COD_CFOP").ToString
                                    End If
                                    If bUtilizado Then
                                        ' bOperacao starts empty, so on a match the label reads
                                        ' "Base Fiscal - " followed by the last-change date
                                        ' formatted by _oData.DToC.
                                        bOperacao = bOperacao + "Base Fiscal - " + _oData.DToC(.Item("DTA_ULT_ALTERACAO"))
                                    End If
                                End With
                            End If
                        End If

                        ' Assigned even when nothing matched, which clears the text the previous
                        ' product left in the label.
                        InfoLabel.Text = bOperacao
                    Else
                        MessageBox.Show(Me, "Existe Mais De Uma Operação Para Essa Seleção Entre Em Contato Com Seu Suporte.", "Atenção PreencheFiscal", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PreencheFiscais", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "Metodos Produto"

    ''' <summary>
    ''' Builds the user's selection for the current store and narrows it to the typed product code,
    ''' putting the first row found in _drPesquisa. If the read fails, it falls back to Primeiro.
    ''' Returns False without querying when SelectSelecao returns False.
    ''' </summary>
    Private Function PesquisaProd() As Boolean
        Dim dtProd As New DataTable
        Dim blnRetorno As Boolean

        Try
            If SelectSelecao(_oComando.CommandText, _oSele, Trim(Almevik.ProPublicas.sCodLoja), False, False, "", False, False, "", False) Then
                ' The "WHERE" search is case-sensitive and must find it past position 0, since the
                ' text starts with SELECT. The filter is then joined with AND, or with WHERE when
                ' none is found.
                If _oComando.CommandText.IndexOf("WHERE") > 0 Then
                    ' Single quotes in the code are doubled for the SQL literal, so O'B becomes
                    ' 'O''B'.
                    _oComando.CommandText = _oComando.CommandText & " AND TB_PRODUTO_BASICO.COD_PRODUTO = '" & Replace(Trim(CodigoTextBox.Text), "'", "''") & "' "
                Else
                    _oComando.CommandText = _oComando.CommandText & " WHERE TB_PRODUTO_BASICO.COD_PRODUTO = '" & Replace(Trim(CodigoTextBox.Text), "'", "''") & "' "
                End If
                If _oAdo.GenericReadSql(dtProd, _oComando, "Produto", Nothing, True) Then
                    ' Rows(0) is read without a count check. If the read reports success with an
                    ' empty table, the exception goes to the Catch and the function returns False.
                    _drPesquisa = dtProd.Rows(0)
                    blnRetorno = True
                Else
                    ' An "N" status in any letter case sets bStatus to False, so Primeiro then
                    ' filters on 'E'. Any other status, including Nothing, sets it to True and
                    ' filters on 'A'.
                    If Not (_oSele.sStatus Is Nothing) AndAlso _oSele.sStatus.ToUpper = "N" Then
                        _frmSl001.bStatus = False
                    Else
                        _frmSl001.bStatus = True
                    End If
                    blnRetorno = Primeiro()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PesquisaProduto", MessageBoxButtons.OK, MessageBoxIcon.Error)
            blnRetorno = False
        End Try
        Return blnRetorno
    End Function

    ''' <summary>
    ''' Loads the first product of the current selection in description order and shows it.
    ''' Multi-store mode uses ProPublicas.sCodLoja, and single-store mode uses COD_LOJA from
    ''' drEmpresa. Without a selection it uses a fixed join of TB_PRODUTO_BASICO and
    ''' TB_PRODUTO_ESTOQUE. Returns True only when a row was found and shown.
    ''' </summary>
    Private Function Primeiro() As Boolean
        Dim sSelect As String
        Dim sSelectEmpresa As String
        Dim blnSelect As Boolean
        Try
            If bMultiloja Then
                If SelectSelecao(_oComando.CommandText, _oSele, Almevik.ProPublicas.sCodLoja, False, False, "", False, False, "", False) Then
                    sSelect = String.Empty
                    sSelect = _oComando.CommandText.ToUpper
                    ' The whole selection is upper-cased, including any literal values in it. Its
                    ' first eight characters are dropped and "SELECT TOP 1 " is put in their
                    ' place.
                    _oComando.CommandText = "SELECT TOP 1 " & sSelect.Substring(8, sSelect.Length - 8)
                Else
                    _oComando.CommandText = "select top 1 TB_PRODUTO_BASICO.*,TB_PRODUTO_ESTOQUE.*  " & _
                                            " from tb_produto_BASICO LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON  " & _
                                            " TB_PRODUTO_BASICO.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO  "
                End If
            Else
                If SelectSelecao(_oComando.CommandText, _oSele, Trim(Auxiliares.Publicas.drEmpresa("COD_LOJA").ToString), False, False, "", False, False, "", False) Then
                    sSelectEmpresa = String.Empty
                    sSelectEmpresa = _oComando.CommandText.ToUpper
                    _oComando.CommandText = "SELECT TOP 1 " & sSelectEmpresa.Substring(8, sSelectEmpresa.Length - 8)
                Else
                    _oComando.CommandText = "select top 1 TB_PRODUTO_BASICO.*,TB_PRODUTO_ESTOQUE.*  " & _
                                            " from tb_produto_BASICO LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON  " & _
                                            " TB_PRODUTO_BASICO.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO  "
                End If
            End If

            ' bStatus True keeps status 'A' and False keeps 'E'. "order by dsc_produto" is
            ' appended last, so TOP 1 returns the first product by description. The selection text
            ' must not already contain an ORDER BY.
            If _frmSl001.bStatus = True Then
                If _oComando.CommandText.ToUpper.IndexOf("WHERE") > 0 Then
                    _oComando.CommandText = _oComando.CommandText & " AND status_produto = 'A' order by dsc_produto "
                Else
                    _oComando.CommandText = _oComando.CommandText & " where status_produto = 'A' order by dsc_produto "
                End If
            Else
                If _oComando.CommandText.ToUpper.IndexOf("WHERE") > 0 Then
                    _oComando.CommandText = _oComando.CommandText & " AND status_produto = 'E' order by dsc_produto "
                Else
                    _oComando.CommandText = _oComando.CommandText & " where status_produto = 'E' order by dsc_produto "
                End If
            End If

            _objtable = New DataTable
            ' Thanks to AndAlso, a successful read that returns no rows counts as a failure, just
            ' like a failed read.
            blnSelect = _oAdo.GenericReadSql(_objtable, _oComando, "Produto", Nothing, True) AndAlso _objtable.Rows.Count > 0
            If blnSelect Then
                ' Closes the alert opened by the caller before preenche fills the form.
                Auxiliares.Auxiliar.FechaShow(_oMsg)
                _drPesquisa = _objtable.Rows(0)
                preenche(_drPesquisa, Nothing)
            Else
                ' When nothing is found, verificaSel chooses the follow-up. False runs LerTabela
                ' and a simulated F4 click. True shows a message, runs LerTabela and simulates an
                ' F9 click.
                If verificaSel() = False Then
                    LerTabela()
                    F4Button_Click(New Object, New System.EventArgs)
                Else
                    MessageBox.Show(Me, "Não Há Produto Para Esta Seleção.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    LerTabela()
                    F9Button_Click(New Object, New System.EventArgs)
                End If
            End If
            Return blnSelect

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Primeiro", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
        ' Reached only after an exception has been shown.
        Return False
    End Function

    ''' <summary>
    ''' Moves to the next product (bNext True) or the previous one in the cached _dtPesquisa list,
    ''' relative to the code in CodigoTextBox. The list is rebuilt by PsqProduto when bComunica is
    ''' True or the cache is empty. When bComunica is True, it only reloads and does not move.
    ''' </summary>
    Private Sub Proximo(ByVal bNext As Boolean, ByVal bComunica As Boolean)
        Dim sCodLojaNext As String = String.Empty
        Try
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Verificando Produto"
            _oMsg.Show()
            _oMsg.lblMSG.Refresh()

            Dim bFimPesquisa As Boolean = False
            Dim bInicioPesquisa As Boolean = False

            If bMultiloja Then
                ' In multi-store mode the list is always built for the first store in arrCodLojas,
                ' whatever _iLoja currently points to.
                sCodLojaNext = _frmLoja.arrCodLojas.Item(0)
            Else
                sCodLojaNext = Almevik.ProPublicas.sCodLoja
            End If

            ' When bComunica is False, _dtPesquisa must already hold a table, because OrElse then
            ' reads its Rows.Count.
            If bComunica OrElse _dtPesquisa.Rows.Count = 0 Then
                _dtPesquisa = New DataTable
                _dtPesquisa = PsqProduto(_oSele, _oComando, sCodLojaNext)
            End If

            If _dtPesquisa.Rows.Count > 0 Then
                If Not bComunica Then
                    ' A linear search for the current code, where only the first match moves the
                    ' form. For example, with three rows and the current product at index 2, next
                    ' does nothing and previous shows row 1. A list of one row never moves.
                    For iLinha As Integer = 0 To _dtPesquisa.Rows.Count - 1
                        If CodigoTextBox.Text.Trim = _dtPesquisa.Rows(iLinha)("COD_PRODUTO") Then
                            If iLinha = _dtPesquisa.Rows.Count - 1 Then
                                bFimPesquisa = True
                            End If
                            If iLinha = 0 Then
                                bInicioPesquisa = True
                            End If
                            If _dtPesquisa.Rows.Count > 1 Then
                                If bNext Then
                                    If bFimPesquisa Then
                                        ' Leaving at either end still runs Finally, which closes
                                        ' the alert.
                                        Exit Sub
                                    Else
                                        _drPesquisa = _dtPesquisa.Rows(iLinha + 1)
                                        preenche(_drPesquisa, Nothing)
                                    End If
                                    Exit For

                                Else
                                    If bInicioPesquisa Then
                                        Exit Sub
                                    Else
                                        _drPesquisa = _dtPesquisa.Rows(iLinha - 1)
                                        preenche(_drPesquisa, Nothing)
                                    End If
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                End If
            End If

            Exit Sub
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Proximo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Advances _iLoja through arrCodLojas and wraps from the last store back to 0; for example,
    ''' with three stores, 2 becomes 0. It then reloads the current product code in that store and
    ''' shows the first row. _iLoja has already moved even when no row is found and the form stays
    ''' unchanged.
    ''' </summary>
    Private Sub Proxima_Loja()
        Dim dtProd As New DataTable
        Try
            If Almevik.ProPublicas.bMultiloja Then
                _oMsg = New Auxiliares.FrmShowAlert
                _oMsg.lblMSG.Text = "Verificando Loja"
                _oMsg.Show()
                _oMsg.Refresh()

                ' With a single store, or outside multi-store mode, nothing changes apart from the
                ' alert, which Finally closes.
                If _frmLoja.arrCodLojas.Count > 1 Then
                    If _iLoja = _frmLoja.arrCodLojas.Count - 1 Then
                        _iLoja = 0
                    Else
                        _iLoja += 1
                    End If

                    If SelectSelecao(_oComando.CommandText, _oSele, CStr(_frmLoja.arrCodLojas(_iLoja)), False, False, CodigoTextBox.Text, False, False, "", False) Then
                        If _oAdo.GenericReadSql(dtProd, _oComando, "Produto", Nothing, True) Then
                            If dtProd.Rows.Count > 0 Then
                                _drPesquisa = dtProd.Rows(0)
                                Auxiliares.Auxiliar.FechaShow(_oMsg)
                                preenche(_drPesquisa, Nothing)
                            End If
                        End If
                    End If

                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Proxima_Loja", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' With bVerifica False the form closes at once. Otherwise VerificaAlteracao decides: when it
    ''' returns True, an edit closes the form while an insert moves focus to DescricaoTextBox. When
    ''' it returns False, focus goes back to oControlFocus if one was given.
    ''' </summary>
    Private Sub Sair(ByVal bVerifica As Boolean, ByVal oControlFocus As Control)
        Try
            If bVerifica Then
                ' _bInserir is read before VerificaAlteracao runs, so the branch uses the insert
                ' state as it was when Sair was called.
                Dim bNovo As Boolean = _bInserir
                If VerificaAlteracao(Nothing) Then
                    If Not bNovo Then
                        Me.Close()
                    Else
                        DescricaoTextBox.Focus()
                        DescricaoTextBox.Select()
                    End If
                Else
                    If Not oControlFocus Is Nothing Then
                        oControlFocus.Focus()
                        oControlFocus.Select()
                    End If
                End If
            Else
                Me.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
