' Partial code of the checkout form that works out a sale's client discount settings and promotion
' label, and shows the current product's picture. It spreads a budget's service and freight
' charges over the sale items, checks PBM duration and lots, and resets the screen after a sale.
' It also groups ordered items, hands control to the delivery screen, and merges a repeated
' product into an existing grid line. All of it reads and writes shared form state:
' publica.oCliDataRow, _drPromocao, _EnumTipoDesconto, _strOrcamento and _strVenda. It also reads
' and writes ProdutoDataGridView, whose cells are always addressed by fixed column index, so
' column order in the grid is a precondition everywhere.
Imports System.Data.SqlClient

Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports Conexao
Imports ImpressoraFiscal
Imports ClassSAT
Imports ClassNota
Imports clsTEF
Imports Quitacao
Imports Integracao

Imports TorneRia
Imports Entregas
Imports Auxiliares
Imports Almevik
Imports Almevik.ClassEstrutura
Imports ClassPrint
Imports Almevik.Venda
Imports clsBarrasQrCode
Imports PDVVUF
Imports System.IO
Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

#Region "Promocao e Descontos"

    ''' <summary>
    ''' Sets the discount flags and discount type from the selected client row, then rebuilds
    ''' PromoLabel as the promotion description followed by " / " and the client's trade name. The
    ''' discount type is taken from the client's COD_TIPO_DESCONTO, else from the company's
    ''' COD_DESCONTO_VENDEDOR, else 1. Errors are only shown, not rethrown, and _oMsg is closed in
    ''' every case.
    ''' </summary>
    Private Sub DadosCliente()
        Try
            If (Not publica.oCliDataRow Is Nothing) Then
                ' Only "S" after trimming and upper-casing turns the flag on; empty or any other
                ' value gives False.
                Me._bSobrepoeDescCli = Trim(publica.oCliDataRow.Item("COD_SOBREPOSICAO_DESCONTO").ToString.ToUpper()) = "S"
                Me._bFixaPromo = Trim(publica.oCliDataRow.Item("FLAG_FIXA_PROMOCAO").ToString.ToUpper) = "S"
                ' _drPromocao is replaced only when the client has a promotion code; otherwise
                ' whatever promotion was already loaded is kept and still drives the label below.
                If Trim(publica.oCliDataRow.Item("COD_PROMOCAO").ToString) <> String.Empty Then
                    Me._drPromocao = Nothing
                    Me._drPromocao = FuncoesClass.PesquisaPromocao(Trim(publica.oCliDataRow.Item("COD_PROMOCAO")), Me._oComandoLocal)
                End If
                'onde verifica desconto a ser utilizado, verifica no cliente e depois na empresa.
                If (Trim(publica.oCliDataRow.Item("COD_TIPO_DESCONTO").ToString) <> String.Empty) Then
                    ' CInt throws on a non-numeric code, which jumps to the Catch and leaves the
                    ' label not rebuilt.
                    Me._EnumTipoDesconto = CInt(Trim(publica.oCliDataRow.Item("COD_TIPO_DESCONTO").ToString))
                Else
                    If (Auxiliares.Publicas.drEmpresa.Item("COD_DESCONTO_VENDEDOR").ToString.Trim <> String.Empty) Then
                        Me._EnumTipoDesconto = CInt(Auxiliares.Publicas.drEmpresa.Item("COD_DESCONTO_VENDEDOR").ToString.Trim)
                    Else
                        Me._EnumTipoDesconto = 1
                    End If
                End If
                Me.PromoLabel.Text += " / " & Trim(publica.oCliDataRow.Item("NOME_FANTASIA").ToString)
            Else
                Me._bSobrepoeDescCli = False
                Me._bFixaPromo = False
                If (Auxiliares.Publicas.drEmpresa.Item("COD_DESCONTO_VENDEDOR").ToString.Trim <> String.Empty) Then
                    Me._EnumTipoDesconto = CInt(Auxiliares.Publicas.drEmpresa.Item("COD_DESCONTO_VENDEDOR").ToString.Trim)
                Else
                    Me._EnumTipoDesconto = 1
                End If
            End If

            If (Not Me._drPromocao Is Nothing) Then
                ' The label text is set here from scratch, so anything appended to it earlier in
                ' this method is discarded.
                Me.PromoLabel.Text = Trim(Me._drPromocao.Item("DSC_PROMOCAO").ToString)
            Else
                Me.PromoLabel.Text = String.Empty
            End If

            If (Not publica.oCliDataRow Is Nothing) Then
                Me.PromoLabel.Text += " / " & Trim(publica.oCliDataRow.Item("NOME_FANTASIA").ToString)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DadosCliente", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShow(Me._oMsg)
        End Try
    End Sub


#End Region

#Region "Visual"

    ''' <summary>
    ''' Shows &lt;current directory&gt;\imagem\&lt;code&gt;.jpg in LogoPictureBox, or the built-in
    ''' default image when the code is blank or no such file exists.
    ''' </summary>
    Private Sub DisplayImagemProduto(sCodProduto As String)
        If sCodProduto Is Nothing Then sCodProduto = String.Empty
        sCodProduto = sCodProduto.Trim

        If sCodProduto <> "" Then
            ' sCodProduto is reused to hold the full path; it is cleared when the file is missing,
            ' which is what selects the default image below.
            sCodProduto = Path.Combine(CurDir(), "imagem\" & sCodProduto & ".jpg")

            If Not File.Exists(sCodProduto) Then
                sCodProduto = ""
            Else
                Try
                    ' The old image is kept, replaced, and only then disposed, so the picture box
                    ' never holds a disposed image. If the bitmap fails to load, the error is
                    ' swallowed and the previous image stays, because the path is still non-empty
                    ' and the default branch is skipped.
                    Dim oImagemAnterior As Drawing.Image = Me.LogoPictureBox.Image
                    Me.LogoPictureBox.Image = New Drawing.Bitmap(sCodProduto)
                    If oImagemAnterior IsNot Nothing Then oImagemAnterior.Dispose()

                Catch ex As Exception

                End Try
            End If
        End If

        If sCodProduto = "" Then
            Dim oImagemPadraoAnterior As Drawing.Image = Me.LogoPictureBox.Image
            Me.LogoPictureBox.Image = My.Resources.LogoPictureBox_Image
            If oImagemPadraoAnterior IsNot Nothing Then oImagemPadraoAnterior.Dispose()

            ' Runs the grid's RowsAdded handler directly with Nothing for both arguments, so that
            ' handler must not rely on sender or e.
            Call ProdutoDataGridView_RowsAdded(Nothing, Nothing)
        End If
    End Sub

#End Region

#Region "Rotina Servico/Produto"

    ''' <summary>
    ''' Adds this item's share of the budget's service value to dVLR_OUTROS and its share of freight
    ''' to dVLR_FRETE. The share is the item's net value as a percentage of the sale total. For
    ''' example, an item worth 50.00 in a 200.00 sale is 25.00%, so a service of 8.00 gives it 2.00.
    ''' dAuxServico and dAuxFrete carry the running sums between calls.
    ''' </summary>
    Private Sub DistribuirServicoProduto(ByRef _strItens As TB_ITENS_MOVIMENTACAO, ByRef dAuxServico As Decimal, ByRef dAuxFrete As Decimal, bUltimo As Boolean)
        Try
            Dim dPercent As Decimal
            Dim dValor As Decimal

            If Me._strOrcamento.dVLR_SERVICO > 0 Then
                ' A sale total of zero throws a divide-by-zero, which is rewrapped below with the
                ' method name.
                dPercent = objAUX.FormatDec((_strItens.dVLR_LIQUIDO * 100) / Me._strVenda.dVLR_VENDA, 2, True)
                dValor = objAUX.FormatDec((Me._strOrcamento.dVLR_SERVICO * dPercent) / 100, 2, True)
                dAuxServico += dValor
                ' Only the last item takes the leftover. In the example it gets 3.34, so the parts
                ' add up to exactly 10.00. This works only if the caller starts both accumulators
                ' at zero and sets bUltimo on the final item alone. When the rounded parts go over
                ' the total, the excess is taken back from the last item.
                If bUltimo Then
                    If Me._strOrcamento.dVLR_SERVICO <> dAuxServico Then
                        dValor += (Me._strOrcamento.dVLR_SERVICO - dAuxServico)
                        dAuxServico += (Me._strOrcamento.dVLR_SERVICO - dAuxServico)
                    End If

                End If
                ' The share is added, not assigned, so calling this twice for the same item counts
                ' it twice.
                _strItens.dVLR_OUTROS += dValor
            End If

            ' Clears the service results so the freight calculation starts from zero; Nothing for
            ' Decimal is 0.
            dValor = Nothing
            dPercent = Nothing
            If Me._strOrcamento.dVLR_FRETE > 0 Then
                dPercent = objAUX.FormatDec((_strItens.dVLR_LIQUIDO * 100) / Me._strVenda.dVLR_VENDA, 2, True)
                dValor = objAUX.FormatDec((Me._strOrcamento.dVLR_FRETE * dPercent) / 100, 2, True)
                dAuxFrete += dValor
                ' Same last-item balancing as for the service value, applied to freight with its
                ' own accumulator.
                If bUltimo Then
                    If Me._strOrcamento.dVLR_FRETE <> dAuxFrete Then
                        dValor += (Me._strOrcamento.dVLR_FRETE - dAuxFrete)
                        dAuxFrete += (Me._strOrcamento.dVLR_FRETE - dAuxFrete)
                    End If
                End If
                _strItens.dVLR_FRETE += dValor
            End If

        Catch ex As Exception
            ' Only the message is carried forward; the original exception type and stack are not
            ' kept.
            Throw New Exception("Erro DistribuirServicoProduto" & vbCrLf & ex.Message)
        End Try
    End Sub

#End Region

#Region "Rotinas PBM"

    ''' <summary>
    ''' Only for companies whose COD_RAMO is "M" does this call FuncoesClass.Duracao. It returns
    ''' True only when that call succeeds and yields at least one lot row; for any other branch it
    ''' returns False. The lot table and both quantities are reset first, so the caller never sees
    ''' values from a previous product.
    ''' </summary>
    Private Function DuracaoPbm(drProdto As DataRow, ByRef DtLote As DataTable, ByRef dQtdReceita As Decimal, ByRef dUtilizacaoDia As Decimal) As Boolean
        Dim bRetorno As Boolean
        Dim dQtdItem As Decimal = 0
        Dim sNumeroVenda As String
        Dim dCodProduto As Decimal = 0
        Dim bReceita As Boolean
        Try
            bRetorno = False
            ' Single-lot mode stays on unless the authorized PBM code is exactly "T"; a missing or
            ' empty code keeps it True.
            Dim bUniLote As Boolean = True
            DtLote = New DataTable
            dQtdReceita = 0
            dUtilizacaoDia = 0
            dQtdItem = drProdto.Item("QTD_PEDIDO")
            If Trim(Auxiliares.Publicas.drEmpresa.Item("COD_RAMO").ToString.ToUpper) = "M" Then
                If Not Me._strPbmAut.sCodPbm Is Nothing Then
                    If Me._strPbmAut.sCodPbm <> String.Empty Then
                        bUniLote = Me._strPbmAut.sCodPbm <> "T"
                    End If
                End If
                bRetorno = FuncoesClass.Duracao(dQtdItem, DtLote, sNumeroVenda, dCodProduto, dUtilizacaoDia, dQtdReceita, drProdto,
                                                Me._bReceitaIde, Me, publica.oCliDataRow, True, Me._strVenda.sNRO_VENDA, bUniLote)
                ' Keeps Duracao's own answer so the error message can report it even after the lot
                ' check changes bRetorno.
                bReceita = bRetorno
                If bRetorno Then
                    bRetorno = (Not DtLote Is Nothing AndAlso DtLote.Rows.Count > 0)
                End If
            End If

        Catch ex As Exception
            Throw New Exception("Erro DuracaoPBM =" & bReceita & vbCrLf & ex.Message)
        End Try
        Return bRetorno
    End Function

#End Region

#Region "Encerra Tela"
    ''' <summary>
    ''' After a finished sale, clears the sale number and screen and opens a new budget. The result
    ''' is IniciaTelaCheck's answer, but stays True if IniciaOrcamento fails. Otherwise it only
    ''' re-enables the buttons and clears the totals.
    ''' </summary>
    Private Function EncerraTelaCheck(Optional bFinalizou As Boolean = False) As Boolean
        Dim bRetorno As Boolean
        Try
            bRetorno = True
            If bFinalizou Then
                Me.NroVendaTextBox.Text = String.Empty
                Call LimpaTela1(True, False)
                If IniciaOrcamento() Then
                    bRetorno = IniciaTelaCheck(True, True)
                End If
            Else
                Call AtivaBotoes(True)
                Call LimpaTotais()
            End If
        Catch ex As Exception
            Throw New Exception("Erro EncerraTelaCheck" & vbCrLf & ex.Message)
        End Try
        Return bRetorno
    End Function

