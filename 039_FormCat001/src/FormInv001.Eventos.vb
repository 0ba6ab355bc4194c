' Handles the keyboard and grid events of an inventory counting form, plus the types its other
' parts share. The flow starts with a catalog number, which loads its pages; a page is then chosen
' and loaded through F12. The user then types or scans product codes and enters the counted
' quantity, minimum stock and demand for each grid row. The form-level fields _bManual, _bSalva,
' _bAlt and _bSel/_iSel carry state between handlers, and _bManual switches between working from a
' loaded page and adding products one at a time. A database read wrapper runs reads on a worker
' thread, and a timer starts the backup routine in the background.
Imports Almevik
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Conexao.GenericCommand
Imports Conexao.Permissao

Partial Public Class FormInv001
    Inherits System.Windows.Forms.Form

#Region " Variaveis Globais "

    ''' <summary>
    ''' Each member's value is used directly as a cell index into ProdutoDataGridView, as in
    ''' Cells(Colunas.SEL), so the order here must match the grid's column order: COD_PRODUTO is
    ''' column 0 and SEL, the selection checkbox, is column 36. Inserting or reordering a member
    ''' shifts every later index.
    ''' </summary>
    Public Enum Colunas
        COD_PRODUTO
        DSC_PRODUTO
        DSC_FABRICANTE
        DSC_ATRIBUTO1
        DSC_ATRIBUTO2
        DSC_ENDERECO
        QTD_INFORMADA
        QTD_ESTOQUE_ANT
        STS_INV_PRODUTO
        QTD_DIFERENCA
        NRO_SEQ
        QTD_ESTOQUE_ATUAL
        QTD_ESTOQUE_MINIMO
        QTA_DEMANDA_INFORMADA
        VLR_VENDA
        VLR_COMPRA
        VLR_PMU
        QTD_EMBALAGEM
        DSC_CLASSIFICACAO
        COD_UNIDADE
        IDE_CFOP
        VLR_IPI
        COD_TRIBUTACAO 'COD_TRIBUTACAO FROM TB024_SIT_TRI_ESTADUAL
        COD_SITUACAO     'sCOD_SITUACAO FROM TB024_SIT_TRI_ESTADUAL
        PER_TRIBUTACAO   'Peracentual de Tributação sPER_TRIBUTACAO FROM TB024_SIT_TRI_ESTADUAL
        PER_SITUACAO
        COD_MVA
        COD_ORIGEM
        COD_COFINS
        FLG_COFINS
        COD_PIS
        FLG_PIS
        FLG_CONTROLE
        INT_CODIGO
        QTD_FINAL
        QTD_ESTOQUE
        SEL
    End Enum
    ''' <summary>
    ''' Numbering starts at 1, so 0 is not a defined value of this enum.
    ''' </summary>
    Public Enum TipoDigitacao
        Simples = 1
        Multipla = 2
    End Enum

    ''' <summary>
    ''' Modelo/Estrutura de Impressão
    ''' </summary>
    Public Structure StrEstoque

        ''' <summary>
        ''' Código do Produto
        ''' </summary>
        Public sCodProd As String
        ''' <summary>
        ''' Descriçãp do Produto
        ''' </summary>
        Public sDscProd As String
        ''' <summary>
        ''' Quantidade em Estoque
        ''' </summary>
        Public dQtdEst As Decimal
        ''' <summary>
        ''' Quantidade Informada
        ''' </summary>
        Public dQtdInf As Decimal
        ''' <summary>
        ''' Estoque Mínimo
        ''' </summary>
        Public dQtdEstMin As Decimal

        ''' <summary>
        ''' Número Seqüêncial do Produto
        ''' </summary>
        Public iNroSeq As Integer

        ''' <summary>
        ''' Número da Página
        ''' </summary>
        Public iPage As Integer
    End Structure

    ''' <summary>
    ''' A per-item record that gathers one product's stock quantities, prices, packaging, tax codes
    ''' and movement flags in a single value; the trailing comments name the column each field is
    ''' read from.
    ''' </summary>
    Public Structure strItensMov
        Public dEsqInf As Decimal
        Public dEstAnt As Decimal
        Public dVlrItem As Decimal
        Public dVlrPmu As Decimal
        Public dVlrCmp As Decimal
        Public dQtdEmb As Decimal         'QTD_EMB_ESTOQUE FROM TB02_COMPL_PRODUTO
        Public dPertri As Decimal       'PER_TRIBUTACAO FROM TB024_SIT_TRI_ESTADUAL
        Public dPerSit As Decimal         'PER_TRIBUTACAO FROM TB024_SIT_TRI_ESTADUAL
        Public dQtaped As Decimal         'QTD_PROPOSTA FROM TB06_ITEM_PROPOSTA -- somente compra11
        Public dQtdMov As Decimal        'sQTD_ITEM_SAI FROM TB05_ITEM_SAIDA
        Public dVlrIpi As Decimal

        ''' <summary>
        ''' Net value, informed demand, minimum stock and the stock recorded by the inventory, kept
        ''' alongside the movement quantities above.
        ''' </summary>
        Public dVlrLiq As Decimal
        Public dDemInf As Decimal
        Public dEstMin As Decimal                 'Estoque Mínimo
        Public dEstInv As Decimal                 'Estoque do Inventário

        Public sCodProd As String               'COD_PRODUTO
        Public sDscProd As String       'DSC_PRODUTO FROM TB01_PRODUTO
        Public sFlgMov As String            'FLG_TIPO_MOVIMENTO = "E" SE FOR ENTRADA - "S" SE FOR SAIDA FROM TB02_COMPL_PRODUTO
        Public sClafis As String       'VALOR FIXO "010" TB02_COMPL_PRODUTO
        Public sNroCfop As String       'Cfop Padrão TB02_COMPL_PRODUTO
        Public sCodTri As String     'COD_TRIBUT_A FROM TB02_COMPL_PRODUTO
        Public sCodUni As String         'COD_UNIDADE FROM TB02_COMPL_PRODUTO
        Public sCodSit As String      'COD_SIT_TRIB_ICMS FROM TB024E_CONFIG_TRIData
        Public sCodMva As String        'COD_MVA FROM TB45_DET_MVA
        Public sCodOrigem As String       'COD_ORIGEM_MERCADORIA FROM TB01_COMPL_PRODUTO
        Public sCodPis As String
        Public sCodCfs As String
        Public sFlgPis As String    'FLG_PIS FROM TB02_COMPL_PRODUTO
        Public sFlgCfs As String        'FLG_COFINS FROM TB02_COMPL_PRODUTO Cofins
        Public sFlgCtrl As String  'FLG_CONTROLE FROM TB02_COMPL_PRODUTO
        Public sFlgOpe As String
        Public iIdeSeq As Integer
    End Structure

    ''' <summary>
    ''' Armazena os Lotes Digitados para Gravação.
    ''' Se Validade = "00/00/0000" , o Item não possui vencimento.
    ''' </summary>
    Public Structure strLote
        ''' <summary>
        ''' Quantidade Informada no Lote.
        ''' </summary>
        Public dQtaLote As Decimal
        ''' <summary>
        ''' Código do Produto.
        ''' </summary>
        Public sCodProd As String
        ''' <summary>
        ''' Data de Fabricação.
        ''' </summary>
        Public sDtaFab As String
        ''' <summary>
        ''' Data de Validade.
        ''' </summary>
        Public sDtaVen As String
        ''' <summary>
        ''' Número do Lote.
        ''' </summary>
        Public sNroLote As String
        ''' <summary>
        ''' Número Sequencial do Item.
        ''' </summary>
        Public iIdeSeq As Integer
    End Structure

