' Fills and saves the inventory count screen. Product rows come in as DataRows, and
' PreencheGridManual adds each product to ProdutoDataGridView once, keeping running stock and
' counted value totals as text in three labels. PreencheCombo loads the store's inventory numbers
' into the selector. TelaLote opens the batch dialog, PreencheLote seeds it from the shared
' _dsLote data set (one table per product code), and the dialog's table is then stored back.
' SalvaProdInventario turns every lot row, and every grid row with a positive counted quantity,
' into SQL text. It sends that text in chunks, ends with a header update and then reloads the
' screen.
Imports Conexao
Imports Auxiliares
Imports Almevik


Partial Public Class FormInv001
    Inherits System.Windows.Forms.Form

#Region "Variavel"

#End Region

#Region "Funções Auxiliares"

    ''' <summary>
    ''' Returns True only when a new grid row was added. It returns False when the product code is
    ''' already in the grid or drProd is Nothing. bMultipla is written to the last grid column, and
    ''' any error is rethrown with the method name in front.
    ''' </summary>
    Private Function PreencheGridManual(drProd As DataRow, bMultipla As Boolean) As Boolean
        Dim sCampo As String = New String(String.Empty)

        Dim dQtaAtual As Decimal = 0
        Dim dQtdInformado As Decimal = 0

        Dim dCodProd As Decimal = 0

        Dim sCodProduto As String = New String(String.Empty)


        Dim dVlrEstoque As Decimal = 0.00
        Dim dVlrInformado As Decimal = 0.00
        Dim dVlrdiferenca As Decimal = 0.00


        Try
            PreencheGridManual = False

            Dim bEncontrou As Boolean = False

            ' The product code is the match key for the duplicate check: the COD_PRODUTO cell of
            ' each grid row is compared with it, and the scan stops at the first match.
            sCodProduto = drProd("COD_PRODUTO").ToString()

            'VALIDA SE PRODUTO JÁ NO GRID !
            For i As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                Dim row As DataGridViewRow = ProdutoDataGridView.Rows(i)
                If sCodProduto = row.Cells(Colunas.COD_PRODUTO).Value Then
                    bEncontrou = True
                    Exit For
                End If
                row = Nothing
            Next


            ' _bDiferenca picks the column that feeds the stock cell and the stock value total:
            ' QTD_ESTOQUE in difference mode, otherwise QTA_ESTOQUE.
            If _bDiferenca Then
                sCampo = "QTD_ESTOQUE"
            Else
                sCampo = "QTA_ESTOQUE"
            End If

            'BUSCAR PRODUTO NO GRID

            'SE DÁ DIFERENÇA FAZ NOVA CONTA
            If drProd IsNot Nothing AndAlso Not bEncontrou Then
                With drProd

                    dCodProd = 0

                    'Produto
                    If ProdutoDataGridView.ColumnCount = 0 Then
                        Desenhar(False)
                    End If

                    ' A code that parses as an Integer is converted to Int64 for the numeric code
                    ' column; any other code stores 0 there.
                    If Integer.TryParse(CType(.Item("COD_PRODUTO"), String), dCodProd) Then
                        dCodProd = System.Convert.ToInt64(.Item("COD_PRODUTO"))
                    Else
                        dCodProd = 0
                    End If

                    ' In difference mode the counted quantity starts as the negative of the chosen
                    ' stock column, and the current quantity is QTA_ESTOQUE plus that. For
                    ' example, QTA_ESTOQUE 10 and QTD_ESTOQUE 4 give counted -4 and current 6.
                    ' Outside difference mode both stay 0.
                    If _bDiferenca Then
                        dQtdInformado = dQtdInformado - .Item(sCampo)
                        dQtaAtual = System.Convert.ToDecimal(.Item("QTA_ESTOQUE")) + dQtdInformado
                    Else
                        dQtdInformado = 0
                        dQtaAtual = 0
                    End If

                    ' Values are positional and must follow the grid's column order. The first
                    ' quantity cell starts at "0", the status cell at "A", and the sequence number
                    ' is the row count plus one, so the first product gets 1.
                    ProdutoDataGridView.Rows.Add(.Item("COD_PRODUTO").ToString(), .Item("DSC_PRODUTO").ToString(),
                                                  .Item("DSC_FANTASIA").ToString(), .Item("DSC_ATRIBUTO_1").ToString(),
                                                  .Item("DSC_ATRIBUTO_2").ToString(), .Item("DSC_ENDERECO_PRODUTO").ToString(),
                                                  objAUX.FormatDec("0", ProPublicas.iCasasQtd, True),
                                                  objAUX.FormatDec(.Item(sCampo).ToString(), ProPublicas.iCasasQtd, True), "A", objAUX.FormatDec(CStr(dQtdInformado), ProPublicas.iCasasQtd, True),
                                                  ProdutoDataGridView.RowCount + 1, objAUX.FormatDec(CStr(.Item("QTA_ESTOQUE")), ProPublicas.iCasasQtd, True),
                                                  .Item("QTA_ESTOQUE_MINIMO"), .Item("QTA_DEMANDA_INFORMADA"), .Item("VALOR_VENDA"), .Item("VALOR_COMPRA"),
                                                  .Item("VALOR_PMU"), .Item("QTA_EMBALAGEM"), .Item("DSC_CLASSIFICACAO").ToString(), .Item("COD_UNIDADE").ToString(),
                                                  .Item("IDE_CFOP").ToString(), .Item("VLR_IPI"), .Item("COD_TRIBUTACAO").ToString(), .Item("COD_SITUACAO").ToString(),
                                                  .Item("PER_TRIBUTACAO"), .Item("PER_SITUACAO"), .Item("COD_MVA").ToString(), .Item("COD_ORIGEM").ToString(),
                                                  .Item("COD_COFINS").ToString(), .Item("FLG_COFINS").ToString(), .Item("COD_PIS").ToString(),
                                                  .Item("FLG_PIS").ToString(), .Item("FLAG_CONTROLE").ToString(), dCodProd, objAUX.FormatDec(CStr(dQtaAtual), ProPublicas.iCasasQtd, True),
                                                  System.Convert.ToDecimal(.Item("QTA_ESTOQUE")), bMultipla)


                    ' The running totals exist only as label text, so they are parsed back here.
                    ' The labels must keep text that Convert.ToDecimal accepts in the current
                    ' culture, or the exception is rethrown as a PreencherGridManual error.
                    dVlrEstoque = System.Convert.ToDecimal(VlrEstoqueLabel.Text)
                    dVlrInformado = System.Convert.ToDecimal(VlrInformadoLabel.Text)
                    dVlrdiferenca = System.Convert.ToDecimal(VlrDiferencaLabel.Text)

                    ' Only a positive stock quantity, first rounded by FormatDec to iCasasQtd
                    ' places, adds to the stock value at VALOR_VENDA. For example, stock 3 at a
                    ' sale price of 2.50 adds 7.50.
                    If System.Convert.ToDecimal(objAUX.FormatDec(.Item(sCampo).ToString(), ProPublicas.iCasasQtd, True)) > 0 Then
                        dVlrEstoque += System.Convert.ToDecimal(objAUX.FormatDec(.Item(sCampo).ToString(), ProPublicas.iCasasQtd, True)) * System.Convert.ToDecimal(.Item("VALOR_VENDA"))
                    End If

                    ' The counted quantity is 0 outside difference mode and minus the stock column
                    ' inside it, so this total grows only when that stock column holds a negative
                    ' value.
                    If System.Convert.ToDecimal(objAUX.FormatDec(CStr(dQtdInformado), ProPublicas.iCasasQtd, True)) > 0 Then
                        dVlrInformado += System.Convert.ToDecimal(objAUX.FormatDec(CStr(dQtdInformado), ProPublicas.iCasasQtd, True)) * System.Convert.ToDecimal(.Item("VALOR_VENDA"))
                    End If

                    VlrEstoqueLabel.Text = objAUX.FormatDec(CStr(dVlrEstoque), ProPublicas.iCasasVlr, True)
                    VlrInformadoLabel.Text = objAUX.FormatDec(CStr(dVlrInformado), ProPublicas.iCasasVlr, True)
                    ' The difference total is reformatted to iCasasVlr places but is not
                    ' recalculated here.
                    VlrDiferencaLabel.Text = objAUX.FormatDec(CStr(dVlrdiferenca), ProPublicas.iCasasVlr, True)

                    PreencheGridManual = True

                End With
            End If

        Catch ex As Exception
            ' The exception is rethrown, not shown, so the caller must handle it.
            Throw New Exception("Erro PreencherGridManual" & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the inventory selector. _dtInv is replaced on each call, so rows from an earlier
    ''' load are dropped. Errors are shown in a message box and not passed on.
    ''' </summary>
    Private Sub PreencheCombo()

        Try

            If CatalogoTextBox.Items.Count > 0 Then
                CatalogoTextBox.Items.Clear()
            End If

            _dtInv = New DataTable

            ' _bFechaInv goes into the query builder, so the listed inventories depend on whether
            ' the screen is in closing mode; the store code is the only parameter bound.
            _oCommando.CommandText = SQLCommandClass.SelectInventario(False, _bFechaInv, "", "ASC")

            With _oCommando.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", _sCodLoja)
            End With

            ' Items are added only when the read reports success. The text is then cleared so no
            ' inventory starts selected.
            If THGenericReadSql(_dtInv, _oCommando, "INV", Nothing, True) Then
                For i As Integer = 0 To _dtInv.Rows.Count - 1
                    CatalogoTextBox.Items.Add(_dtInv.Rows(i).Item("NRO_INVENTARIO"))
                Next
            End If

            CatalogoTextBox.Text = String.Empty

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PreencheCombo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Finds the first _dsLote table whose name, with hyphens removed, equals sCodProd. Its first
    ''' ten rows are copied into the ten numbered field sets of _TelaVenc; rows past the tenth match
    ''' no case and are ignored. _TelaVenc must exist before this is called.
    ''' </summary>
    Private Sub PreencheLote(sCodProd As String)
        Try
            For i As Integer = 0 To _dsLote.Tables.Count - 1
                If sCodProd = _dsLote.Tables(i).TableName.ToString.Replace("-", "") Then
                    For x As Integer = 0 To _dsLote.Tables(i).Rows.Count - 1
                        With _TelaVenc
                            Select Case x
                                Case 0
                                    ' Dates go through CType to String, which fails on a DBNull
                                    ' cell, while QTD and LOTE use ToString, which turns DBNull
                                    ' into an empty string.
                                    .Fab1MaskedTextBox.Text = CType(_dsLote.Tables(i).Rows(x).Item("FABRICACAO"), String)
                                    .Venc1MaskedTextBox.Text = CType(_dsLote.Tables(i).Rows(x).Item("VENCIMENTO"), String)
                                    .Qtd1TextBox.Text = _dsLote.Tables(i).Rows(x).Item("QTD").ToString
                                    .Lote1TextBox.Text = _dsLote.Tables(i).Rows(x).Item("LOTE").ToString
                                Case 1
                                    .Fab2MaskedTextBox.Text = CType(_dsLote.Tables(i).Rows(x).Item("FABRICACAO"), String)
                                    .Venc2MaskedTextBox.Text = CType(_dsLote.Tables(i).Rows(x).Item("VENCIMENTO"), String)
                                    .Qtd2TextBox.Text = _dsLote.Tables(i).Rows(x).Item("QTD").ToString
                                    .Lote2TextBox.Text = _dsLote.Tables(i).Rows(x).Item("LOTE").ToString
                                Case 2
                                    .Fab3MaskedTextBox.Text = CType(_dsLote.Tables(i).Rows(x).Item("FABRICACAO"), String)
                                    .Venc3MaskedTextBox.Text = CType(_dsLote.Tables(i).Rows(x).Item("VENCIMENTO"), String)
                                    .Qtd3TextBox.Text = _dsLote.Tables(i).Rows(x).Item("QTD").ToString
                                    .Lote3TextBox.Text = _dsLote.Tables(i).Rows(x).Item("LOTE").ToString
                                Case 3
                                    .Fab4MaskedTextBox.Text = CType(_dsLote.Tables(i).Rows(x).Item("FABRICACAO"), String)
                                    .Venc4MaskedTextBox.Text = CType(_dsLote.Tables(i).Rows(x).Item("VENCIMENTO"), String)
                                    .Qtd4TextBox.Text = _dsLote.Tables(i).Rows(x).Item("QTD").ToString
                                    .Lote4TextBox.Text = _dsLote.Tables(i).Rows(x).Item("LOTE").ToString
                                Case 4
                                    .Fab5MaskedTextBox.Text = CType(_dsLote.Tables(i).Rows(x).Item("FABRICACAO"), String)
                                    .Venc5MaskedTextBox.Text = CType(_dsLote.Tables(i).Rows(x).Item("VENCIMENTO"), String)
                                    .Qtd5TextBox.Text = _dsLote.Tables(i).Rows(x).Item("QTD").ToString
                                    .Lote5TextBox.Text = _dsLote.Tables(i).Rows(x).Item("LOTE").ToString
                                Case 5
                                    .Fab6MaskedTextBox.Text = CType(_dsLote.Tables(i).Rows(x).Item("FABRICACAO"), String)
                                    .Venc6MaskedTextBox.Text = CType(_dsLote.Tables(i).Rows(x).Item("VENCIMENTO"), String)
                                    .Qtd6TextBox.Text = _dsLote.Tables(i).Rows(x).Item("QTD").ToString
                                    .Lote6TextBox.Text = _dsLote.Tables(i).Rows(x).Item("LOTE").ToString
                                Case 6
                                    .Fab7MaskedTextBox.Text = CType(_dsLote.Tables(i).Rows(x).Item("FABRICACAO"), String)
                                    .Venc7MaskedTextBox.Text = CType(_dsLote.Tables(i).Rows(x).Item("VENCIMENTO"), String)
                                    .Qtd7TextBox.Text = _dsLote.Tables(i).Rows(x).Item("QTD").ToString
                                    .Lote7TextBox.Text = _dsLote.Tables(i).Rows(x).Item("LOTE").ToString
                                Case 7
                                    .Fab8MaskedTextBox.Text = CType(_dsLote.Tables(i).Rows(x).Item("FABRICACAO"), String)
                                    .Venc8MaskedTextBox.Text = CType(_dsLote.Tables(i).Rows(x).Item("VENCIMENTO"), String)
                                    .Qtd8TextBox.Text = _dsLote.Tables(i).Rows(x).Item("QTD").ToString
                                    .Lote8TextBox.Text = _dsLote.Tables(i).Rows(x).Item("LOTE").ToString
                                Case 8
                                    .Fab9MaskedTextBox.Text = CType(_dsLote.Tables(i).Rows(x).Item("FABRICACAO"), String)
                                    .Venc9MaskedTextBox.Text = CType(_dsLote.Tables(i).Rows(x).Item("VENCIMENTO"), String)
                                    .Qtd9TextBox.Text = _dsLote.Tables(i).Rows(x).Item("QTD").ToString
                                    .Lote9TextBox.Text = _dsLote.Tables(i).Rows(x).Item("LOTE").ToString
                                Case 9
                                    .Fab10MaskedTextBox.Text = CType(_dsLote.Tables(i).Rows(x).Item("FABRICACAO"), String)
                                    .Venc10MaskedTextBox.Text = CType(_dsLote.Tables(i).Rows(x).Item("VENCIMENTO"), String)
                                    .Qtd10TextBox.Text = _dsLote.Tables(i).Rows(x).Item("QTD").ToString
                                    .Lote10TextBox.Text = _dsLote.Tables(i).Rows(x).Item("LOTE").ToString
                            End Select
                        End With
                    Next
                    ' Only the first matching table is used.
                    Exit For
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PreencheLote", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub


    ''' <summary>
    ''' Closing errors are shown to the user instead of being thrown.
    ''' </summary>
    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Saves lots and counted products as batched SQL sharing one parameter set. On success it
    ''' resets and reloads the screen and sets _bGravouItens. Errors are rethrown with the method
    ''' name in front.
    ''' </summary>
    Private Sub SalvaProdInventario()
        Dim sAtuTudo As String = New String(String.Empty)
        Dim sMaxLinha As String = New String(String.Empty)

        Dim strLote As strLote = Nothing
        Dim bAltera = False

        Dim sListSql As New System.Text.StringBuilder

        Try
            FechaShowAndNull(_oMsg)
            MsgLabel.Visible = True
            ' The batch size defaults to "50" and goes through the ENVIO key of the INVENTARIO
            ' section in online.ini under the current directory, in RW mode. A value that is not
            ' an integer falls back to 50.
            sMaxLinha = "50"
            objINI.VarIni("INVENTARIO", "ENVIO", sMaxLinha, CurDir() + "\online.ini", "RW")
            Dim iMaxLinha As Integer
            If objAUX.TestNumeroInt(sMaxLinha) Then
                iMaxLinha = CInt(sMaxLinha)
            Else
                iMaxLinha = 50
            End If

            _bGravouItens = False
            ' The page number comes from PaginaComboBox; text that is not numeric throws and the
            ' save stops before any SQL is sent.
            _iPage = CType(PaginaComboBox.Text.Trim, Integer)
            ' One timestamp (the date from PegaData, the time from the clock) is bound as
            ' @DTAMOVIMENTACAO in every batch, so all statements of one save carry the same
            ' moment.
            sAtuTudo = _oData.DToS(Conexao.Util.PegaData()) + " " + _oData.DToHS(Date.Now)

            _oCommando.CommandText = String.Empty

            'INICIAR LOTE
            If _dsLote.Tables.Count > 0 Then
                IniciaLote(strLote)
                For i As Integer = 0 To _dsLote.Tables.Count - 1
                    For x As Integer = 0 To _dsLote.Tables(i).Rows.Count - 1
                        strLote.sCodProd = _dsLote.Tables(i).TableName.ToString.Replace("-", "")
                        strLote.sDtaFab = _oData.CToS(CType(_dsLote.Tables(i).Rows(x).Item("FABRICACAO").ToString, String))
                        strLote.sDtaVen = _oData.CToS(CType(_dsLote.Tables(i).Rows(x).Item("VENCIMENTO").ToString, String))
                        strLote.dQtaLote = CType(_dsLote.Tables(i).Rows(x).Item("QTD"), Decimal)
                        strLote.sNroLote = _dsLote.Tables(i).Rows(x).Item("LOTE").ToString

                        sListSql.AppendLine(SQLCommandClass.AtualizaLote(strLote.sCodProd, strLote.sDtaFab, strLote.sDtaVen, strLote.dQtaLote, strLote.sNroLote, "I"))
                    Next
                Next
            End If


            'INICIAR PRODUTO
            With ProdutoDataGridView
                For i As Integer = 0 To .Rows.Count - 1

                    With _strDados

                        ' Rows with a counted quantity of zero or less produce no statement. A
                        ' progress message appears on every tenth row index.
                        If ProdutoDataGridView.Rows(i).Cells(Colunas.QTD_INFORMADA).Value > 0 Then
                            .sCodProd = String.Empty
                            .sCodProd = ProdutoDataGridView.Rows(i).Cells(Colunas.COD_PRODUTO).Value.trim

                            If i > 0 AndAlso i Mod 10 = 0 Then
                                Mensagem("Verificando Produtos " & i + 1 & " de " & ProdutoDataGridView.Rows.Count)
                            End If

                            With ProdutoDataGridView.Rows(i)
                                ' Sequence, minimum stock, counted quantity and previous stock are
                                ' copied into the shared _strDados structure and then passed to
                                ' UpDateInventario.
                                _strDados.iIdeSeq = System.Convert.ToInt32(.Cells(Colunas.NRO_SEQ).Value)
                                _strDados.dEstMin = System.Convert.ToDecimal(.Cells(Colunas.QTD_ESTOQUE_MINIMO).Value)
                                _strDados.dEsqInf = System.Convert.ToDecimal(.Cells(Colunas.QTD_INFORMADA).Value)
                                _strDados.dEstInv = System.Convert.ToDecimal(.Cells(Colunas.QTD_ESTOQUE_ANT).Value)
                            End With

                            sListSql.AppendLine(SQLCommandClass.UpDateInventario(.sCodProd, .dEstMin, CType(.iIdeSeq, String), .dEsqInf,
                                                                              _iPage, .dEstInv))

                            bAltera = True
                        End If

                    End With

                    ' The buffer is sent at each row index that is a multiple of iMaxLinha (above
                    ' 0), provided it holds text. With 50, the first batch covers rows 0 to 50
                    ' plus all lots. Statements after the last multiple stay in the buffer for the
                    ' final batch.
                    If i > 0 AndAlso i Mod iMaxLinha = 0 AndAlso sListSql.ToString <> String.Empty Then
                        Mensagem("Gravando Produtos " & i + 1 & " de " & ProdutoDataGridView.Rows.Count)

                        _oCommando.CommandText = sListSql.ToString

                        With _oCommando.Parameters
                            .Clear()
                            .AddWithValue("@NROINVENTARIO", CatalogoTextBox.Text.Trim)
                            .AddWithValue("@CODLOJA", _sCodLoja)
                            .AddWithValue("@CODUSUARIO", ProPublicas.sUser)
                            .AddWithValue("@DTAMOVIMENTACAO", sAtuTudo)
                        End With

                        'Executa o comando
                        If _oCommando.CommandText <> String.Empty AndAlso Not THGenericExecSqlNonQuery(_oCommando, True) Then
                            Throw New Exception("SalvaProdInventario - Ocorreu Um Erro ao Salvar Inventário")
                        End If

                        ' Clearing after each send keeps a statement from being sent twice.
                        sListSql.Clear()
                        _oCommando.CommandText = String.Empty
                    End If

                    strLote = Nothing
                Next
            End With

            ' bAltera is set only when at least one row had a positive quantity. The header
            ' statement is appended to whatever is still buffered, so the last product statements
            ' go out in the same call.
            If bAltera Then
                Mensagem("Atualizando Banco de Dados...")

                With _oCommando.Parameters
                    .Clear()
                    .AddWithValue("@NROINVENTARIO", CatalogoTextBox.Text.Trim)
                    .AddWithValue("@CODLOJA", _sCodLoja)
                    .AddWithValue("@CODUSUARIO", ProPublicas.sUser)
                    .AddWithValue("@DTAMOVIMENTACAO", sAtuTudo)
                End With

                sListSql.AppendLine(SQLCommandClass.UpdateUsuarioInvCab)

                _oCommando.CommandText = sListSql.ToString.Trim

                If _oCommando.CommandText <> String.Empty AndAlso THGenericExecSqlNonQuery(_oCommando, True, False, True) Then
                    ' After a successful save the inventory text and lists are cleared and the
                    ' inventory list is reloaded, so the user has to pick an inventory again.
                    CatalogoTextBox.Text = String.Empty
                    IniciaTela()
                    CatalogoTextBox.Items.Clear()
                    PaginaComboBox.Items.Clear()
                    PreencheCombo()

                    _bGravouItens = True

                    If Not _bFechaInv Then
                        MessageBox.Show(Me, "As Digitações Realizadas Serão Gravadas Somente pelo " & Chr(13) +
                                        "Usuário com Acesso Especial !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    End If
                Else
                    MessageBox.Show(Me, "Não foi Possível Atualizar Inventário !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
            ElseIf sListSql.ToString.Trim = String.Empty Then
                _bGravouItens = True
            End If

        Catch ex As Exception
            Throw New Exception("SalvaProdInventario " & vbCrLf + ex.Message)
        Finally
            FechaShowAndNull(_oMsg)
            MsgLabel.Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' The exit, confirm, quantity, the two check boxes and delete are all switched on or off
    ''' together.
    ''' </summary>
    Private Sub StatusBotoes(bStatus As Boolean)
        Try
            F9SairButton.Enabled = bStatus
            F12ConfirmaButton.Enabled = bStatus
            QtdTextBox.Enabled = bStatus
            EstDemCheckBox.Enabled = bStatus
            VencCheckBox.Enabled = bStatus
            ExcluirButton.Enabled = bStatus
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro StatusBotoes", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Opens the manufacture and expiry dialog for the current product. In closing mode, with the
    ''' product not yet closed and not cached, its lots are first loaded from the database into
    ''' _dsLote. The dialog's result table then replaces the product's table in _dsLote.
    ''' </summary>
    Private Sub TelaLote()
        Dim iRemove As Integer = -1
        Dim bBuscaPrd As Boolean = False
        Dim dtTmpLote As New DataTable

        Try

            _TelaVenc = New FormPrVcto
            _TelaVenc.dQtd = CType(QtdTextBox.Text, Integer)

            ' The dialog keeps a whole number, so the typed quantity itself is tested.
            If CDec(QtdTextBox.Text) <= 0 Then
                Exit Sub
            End If

            ' Lots are looked up only while the first product row has FLG_FECHAMENTO_PRODUTO equal
            ' to "N".
            If _dtInvPrd.Rows.Count > 0 AndAlso _dtInvPrd.Rows(0).Item("FLG_FECHAMENTO_PRODUTO").ToString.Trim = "N" Then

                If _dsLote.Tables.Count > 0 Then
                    For i As Integer = 0 To _dsLote.Tables.Count - 1
                        ' The cache check matches the exact table name against the typed product
                        ' code.
                        If _dsLote.Tables(i).TableName.ToString = CodProdutoTextBox.Text.Trim Then
                            bBuscaPrd = True
                            Exit For
                        End If
                    Next
                End If

                If _bFechaInv AndAlso Not bBuscaPrd Then
                    'busca o lote do banco
                    _oCommando.CommandText = SQLCommandClass.SelectLotePrd(CodProdutoTextBox.Text.Trim, False)

                    With _oCommando.Parameters
                        .Clear()
                        .AddWithValue("@NROINVENTARIO", CatalogoTextBox.Text.Trim)
                        .AddWithValue("@CODLOJA", _sCodLoja)
                    End With

                    ' The loaded table is renamed to the product code before it is added, because
                    ' later lookups go by table name and a DataSet does not accept two tables with
                    ' the same name.
                    If THGenericReadSql(dtTmpLote, _oCommando, "TB_LOTE", Nothing, True) Then
                        dtTmpLote.TableName = CodProdutoTextBox.Text.Trim
                        _dsLote.Tables.Add(dtTmpLote)
                    End If
                End If
            End If

            'Passa tabela com Rules para form de
            'fabricação e vencimento
            _TelaVenc.sCodProd = CodProdutoTextBox.Text.Trim
            ' The dialog gets the same DataSet instance, not a separate one.
            _TelaVenc.dsLote = _dsLote

            If _dsLote.Tables.Count > 0 Then
                PreencheLote(CodProdutoTextBox.Text.Trim)
            End If

            _TelaVenc.ShowDialog()


            ' The product's old table is removed before the dialog's table is added, because a
            ' DataSet rejects a duplicate table name.
            iRemove = _dsLote.Tables.IndexOf(_TelaVenc.dtLote.TableName)

            If iRemove >= 0 Then
                _dsLote.Tables.RemoveAt(iRemove)
            End If

            _dsLote.Tables.Add(_TelaVenc.dtLote)


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TelaLote", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The dialog is disposed on every exit, including the early Exit Sub when the quantity
            ' is not positive.
            If _TelaVenc IsNot Nothing Then
                _TelaVenc.Dispose()
            End If
        End Try
    End Sub

#End Region


End Class