#End Region

#Region "Encomenda"
    ''' <summary>
    ''' Adds grid row icount to the ordered-products table keyed by product code in cell 2. The
    ''' quantity comes from cell 14 and the unit value from cell 12. A repeated code has its
    ''' quantity summed, and the first unit value is kept. dtPrdEnc must not be Nothing; that error
    ''' is shown, not rethrown.
    ''' </summary>
    Private Sub Encomenda(icount As Integer, ByRef dtPrdEnc As DataTable)
        Dim bachou As Boolean = False
        Try
            With Me.ProdutoDataGridView.Rows.Item(icount)
                If dtPrdEnc.Rows.Count = 0 Then
                    ' An empty table is replaced by a new one through ByRef, so the caller's
                    ' variable points to the new three-column table.
                    dtPrdEnc = New DataTable
                    With dtPrdEnc
                        .Columns.Add("COD_PRODUTO")
                        .Columns.Add("QTD_PEDIDO")
                        .Columns.Add("VLR_UNITARIO")
                    End With
                Else
                    For irow As Integer = 0 To dtPrdEnc.Rows.Count - 1
                        ' Codes are stored trimmed, so the cell value is trimmed before comparing;
                        ' a null cell makes the late-bound Trim throw.
                        If dtPrdEnc.Rows(irow).Item("COD_PRODUTO") = .Cells(2).Value.TRIM Then
                            ' The columns are added without a type, so values are held as text and
                            ' the quantity is converted back to Decimal before summing.
                            dtPrdEnc.Rows(irow).Item("QTD_PEDIDO") = Convert.ToDecimal(dtPrdEnc.Rows(irow).Item("QTD_PEDIDO")) + Convert.ToDecimal(.Cells(14).Value)
                            bachou = True
                            Exit For
                        End If
                    Next
                End If

                If Not bachou Then
                    dtPrdEnc.Rows.Add(.Cells(2).Value.TRIM, Convert.ToDecimal(.Cells(14).Value), Convert.ToDecimal(.Cells(12).Value))

                End If
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Encomenda", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "Entrega"
    ''' <summary>
    ''' Requires permission 163 for the cashier user in the current store, and VerificaAbandono must
    ''' allow leaving the current sale. It then closes the budget, resets the screen and opens the
    ''' delivery form modally while the checkout is hidden. Afterwards the checkout is shown again
    ''' and a new budget is started.
    ''' </summary>
    Private Sub Entrega()
        ' Created before the Try so the Finally can dispose it on every path, including the
        ' unauthorized one.
        Dim fEntregas As New Entregas.FormEntregas
        Try
            If Permissao.Autoriza_Modulo_Funcao(163, _drCaixa.Item("COD_USUARIO_SISTEMA").ToString(), ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, "", False) Then
                If VerificaAbandono() Then
                    Call FinalizaOrc(True)
                    Call EncerraTelaCheck(False)
                    Call LimpaTela1(True, False)
                    fEntregas._bAutori = _bTotal
                    fEntregas._bCaixa = True
                    fEntregas._bOnline = False
                    fEntregas._sCodCaixa = _drCaixa.Item("COD_USUARIO_SISTEMA").ToString
                    fEntregas._sDscCaixa = _drCaixa.Item("DSC_USUARIO_SISTEMA").ToString
                    Me.Hide()
                    ' ShowDialog blocks here until the delivery form closes; the checkout stays
                    ' hidden during that time.
                    fEntregas.ShowDialog(Me)
                    Me.Visible = True
                    If IniciaOrcamento() Then
                        Call IniciaTelaCheck(True, False)
                    End If
                End If
            Else

                MessageBox.Show(Me, "Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            Throw New Exception("Erro Entrega " & ControlChars.CrLf & ex.Message)
        Finally
            fEntregas.Dispose()
        End Try
    End Sub

#End Region


#Region "Rotinas de Montagem da Tela"


    ''' <summary>
    ''' When joining is enabled, looks for an existing grid line of the same product and adds the
    ''' new quantity to it. When a lot number is given, the lot, dates and movement must match too.
    ''' The line is then repriced and its totals recomputed, and iItem is set to the row index.
    ''' Returns False when no line matches, the grid is empty, joining is off, or _bEcf is set.
    ''' </summary>
    Private Function ExisteProd(strLote As TB_LOTE, ByRef dQtd As Decimal, ByRef dVlrFinal As Decimal, ByRef dQtdApli As Decimal, ByRef sViaApli As String, ByRef iItem As Integer, bCartao As Boolean) As Boolean
        Dim bRetorno As Boolean
        Dim dVlrUnit As Decimal
        Dim dVlrDesc As Decimal
        Dim dVlrAcre As Decimal
        Dim dPercentual As Decimal
        Dim dPerDesc As Decimal
        Dim dOther As Decimal
        Dim dVlrTotDesp As Decimal
        Dim sCodPbmCred As String = New String("")
        Dim dReceita As Decimal
        Dim sJunta As String = New String("")

        Try
            ' "S" is the default; the Checkout/"Junta Produto" entry of online.ini can set it to
            ' "N" to turn joining off.
            sJunta = "S"
            objINI.VarIni("Checkout", "Junta Produto", sJunta, CurDir() & "\online.ini", "RW")
            If sJunta.ToUpper = "N" OrElse Me._bEcf Then
                Return False

            End If
            If Me.ProdutoDataGridView.Rows.Count > 0 Then
                If Convert.ToString(strLote.sNRO_LOTE).Trim <> String.Empty Then
                    For icount As Integer = 0 To Me.ProdutoDataGridView.Rows.Count - 1
                        With Me.ProdutoDataGridView.Rows.Item(icount)
                            ' Rows marked "C" in cell 7 are skipped; a merged row is set to "V"
                            ' further down.
                            If (.Cells(7).Value <> "C") Then

                                If (.Cells(2).Value = Me._drProd.Item("COD_PRODUTO")) Then

                                    If (Convert.ToString(.Cells(74).Value).Trim = strLote.sNRO_LOTE) Then
                                        If (Convert.ToString(.Cells(75).Value).Trim = strLote.sDTA_VENCIMENTO) Then
                                            If (Convert.ToString(.Cells(76).Value).Trim = strLote.sDTA_FABRICACAO) Then
                                                If (.Cells(108).Value = strLote.sNRO_MOVIMENTACAO) Then
                                                    If .Cells(109).Value = strLote.sDTA_MOVIMENTACAO Then
                                                        ' Only lines with a non-negative quantity can take
                                                        ' the merge; the first match wins.
                                                        If Convert.ToDecimal(.Cells(14).Value) >= 0 Then
                                                            bRetorno = True
                                                            iItem = icount
                                                            Exit For
                                                        End If
                                                    End If

                                                End If
                                            End If
                                        End If
                                    End If

                                End If

                            End If

                        End With
                    Next
                Else
                    For icount As Integer = 0 To Me.ProdutoDataGridView.Rows.Count - 1
                        With Me.ProdutoDataGridView.Rows.Item(icount)
                            If (.Cells(7).Value <> "C") Then

                                If (.Cells(2).Value = Me._drProd.Item("COD_PRODUTO")) Then

                                        If Convert.ToDecimal(.Cells(14).Value) >= 0 Then
                                            bRetorno = True
                                            iItem = icount
                                            Exit For
                                        End If

                                End If

                            End If

                        End With
                    Next
                End If
                If (bRetorno) Then
                    Dim dRow As DataGridViewRow = Me.ProdutoDataGridView.Rows.Item(iItem)

                    ' The unit price comes from the current product record, not the row, so
                    ' merging reprices the whole line.
                    dVlrUnit = objAUX.FormatDec(Me._drProd.Item("VALOR_VENDA"), ProPublicas.iCasasVlr, True)
                    dVlrAcre = CDec(dRow.Cells(26).Value)
                    dVlrDesc = CDec(dRow.Cells(29).Value)
                    sCodPbmCred = Convert.ToString(dRow.Cells(16).Value)
                    If Convert.ToString(dRow.Cells(71).Value).Trim <> String.Empty Then
                        dReceita = Convert.ToDecimal(dRow.Cells(71).Value)
                    End If
                    ' When bCartao is set, the row keeps its own percent discount (cells 24 and
                    ' 27). Otherwise the percent comes from PerDescTextBox, e.g. 10 on a 10.00
                    ' unit gives 1.00 per unit.
                    If Not bCartao Then
                        If Me.PerDescTextBox.Text <> String.Empty AndAlso Convert.ToDecimal(Me.PerDescTextBox.Text) > 0 Then
                            dPerDesc = Convert.ToDecimal(Me.PerDescTextBox.Text)
                            dOther = objAUX.FormatDec((dPerDesc * dVlrUnit) / 100, 2, True)
                        Else
                            dPerDesc = 0
                            dOther = 0
                        End If
                    Else
                        dPerDesc = CDec(dRow.Cells(24).Value)
                        dOther = CDec(dRow.Cells(27).Value)
                    End If

                    'qtd  
                    If Convert.ToString(dRow.Cells(14).Value) <> String.Empty Then
                        ' dQtd arrives holding the new quantity and, through ByRef, returns the
                        ' combined one: 2 added to a line of 3 gives 5.
                        dQtd += objAUX.FormatDec(dRow.Cells(14).Value, ProPublicas.iCasasQtd, True)
                    End If
                    dVlrTotDesp = objAUX.FormatDec(dQtd * dVlrUnit, 2, Me._bTrunca)

                    dRow.Cells(12).Value = objAUX.FormatDec(dVlrUnit, ProPublicas.iCasasVlr, True)
                    dRow.Cells(13).Value = dRow.Cells(12).Value
                    dRow.Cells(14).Value = objAUX.FormatDec(dQtd, ProPublicas.iCasasQtd, True)

                    ' These discount cells are blanked first and refilled below from the
                    ' recomputed values.
                    dRow.Cells(19).Value = String.Empty
                    dRow.Cells(21).Value = String.Empty
                    dRow.Cells(20).Value = String.Empty
                    dRow.Cells(22).Value = String.Empty

                    dRow.Cells(15).Value = dVlrTotDesp
                    dRow.Cells(8).Value = Me._drProd.Item("QTA_ESTOQUE")
                    dRow.Cells(26).Value = objAUX.FormatDec(dVlrAcre, 2, True)
                    dRow.Cells(29).Value = objAUX.FormatDec(dVlrDesc, ProPublicas.iCasasVlr, True)
                    ' Cell 13 ends up as unit price minus the cell 29 discount, replacing the
                    ' plain copy of the unit price made just above.
                    dRow.Cells(13).Value = objAUX.FormatDec(dVlrUnit - dVlrDesc, ProPublicas.iCasasVlr, True)
                    dRow.Cells(24).Value = objAUX.FormatDec(dPerDesc, 2, True)
                    dRow.Cells(27).Value = objAUX.FormatDec(dOther, ProPublicas.iCasasVlr, True)
                    dVlrFinal = CType(dRow.Cells(12).Value * dQtd, Decimal)
                    ' Net value is gross minus per-unit discounts (cells 27+28+29) times quantity.
                    ' For a 10.00 unit, 5 units and discounts of 0.50+0+1.00, that is 50.00 - 7.50
                    ' = 42.50.
                    dVlrFinal = objAUX.FormatDec(dVlrFinal - ((dRow.Cells(27).Value + dRow.Cells(28).Value + dRow.Cells(29).Value) * dQtd), 2, True)
                    dRow.Cells(30).Value = dVlrFinal 'valor liquido
                    dRow.Cells(16).Value = sCodPbmCred

                    dRow.Cells(21).Value = objAUX.FormatDec(((dRow.Cells(27).Value + dRow.Cells(28).Value + dRow.Cells(29).Value) * dQtd), ProPublicas.iCasasVlr, True)
                    dRow.Cells(22).Value = dRow.Cells(21).Value
                    'desconto em porcentagem
                    dPercentual = CType(dRow.Cells(21).Value * 100, Decimal)
                    ' A zero quantity gives 0%. With a positive quantity and a zero unit price the
                    ' division throws, and that is rewrapped below. In the example,
                    ' 7.50*100/(10.00*5) gives 15.00.
                    If dQtd > 0 Then
                        dPercentual = CType(dPercentual / (dVlrUnit * dQtd), Decimal)
                    Else
                        dPercentual = 0
                    End If
                    dRow.Cells(19).Value = objAUX.FormatDec(dPercentual, 2, True)
                    dRow.Cells(20).Value = dRow.Cells(19).Value

                    Dim dRowTemp As DataGridViewRow = Me.ProdutoDataGridView.Rows.Item(iItem)
                    Call FuncoesClass.DisplayBlankIfZero(dRowTemp)

                    dRow.Cells(7).Value = "V"
                    ' Lot cells are rewritten only when a lot number and both dates are present;
                    ' otherwise the line keeps its existing lot data.
                    If Not strLote.sNRO_LOTE Is Nothing AndAlso strLote.sNRO_LOTE.Trim() <> String.Empty Then
                        If (Not strLote.sDTA_FABRICACAO Is Nothing) Then
                            If (Not strLote.sDTA_VENCIMENTO Is Nothing) Then
                                dRow.Cells(74).Value = Convert.ToString(strLote.sNRO_LOTE).Trim
                                dRow.Cells(76).Value = Convert.ToString(strLote.sDTA_FABRICACAO).Trim
                                dRow.Cells(75).Value = Convert.ToString(strLote.sDTA_VENCIMENTO).Trim
                            End If

                        End If
                    End If

                    ' The application fields are overwritten with the caller's values. The
                    ' prescription cell gets back the value read earlier, or 0 if it was blank.
                    dRow.Cells(73).Value = sViaApli
                    dRow.Cells(72).Value = dQtdApli
                    dRow.Cells(71).Value = dReceita

                End If
            End If

        Catch ex As Exception
            Throw New Exception("Erro ExisteProd" & vbCrLf & ex.Message)
        End Try
        Return bRetorno
    End Function
#End Region

End Class