#End Region

#Region " Métodos "

    ''' <summary>
    ''' Runs _oAdo.GenericReadSql on a new thread and joins it at once, so the caller blocks until
    ''' the read ends. The results come back through the locals the lambda captures. It returns True
    ''' only when the read reports success and the table holds at least one row. In every case,
    ''' dtDados and retorno are assigned in Finally.
    ''' </summary>
    Private Function THGenericReadSql(ByRef dtDados As DataTable, _
                                      ByVal oCommand As GenericCommand, _
                                      ByVal sTableName As String, _
                                      Optional ByRef retorno As Exception = Nothing, _
                                      Optional ByVal bTimer As Boolean = True) As Boolean

        ' excRetorno starts as a new Exception, not Nothing, so retorno is never Nothing, even
        ' after a successful read.
        Dim bRetorno As Boolean = False
        Dim dtRetorno As New DataTable
        Dim excRetorno As New Exception

        dtRetorno = New DataTable

        Try
            Dim oTh As New Threading.Thread(Sub()
                                                bRetorno = _oAdo.GenericReadSql(dtRetorno,
                                                                                oCommand,
                                                                                sTableName,
                                                                                excRetorno,
                                                                                bTimer)
                                            End Sub)
            oTh.Start()
            oTh.Join()
            ' A query that runs but returns no rows is reported as False, the same as a failed
            ' read, so callers cannot tell "nothing found" from an error by the return value
            ' alone.
            bRetorno = bRetorno AndAlso dtRetorno.Rows.Count > 0
        Catch ex As Exception
            ' If starting or joining the thread throws, the caller gets an empty table and a fresh
            ' Exception, not the one that was raised.
            bRetorno = False
            dtRetorno = New DataTable
            excRetorno = New Exception
        Finally
            dtDados = dtRetorno
            retorno = excRetorno
        End Try

        Return bRetorno

    End Function

    ''' <summary>
    ''' The writes' counterpart of THGenericReadSql, through GenericSql.THGenericExecSqlNonQuery.
    ''' </summary>
    Private Function THGenericExecSqlNonQuery(ByVal oCommand As GenericCommand, ByVal bDisplayMessage As Boolean, _
                                              Optional ByVal bQtdRow As Boolean = False, _
                                              Optional ByVal bTimer As Boolean = True) As Boolean
        ' Forwards every argument unchanged, so the optional defaults here (no row count, timer
        ' on) are the ones the underlying call receives unless a caller overrides them.
        Return _oAdo.THGenericExecSqlNonQuery(oCommand, bDisplayMessage, bQtdRow, bTimer)
    End Function

    ''' <summary>
    ''' On Enter with a catalog number, loads its pages through CarregaPagina. If the page list is
    ''' enabled, focus moves there to pick a page, and the delete button appears only when
    ''' Autoriza_Modulo_Funcao grants function 0 to the current user and store. Otherwise F12 is run
    ''' directly to load the products.
    ''' </summary>
    Private Sub CatalogoTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CatalogoTextBox.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                If CatalogoTextBox.Text <> String.Empty Then
                    CarregaPagina()

                    If PaginaComboBox.Enabled Then
                        PaginaComboBox.Select()

                        If Autoriza_Modulo_Funcao(0, ProPublicas.sUser, ProPublicas.sCodLoja, GenericConnection, True, "", False) Then
                            Me.ExcluirButton.Visible = True
                            Me.ExcluirButton.Enabled = True
                        End If
                    Else
                        ' In manual mode F12 may still be disabled; enabling it and forcing page
                        ' "1" lets the F12 handler proceed with a single page.
                        If _bManual Then
                            If Not F12Button.Enabled Then
                                F12Button.Enabled = True
                                PaginaComboBox.Text = "1"
                            End If
                        End If
                        Call F12Button_Click(sender, New EventArgs)
                    End If

                Else
                    ' With no catalog typed, an F4 keystroke is sent to the focused control and
                    ' the delete button is hidden, so it never stays available without a catalog.
                    SendKeys.Send("{F4}")

                    Me.ExcluirButton.Visible = False
                    Me.ExcluirButton.Enabled = False

                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CatalogoTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' On Enter, resolves the typed text to a product code and looks for it in the current grid
    ''' page. Numeric text is treated as a barcode scan, and anything else as a typed code, which
    ''' changes what happens after the match.
    ''' </summary>
    Private Sub CodProdutoTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CodProdutoTextBox.KeyDown

        Dim sCodProd As String = String.Empty
        Dim bAchou As Boolean = False
        Dim bBarra As Boolean = True
        Dim drProduto As DataRow = Nothing
        Try
            If e.KeyValue = Keys.Enter Then
                sCodProd = CodProdutoTextBox.Text.Trim
                ' Manual mode uses the PesquisaProduto overload that also returns the product row,
                ' because the product must be added to the grid before it can be found there.
                If _bManual Then
                    If Not objAUX.TestNumero(sCodProd) Then
                        If PesquisaProduto(sCodProd, drProduto) Then
                            sCodProd = CStr(drProduto("COD_PRODUTO"))
                        Else
                            sCodProd = String.Empty
                        End If
                        bBarra = False
                    Else
                        If PesquisaProduto(sCodProd, drProduto) Then
                            sCodProd = CStr(drProduto("COD_PRODUTO"))
                        Else
                            sCodProd = String.Empty
                        End If
                        bBarra = True
                    End If
                Else
                    ' Outside manual mode only the resolved code is needed, since the grid already
                    ' holds the loaded page; an empty result falls through to the "not found"
                    ' message.
                    If Not objAUX.TestNumero(sCodProd) Then
                        sCodProd = PesquisaProduto(sCodProd)
                        bBarra = False
                    Else
                        sCodProd = PesquisaProduto(sCodProd)
                        bBarra = True
                    End If
                End If
                If sCodProd <> String.Empty Then
                    If _bManual AndAlso Not drProduto Is Nothing Then
                        ' The found product is appended to the grid here, so the scan below can
                        ' locate it on the next pass.
                        PreencheGridManual(drProduto, False)
                    End If
                    For I As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                        Dim oRow As DataGridViewRow = ProdutoDataGridView.Rows(I)
                        ' The comparison runs against the cell's Object value, so a row matches
                        ' when its COD_PRODUTO cell converts to the same text as the resolved
                        ' code. The first match wins.
                        If sCodProd = oRow.Cells(Colunas.COD_PRODUTO).Value Then
                            ' Moving CurrentCell raises SelectionChanged, which refills the side
                            ' fields; PreencheCampos is also called explicitly so the fields match
                            ' this row before the quantity is changed.
                            ProdutoDataGridView.CurrentCell = ProdutoDataGridView.Rows(I).Cells(Colunas.DSC_PRODUTO)
                            PreencheCampos()
                            ' A barcode scan counts one unit per read: the quantity is
                            ' incremented, saved via AtualizaGrid and focus returns to the code
                            ' box for the next scan. A typed code instead sends focus to
                            ' QtdTextBox so the user enters the amount.
                            If bBarra Then
                                _bSalva = True
                                ' The String plus Integer expression is a numeric addition, not
                                ' concatenation. For example, a box showing 5 becomes 6, and the
                                ' next line formats it to ProPublicas.iCasasQtd decimal places.
                                QtdTextBox.Text = CStr(Convert.ToDecimal(QtdTextBox.Text + 1))
                                QtdTextBox.Text = objAUX.FormatDec(QtdTextBox.Text, ProPublicas.iCasasQtd, True)
                                AtualizaGrid(False)
                                CodProdutoTextBox.Focus()
                                CodProdutoTextBox.Select()
                                CodProdutoTextBox.SelectAll()
                            Else
                                QtdTextBox.Focus()
                                QtdTextBox.Select()
                                QtdTextBox.SelectAll()
                            End If
                            bAchou = True
                            'Modo Manual o Código de Barra já é pesquisado no servidor toda vez que for pesquisado
                            'Portanto não existe código barra localmente nesta situação.
                            Exit For
                        End If
                        oRow = Nothing
                    Next
                End If
                ' Also reached when the lookup returned an empty code; the box then shows the
                ' resolved code, or empty, with the text selected for retyping.
                If Not bAchou Then
                    MessageBox.Show(Me, "Não foi Possível Encontrar o Código Digitado nesta Página !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    CodProdutoTextBox.Text = sCodProd
                    CodProdutoTextBox.SelectAll()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CodProdutoTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Passes each keystroke to FormatVal.Valor so the demand box accepts only values with up to
    ''' iCasasQtd decimal places.
    ''' </summary>
    Private Sub DemTextBox_KeyPress(ByVal sender As Object, ByVal e As System.EventArgs) Handles DemTextBox.KeyPress
        Try
            FormatVal.Valor(e, DemTextBox, False, ProPublicas.iCasasQtd)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DemTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Shared key handler for the grid and the three entry boxes. Enter walks the entry order Qtd,
    ''' Min (outside manual mode), Dem, and then advances to the next row. Up and Down move rows, F5
    ''' toggles the current row's selection and F6 marks or unmarks all rows.
    ''' </summary>
    Private Sub Enter_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ProdutoDataGridView.KeyDown, _
                                                                                                             QtdTextBox.KeyDown, _
                                                                                                             MinTextBox.KeyDown, _
                                                                                                             DemTextBox.KeyDown
        Dim iCell As Integer = -1
        Dim eDia As System.Windows.Forms.DialogResult = Nothing
        Dim oMSG As New SMessages
        Try
            ' Every key handled here clears the pending selection state held in _bSel and _iSel.
            _bSel = False
            _iSel = -1
            Select Case e.KeyValue
                Case Keys.Enter
                    Select Case sender.name
                        Case "MinTextBox"
                            DemTextBox.Focus()
                            DemTextBox.SelectAll()
                            Exit Sub
                        Case "QtdTextBox"
                            ' A quantity rejected by VerificaQtd stops here, so the row is not
                            ' marked and the cursor stays on the box.
                            If Not VerificaQtd() Then
                                Exit Sub
                            End If
                            ' Confirming a quantity ticks the SEL checkbox of the current row,
                            ' flagging it as counted.
                            ProdutoDataGridView.Rows(Me.ProdutoDataGridView.CurrentRow.Index).Cells(Colunas.SEL).Value = True
                            ' In manual mode the minimum and demand boxes are skipped and Enter
                            ' goes straight to the next row.
                            If Not _bManual Then
                                If MinTextBox.Enabled Then
                                    MinTextBox.Focus()
                                    MinTextBox.SelectAll()
                                    Exit Sub
                                End If
                            End If
                    End Select

                    ' Reached by Enter on DemTextBox, the grid itself, or QtdTextBox when Min is
                    ' skipped. When expiry tracking is on, the lot screen opens before moving on.
                    If VencCheckBox.Checked Then
                        TelaLote()
                    End If

                    NavegaGrid(sender, "P", True)
                Case Keys.Up
                    NavegaGrid(sender, "A", False)
                    ' Marking the key handled keeps the grid from also moving its own selection,
                    ' so each arrow press moves one row through NavegaGrid only.
                    e.Handled = True
                Case Keys.Down
                    NavegaGrid(sender, "P", False)
                    e.Handled = True
                Case Keys.F5
                    ' Row 0's SEL cell stands for the whole column's visibility, so F5 and F6 do
                    ' nothing while the selection column is hidden.
                    If ProdutoDataGridView.Rows(0).Cells(Colunas.SEL).Visible Then
                        iCell = ProdutoDataGridView.CurrentRow.Index
                        ProdutoDataGridView.Rows(iCell).Cells(Colunas.SEL).Value = Not ProdutoDataGridView.Rows(iCell).Cells(Colunas.SEL).Value
                    End If

                Case Keys.F6
                    If ProdutoDataGridView.Rows(0).Cells(Colunas.SEL).Visible Then
                        eDia = oMSG.SvMsgBox("Atenção", "Selecione a Opção:", MessageBoxIcon.Information, "OK;Yes;No;", _
                                             "Marca Todos;Desmarca Todos;Cancela;", Me, Windows.Forms.DialogResult.No, ContentAlignment.MiddleCenter)
                        Select Case eDia
                            Case Windows.Forms.DialogResult.No
                                Exit Sub
                            Case Windows.Forms.DialogResult.OK
                                MarcaProduto(True)
                                Exit Select
                            Case Windows.Forms.DialogResult.Yes
                                MarcaProduto(False)
                                Exit Select
                        End Select
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Enter_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Form-level shortcuts. F9 and F12 call whichever of their paired buttons is enabled, and Alt
    ''' followed by P toggles the product code box.
    ''' </summary>
    Private Sub FormInv001_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try

            Select Case e.KeyCode
                Case Keys.F9
                    If F9Button.Enabled Then
                        F9Button_Click(sender, New EventArgs)
                    ElseIf F9SairButton.Enabled Then
                        F9SairButton_Click(sender, New EventArgs)
                    End If
                    _bAlt = False
                Case Keys.F12
                    If F12Button.Enabled Then
                        F12Button_Click(sender, New EventArgs)
                    ElseIf F12ConfirmaButton.Enabled Then
                        F12ConfirmaButton_Click(sender, New EventArgs)
                    End If
                    _bAlt = False
                ' Alt only arms the shortcut. Every other key resets _bAlt, so P must be the next
                ' key pressed after Alt for the toggle to fire.
                Case Keys.Menu
                    _bAlt = True
                Case Keys.P
                    ' Enabling the code box marks the shortcut label red and moves focus there;
                    ' pressing Alt+P again disables it, restores black and returns focus to the
                    ' quantity box. This has no effect while the grid is empty.
                    If _bAlt AndAlso ProdutoDataGridView.Rows.Count > 0 Then
                        If Not CodProdutoTextBox.Enabled Then
                            CodProdutoTextBox.Enabled = True
                            AtalhoLabel.ForeColor = Color.Red
                            CodProdutoTextBox.Focus()
                            CodProdutoTextBox.Select()
                            CodProdutoTextBox.SelectAll()
                        Else
                            AtalhoLabel.ForeColor = Color.Black
                            CodProdutoTextBox.Enabled = False
                            QtdTextBox.Focus()
                            QtdTextBox.Select()
                            QtdTextBox.SelectAll()
                        End If
                    End If
                    _bAlt = False
                Case Else
                    _bAlt = False
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormInv001_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub MinTextBox_KeyPress(ByVal sender As Object, ByVal e As System.EventArgs) Handles MinTextBox.KeyPress
        Try
            FormatVal.Valor(e, MinTextBox, False, ProPublicas.iCasasQtd)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MinTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enter with a page chosen enables and runs F12 to load that page; with no page, F4 is sent,
    ''' which opens a ComboBox's drop-down list. Escape resets the screen through IniciaTela.
    ''' </summary>
    Private Sub PaginaComboBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PaginaComboBox.KeyDown
        Try
            Select Case e.KeyValue

                Case Keys.Enter
                    If Trim(PaginaComboBox.Text) <> String.Empty Then
                        F12Button.Enabled = True
                        F12Button_Click(sender, New EventArgs)
                    Else
                        SendKeys.Send("{F4}")
                    End If
                Case Keys.Escape
                    IniciaTela()

            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PaginaComboBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Swallowing Tab keeps the grid from moving its current cell. This runs alongside
    ''' Enter_KeyDown, which also handles the grid's KeyDown.
    ''' </summary>
    Private Sub ProdutoDataGridView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ProdutoDataGridView.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Tab
                    e.Handled = True
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Filters the keystroke like the other numeric boxes, and any key press flags the quantity as
    ''' changed through _bSalva, even one the filter rejects.
    ''' </summary>
    Private Sub QtdTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles QtdTextBox.KeyPress
        Try
            FormatVal.Valor(e, QtdTextBox, False, ProPublicas.iCasasQtd)
            _bSalva = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro QtdTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Restricts the catalog and page inputs to digits, while control characters such as Backspace
    ''' still pass.
    ''' </summary>
    Private Sub SomenteNum_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CatalogoTextBox.KeyPress, PaginaComboBox.KeyPress
        Try
            If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro SomenteNum_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the typed quantity may be accepted. Values above 9,999,999 are clamped to
    ''' that limit first. Any value above 100 needs confirmation, so 150 prompts, and 12,000,000 is
    ''' clamped and then prompts too. Answering No resets the box to zero and returns False.
    ''' </summary>
    Private Function VerificaQtd() As Boolean
        Dim bRet As Boolean
        Dim dQtd As Decimal = Nothing
        Try
            bRet = False
            ' Text that cannot be converted, such as an empty box, throws here. The error is
            ' rethrown with the method name and shown by the calling key handler.
            dQtd = Convert.ToDecimal(QtdTextBox.Text)
            If dQtd > 9999999 Then
                dQtd = 9999999
                QtdTextBox.Text = objAUX.FormatDec(dQtd, ProPublicas.iCasasQtd, True)
            End If
            If dQtd > 100 Then
                If MessageBox.Show(Me, "Valor Digitado " & objAUX.FormatDec(dQtd, ProPublicas.iCasasQtd, True) & vbCrLf & "Confirma ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    QtdTextBox.Text = objAUX.FormatDec("0", ProPublicas.iCasasQtd, True)
                    QtdTextBox.SelectAll()
                    Exit Function
                End If
            End If
            bRet = True
        Catch ex As Exception
            Throw New Exception("Erro VerificaQtd" & vbCrLf & ex.Message)
        End Try
        Return bRet
    End Function

#End Region


#Region "BkpPerda"

    ''' <summary>
    ''' Starts Backup on a new background thread only when the previous run has finished, so runs
    ''' never overlap. As a background thread it does not keep the process alive when the form
    ''' closes. _thBackup must already hold a Thread before the first tick.
    ''' </summary>
    Private Sub TimerBkp_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerBkp.Tick
        Try
            If Not _thBackup.IsAlive Then
                _thBackup = New Threading.Thread(AddressOf Backup)
                _thBackup.IsBackground = True
                _thBackup.Start()
            End If
        Catch ex As Exception
            ' On any error the timer is re-enabled so later ticks keep trying.
            TimerBkp.Enabled = True
        End Try
    End Sub

#End Region

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick

    End Sub

    ''' <summary>
    ''' Selecting all the text on focus lets a typed value replace the old quantity instead of
    ''' appending to it; any error here is ignored.
    ''' </summary>
    Private Sub QtdTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles QtdTextBox.GotFocus
        Try
            QtdTextBox.Select()
            QtdTextBox.SelectAll()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the entry boxes and totals in step with the grid's current row. Outside manual mode,
    ''' nothing happens until inventory rows are loaded; in manual mode the grid is filled by hand,
    ''' so the check is skipped.
    ''' </summary>
    Private Sub ProdutoDataGridView_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProdutoDataGridView.SelectionChanged
        Try
            If (_dtInvPrd.Rows.Count = 0) AndAlso Not _bManual Then Exit Sub
            ' Mono raises SelectionChanged inside Rows.Add before the row's values are set.
            If ProdutoDataGridView.CurrentRow.Cells(Colunas.COD_PRODUTO).Value Is Nothing Then Exit Sub

            ' Fills the entry boxes from the new row, then recomputes the totals.
            PreencheCampos()

            AtualizaTotais()

            ' Re-running the expiry checkbox handler refreshes the lot display for the newly
            ' selected product.
            If VencCheckBox.Checked Then VencCheckBox_CheckedChanged(sender, New EventArgs)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoDataGridView_SelectionChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Passing Nothing with True asks FormatVal.Valor to reformat the whole text to iCasasQtd
    ''' decimals when the box loses focus, rather than filter a keystroke.
    ''' </summary>
    Private Sub ValidaCasas_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles QtdTextBox.Validated, MinTextBox.Validated, DemTextBox.Validated
        Try
            FormatVal.Valor(Nothing, sender, True, ProPublicas.iCasasQtd)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ValidaCasas_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#Region " Variaveis Auxiliares "

    ''' <summary>
    ''' _GravaPrd takes no arguments and _MSG takes a single message string; these are the method
    ''' shapes that can be passed to Control.Invoke.
    ''' </summary>
    Public Delegate Sub _GravaPrd()
    Public Delegate Sub _MSG(ByVal sMsg As String)

#End Region

End Class
