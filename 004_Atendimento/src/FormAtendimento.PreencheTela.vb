' Handles the product-entry side of a sales screen and a few other form actions. After a product
' lookup sets _drProd, PreencheTela checks stock, promotion, price, scale weight and
' controlled-drug rules, then either moves focus to the next field or adds the item through
' PreencheProduto. When any check refuses the product, it clears _drProd and returns focus to
' ProdutoTextBox. The grid handlers limit which cells can be edited and refresh state when the
' selection changes. The print handler draws lines from the shared reader _ReadFileImprimir, one
' page per call; Orcamento shows a report for the selected quotation, and Sair records the close
' before closing the form.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Math
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.IO
Imports Auxiliares.Auxiliar
Imports Auxiliares.Desconto
Imports Auxiliares.ImpressoraNaoFiscal
Imports Auxiliares.ImpressoraFiscal
Imports Boleto.Boleto
Imports Almevik
Imports Almevik.ClassEstrutura
Imports Almevik.ProPublicas
Imports Almevik.Desconto
Imports Auxiliares
Imports Identificacao
Imports Conexao
Imports Conexao.ADOSeven
Imports Integracao
Imports TorneRia
Imports clsTEF
Imports ClassPrint
Imports Entregas
Imports ZENRERA
Imports clsBarrasQrCode
Imports System.Data.DataTableExtensions
Imports GeraPaf.GeraPaf
Imports VUF_2017
Imports clsBalanca

Partial Public Class FormAtendimento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Read only by PreencheTela: when True the last row of _dtReceita is checked through Drogaria,
    ''' and when False a product flagged as controlled is shown a warning and discarded.
    ''' </summary>
    Dim _bReceitaIde As Boolean
    ''' <summary>
    ''' Adds one item row to the grid through AlimentaGridItensF3, passing the summed discount
    ''' percentage and the total discount value for the ordered quantity. Returns True only when the
    ''' row was passed on, and False on a skipped item or an error.
    ''' </summary>
    Private Function PreencheProdutoGridF3(ByVal drItens As DataRow, ByRef dgvAux As DataGridView, ByRef iSeq As String, Optional ByVal bReceita As Boolean = True) As Boolean
        Dim strVlr As String = String.Empty
        Dim iVlr As Decimal = 0
        Dim iDesc As Decimal = 0
        Dim iLine As Integer = dgvAux.Rows.Count - 1
        Try
            ' Set to False first, so the early Exit Function below and any exception both leave
            ' the result False.
            PreencheProdutoGridF3 = False
            ' The three percentages are added, not compounded: 10, 5 and 0 give 15.
            iDesc = drItens("PER_DESC_1") + drItens("PER_DESC_2") + drItens("PER_DESC_3")
            ' The per-unit discount values are added, then multiplied by the ordered quantity:
            ' (1.50 + 0.50 + 0) × 4 = 8.00 for the whole line.
            iVlr = (drItens("VLR_DESC_1") + drItens("VLR_DESC_2") + drItens("VLR_DESC_3")) * drItens("QTD_PEDIDO")
            ' An item with status "T" and zero ordered quantity is skipped silently, with no
            ' message.
            If drItens("STS_ITEM_ORCAMENTO") = "T" AndAlso drItens("QTD_PEDIDO") = 0 Then Exit Function
            AlimentaGridItensF3(drItens, dgvAux, iSeq, iDesc, iVlr, bReceita)
            PreencheProdutoGridF3 = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PreencheProdutoGridF3", MessageBoxButtons.OK, MessageBoxIcon.Error)
            PreencheProdutoGridF3 = False
        End Try
    End Function
    ''' <summary>
    ''' Runs once a product row is in _drProd and decides what happens next. Fields are cleared
    ''' first. Stock, promotion and price-limit checks can discard the product, and scale or barcode
    ''' quantities can continue entry by simulating Enter. Otherwise focus moves to the first field
    ''' that still needs input.
    ''' </summary>
    Private Sub PreencheTela()
        Dim strSaldoReceita As String = String.Empty
        Dim strMsg As String = String.Empty
        Dim sUser As String = String.Empty
        Dim sMsgAux As String = String.Empty
        Dim drEstoque As DataTable = Nothing
        Dim bProduto, bVendaNormal,
            bPromo, bPrecoLimite As Boolean
        Try
            bVendaNormal = False
            bProduto = False
            bPromo = False
            bPrecoLimite = False
            Call LimpaCamposProduto()
            If Not _drProd Is Nothing Then
                Me.ProdutoTextBox.Text = _drProd.Item("DSC_PRODUTO")
                ' The quantity of this product already in the grid is added to the typed quantity,
                ' so stock is checked for the whole sale. For example, 3 already listed plus 2
                ' typed checks 5.
                Dim QtdProdVendido As Decimal = VerificaQtdProd(Me.ProdutoDataGridView, _drProd.Item("COD_PRODUTO"))
                '**SEM CONTROLE DE ESTOQUE
                If _bSemEstoque OrElse _drProd.Item("FLAG_CONTROLE").ToString.Trim = "S" Then
                    ' When VerificaEstoque refuses, the product is dropped and the product box is
                    ' selected for a new code.
                    If VerificaEstoque((CDbl(QtdTextBox.Text) + QtdProdVendido), ProPublicas.sUser, NroVendaTextBox.Text.Trim, _drProd, _oComandoLocal, , _bSemEstPsi, _bAutori) = False Then
                        _drProd = Nothing : ProdutoTextBox.Select() : ProdutoTextBox.SelectAll()
                        Exit Sub
                    End If
                End If
                ' Cleared before a promotion source is chosen, so a row left from the previous
                ' product is not reused.
                _drPrdPromo = Nothing
                ' An active promotion takes priority. Its code goes in strMsg, and bPromo is True
                ' only when its FLAG_TABELA is "L".
                If _drPromocao IsNot Nothing Then
                    'Produto Promocaional
                    strMsg = _drPromocao.Item("COD_PROMOCAO").ToString.Trim
                    bPromo = _drPromocao.Item("FLAG_TABELA").ToString.ToUpper = "L"
                ElseIf Not drEmpresa.Item("COD_TABELA_PADRAO").ToString = String.Empty AndAlso
                    Not drEmpresa.Item("COD_TABELA_PADRAO").ToString.Trim = "0" Then
                    ' With no active promotion, the company's default table is used when it is
                    ' neither empty nor "0"; its promotion code is passed separately in sMsgAux.
                    _drPrdPromo = PesquisaPromocao(drEmpresa.Item("COD_TABELA_PADRAO").ToString.Trim, _oComandoLocal)
                    If _drPrdPromo IsNot Nothing Then sMsgAux = _drPrdPromo.Item("COD_PROMOCAO").ToString.Trim Else strMsg = String.Empty
                Else
                    strMsg = String.Empty
                End If
                ' PromocaoProduto gives the promotion row for this product, or Nothing, and sets
                ' bPrecoLimite. When bPrecoLimite comes back True, the whole flow below is skipped
                ' and the product is discarded in the final Else.
                _drPrdPromo = PromocaoProduto(_oComandoLocal, _drProd, strMsg, bPromo, Me, bPrecoLimite, sMsgAux)
                If bPrecoLimite = False Then
                    ' The price shown is the product's VALOR_VENDA, formatted with the configured
                    ' number of decimal places.
                    Me.ValorTextBox.Text = objAUX.FormatDec(CStr(_drProd.Item("VALOR_VENDA")), ProPublicas.iCasasVlr)
                    ' Whether the value box can be edited depends on the F8 state, the alteration
                    ' permission as "S" or "N", the seller's ID_ALTERA_VALORES, and whether the
                    ' price is zero.
                    Me.ValorTextBox.Enabled = VerificaValor(_bF8, IIf(_bAlteracaoValor = True, "S", "N"), _drVendedor.Item("ID_ALTERA_VALORES").ToString.ToUpper, ValorTextBox.Text = 0)
                    ' A promotion whose table flag is anything but "Q" marks the sale as normal,
                    ' which later affects which field gets focus and whether F10 runs.
                    If Not _drPrdPromo Is Nothing AndAlso _drPrdPromo.Item("FLAG_TABELA") <> "Q" Then
                        bVendaNormal = True
                    Else
                        '*** ALTERACAO *** VERIFICA VALIDADE DO PRODUTO => QUANDO SAO PRODUTOS DE TROCA COM PRAZO DE VALIDADE VENCIDO
                        If _drProd.Item("DTA_VALIDADE").ToString <> String.Empty AndAlso _oData.DToDT(_drProd.Item("DTA_VALIDADE")) >= _oData.DToDT(drEmpresa.Item("DTA_FATURAMENTO").ToString) Then
                            ' The date check above only applies when DTA_VALIDADE is not empty; an
                            ' empty date leaves bVendaNormal False.
                            If _drProd.Item("PORCENTO_DESCONTO") > 0 OrElse _drProd.Item("VALOR_DESCONTO_1") > 0 Then
                                bVendaNormal = True
                            End If
                        End If
                        '*** FIM DA ALTERACAO
                    End If
                    ' A product of type "P", on a terminal with a scale code, takes its quantity
                    ' from the scale. A failed reading discards the product. A good reading fills
                    ' the quantity and simulates Enter, so entry continues without typing.
                    If _drProd.Item("COD_TIPO_PRODUTO").ToString = "P" AndAlso _drTerminal IsNot Nothing AndAlso Not String.IsNullOrEmpty(_drTerminal.Item("COD_BALANCA").ToString.Trim) = True Then
                        If BuscarPesoBalanca(_drTerminal.Item("COD_BALANCA").ToString.Trim, _drTerminal.Item("DSC_BALANCA").ToString.Trim, _drTerminal.Item("FLG_PADRAO_BALANCA").ToString.Trim, _drTerminal.Item("IDE_PORTA_BALANCA").ToString.Trim, _drTerminal.Item("DSC_AUXILIAR_BALANCA").ToString.Trim, _drTerminal.Item("COD_TERMINAL").ToString.Trim, ValorTextBox.Text) = False Then
                            _drProd = Nothing : ProdutoTextBox.Select() : ProdutoTextBox.SelectAll()
                            Exit Sub
                        Else
                            QtdTextBox.Text = objAUX.FormatDec(Balanca._Peso, ProPublicas.iCasasQtd)
                            Call Enter_KeyDown(Me.QtdTextBox, New System.Windows.Forms.KeyEventArgs(Keys.Enter))
                        End If
                    ElseIf Trim(drEmpresa.Item("COD_RAMO").ToString.ToUpper) = "M" Then
                        If _drVendedor.Item("FLG_CONTROLADOS_SEM_RECEITA").ToString.Trim <> "S" Then
                            ProPublicas.Configuracao(Me, "PSICO", "CONTROLE", strMsg)
                            If strMsg.ToUpper.Trim <> "N" Then
                                If _bReceitaIde Then
                                    ' The most recent prescription row, the last in _dtReceita, is
                                    ' the one checked; Drogaria returning False marks the sale as
                                    ' normal.
                                    _iRec = _dtReceita.Rows.Count - 1
                                    bVendaNormal = (Drogaria(Me, _drProd, _dtReceita.Rows(_iRec)) = False)
                                Else
                                    If _drProd.Item("FLAG_CONTROLE").ToString.Trim = "S" Then
                                        bVendaNormal = True
                                        MessageBox.Show(Me, "Produto " & _drProd.Item("DSC_PRODUTO") & " CONTROLADO, " & vbCrLf & "Sem Identificação de Cliente e/ou Receita !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    End If
                                End If
                                ' A True bVendaNormal at this point, from either a promotion or
                                ' this branch, runs the F10 button handler.
                                If bVendaNormal = True Then F10Button_Click(Me.F10Button, New System.EventArgs)
                                ' Without an identified prescription, a controlled product is
                                ' discarded after the warning, even after F10 has run.
                                If _bReceitaIde = False AndAlso _drProd.Item("FLAG_CONTROLE").ToString.Trim = "S" Then _drPrdPromo = Nothing : _drProd = Nothing : Exit Sub
                            End If
                        End If
                    End If
                    ' When the scanned barcode carried a product code, the quantity embedded in it
                    ' is used and Enter is simulated.
                    If _strBarra.sCodProd <> String.Empty Then
                        QtdTextBox.Text = _strBarra.dQtd
                        Call Enter_KeyDown(Me.QtdTextBox, New System.Windows.Forms.KeyEventArgs(Keys.Enter))
                    Else
                        ' Focus goes to the first case that applies, in this order: quantity box,
                        ' editable value box, zero-price refusal, discount box, invalid value, or
                        ' else the item is added directly.
                        If Me.QtdTextBox.Enabled = True Then
                            Me.QtdTextBox.Focus()
                            Me.QtdTextBox.SelectAll()
                        ElseIf VerificaValor(_bF8, IIf(_bAlteracaoValor = True, "S", "N"), _drVendedor.Item("ID_ALTERA_VALORES").ToString.ToUpper, ValorTextBox.Text = 0) AndAlso Me.ValorTextBox.Enabled = True Then
                            ValorTextBox.Select()
                            ValorTextBox.SelectAll()

                        ElseIf (ValorTextBox.Text = 0) Then
                            MessageBox.Show(Me, "Sistema Não Permite Venda de Produto Sem Valor !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Me.ProdutoTextBox.Focus()
                            Me.ProdutoTextBox.SelectAll()
                        ElseIf PerDescTextBox.Enabled = True AndAlso
                            Not _drProd.Item("FLAG_MAXIMO").ToString = "N" AndAlso
                            Not _drProd.Item("FLAG_DESCONTO").ToString = "N" AndAlso
                            ((Not bVendaNormal = True) OrElse
                            (bVendaNormal = True AndAlso Not _EnumTipoDesconto = TipoDesconto.QUANTIDADE)) Then
                            Me.PerDescTextBox.Focus()
                            Me.PerDescTextBox.SelectAll()

                        ElseIf Not IsNumeric(Me.ValorTextBox.Text) OrElse CDec(Me.ValorTextBox.Text) <= 0 Then
                            MessageBox.Show(Me, "Valor Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Me.ProdutoTextBox.SelectAll()
                            Me.ProdutoTextBox.Select()
                        Else
                            Call PreencheProduto()
                        End If
                    End If
                Else
                    ' Reached when PromocaoProduto set bPrecoLimite: the product and its promotion
                    ' row are discarded.
                    ProdutoTextBox.Focus()
                    ProdutoTextBox.SelectAll()
                    _drPrdPromo = Nothing
                    _drProd = Nothing
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PreencheTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Cells can be edited only in F6 mode. The listed column indexes are always read-only, so
    ''' reordering the grid columns changes which ones are locked.
    ''' </summary>
    Private Sub ProdutoDataGridView_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles ProdutoDataGridView.CellBeginEdit
        Try
            If _bF6 = False Then e.Cancel = True : Exit Sub
            If e.ColumnIndex = 1 OrElse e.ColumnIndex = 3 OrElse e.ColumnIndex = 6 OrElse e.ColumnIndex = 16 OrElse e.ColumnIndex = 15 OrElse e.ColumnIndex = 12 OrElse e.ColumnIndex = 21 OrElse e.ColumnIndex = 30 Then e.Cancel = True
            ' Editing is refused when the sign of cell 14 disagrees with status "T" in cell 7. A
            ' negative value is allowed only on "T" rows, a positive value only on other rows, and
            ' zero on either.
            If (Me.ProdutoDataGridView.CurrentRow.Cells(14).Value < 0 AndAlso Me.ProdutoDataGridView.CurrentRow.Cells(7).Value <> "T") OrElse (Me.ProdutoDataGridView.CurrentRow.Cells(14).Value > 0 AndAlso Me.ProdutoDataGridView.CurrentRow.Cells(7).Value = "T") Then
                e.Cancel = True : Exit Sub
            End If
            Select Case e.ColumnIndex
                Case 19
                Case Else
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoDataGridView_CellBeginEdit", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Each selection change re-runs VerificaGrid with the negation of _bTroca and clears
    ''' _bAltProdVen.
    ''' </summary>
    Private Sub ProdutoDataGridView_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProdutoDataGridView.SelectionChanged
        Try
            Dim bGrid As Boolean = False, bAux As Boolean = False
            Call VerificaGrid(bGrid, bAux, Not _bTroca)
            _bAltProdVen = False
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoDataGridView_SelectionChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' The quantity box is checked through VerificaQtd each time the product box receives focus.
    ''' </summary>
    Private Sub ProdutoTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProdutoTextBox.GotFocus
        Try
            Call VerificaQtd(Me.QtdTextBox)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoTextBox_GotFocus", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub prtDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles prtDoc.PrintPage
        Dim strLinha As String = String.Empty
        Dim strFonteTicketRestaurante As String = String.Empty
        Dim strTamanhoFonteTicketRestaurante As String = String.Empty
        Dim strFonteTicket As String = String.Empty
        Dim strTamanhoFonteTicket As String = String.Empty
        Dim strMargemEsquerda As String = String.Empty
        Dim strLogotipo As String = String.Empty
        Dim strNegrito As String = String.Empty
        Dim strNegritoTicketRestaurante As String = String.Empty
        Dim newFont As Font = New Font("Courier New", 11)
        Dim iPage, iCount As Integer
        Dim yPos As Single
        Dim bImg As Boolean

        Try
            ' These values remain in effect when the ini reads below leave the variables
            ' unchanged.
            strFonteTicketRestaurante = "Courier New"
            strTamanhoFonteTicketRestaurante = "7"
            strFonteTicket = "Courier New"
            strTamanhoFonteTicket = "11"
            strMargemEsquerda = "5"
            strNegritoTicketRestaurante = "N"
            strNegrito = "N"
            ' Monta fonte e tamanho de acordo com a configuracao do TICKET-RESTAURANTE
            objINI.VarInis("Ticket-Restaurante", "Fonte", strFonteTicketRestaurante, CurDir() & "\online.ini", "RW")
            objINI.VarInis("Ticket-Restaurante", "Tamanho", strTamanhoFonteTicketRestaurante, CurDir() & "\online.ini", "RW")
            objINI.VarInis("Ticket-Restaurante", "Negrito", strNegritoTicketRestaurante, CurDir() & "\online.ini", "RW")

            'Monta fonte e tamanho de acordo com a configuracao do atendimento
            objINI.VarInis("Ticket", "Fonte", strFonteTicket, CurDir() & "\online.ini", "RW")
            objINI.VarInis("Ticket", "Tamanho", strTamanhoFonteTicket, CurDir() & "\online.ini", "RW")
            objINI.VarInis("Ticket", "Negrito", strNegrito, CurDir() & "\online.ini", "RW")

            objINI.VarInis("Ticket", "Margem Esquerda", strMargemEsquerda, CurDir() & "\online.ini", "RW")
            ' Sizes that are not numbers fall back to 7 and 11, since Convert.ToInt32 below needs
            ' a number.
            If objAUX.TestNumero(strTamanhoFonteTicketRestaurante) = False Then strTamanhoFonteTicketRestaurante = "7"
            If objAUX.TestNumero(strTamanhoFonteTicket) = False Then strTamanhoFonteTicket = "11"
            ' The placeholder font is disposed before the configured one replaces it.
            newFont.Dispose()

            If drEmpresa.Item("COD_RAMO") = "R" Then
                newFont = New Font(strFonteTicketRestaurante, Convert.ToInt32(strTamanhoFonteTicketRestaurante))
            Else
                newFont = New Font(strFonteTicket, Convert.ToInt32(strTamanhoFonteTicket))
            End If

            iPage = 1
            ' Lines per page come from the margin height over the font's line height, or over the
            ' 15 that each line advances when the font is smaller, e.g. 900 / 18 = 50. With iPage
            ' starting at 1 and the loop running while below iCount, at most 49 lines are read.
            iCount = CInt(e.MarginBounds.Height / Math.Max(15.0F, newFont.GetHeight(e.Graphics)))
            ' A blank line is drawn at the top, and text starts 15 units lower.
            yPos = 0
            e.Graphics.DrawString(" " & vbCrLf, newFont, Brushes.Black, CSng(strMargemEsquerda), yPos)
            yPos = 15
            While iPage < iCount
                strLinha = _ReadFileImprimir.ReadLine()
                ' bImg is only updated on lines that are not blank; it is reset after every image,
                ' so a blank line never draws an image.
                If strLinha IsNot Nothing AndAlso strLinha.Trim <> String.Empty Then
                    bImg = strLinha.IndexOf("@img") >= 0
                End If
                ' The loop ends once the reader returns Nothing at the end of the file.
                If strLinha Is Nothing AndAlso _ReadFileImprimir.EndOfStream Then
                    Exit While
                End If
                ' The font is rebuilt for each line because bold depends on the line's text; the
                ' previous one is disposed first.
                newFont.Dispose()
                If strLinha.IndexOf("Total da Compra") >= 0 OrElse strLinha.IndexOf("Total....") >= 0 Then
                    If drEmpresa.Item("COD_RAMO") = "R" Then
                        If strNegritoTicketRestaurante.ToUpper = "S" Then
                            newFont = New Font(strFonteTicketRestaurante, Convert.ToInt32(strTamanhoFonteTicketRestaurante), FontStyle.Bold)
                        Else
                            newFont = New Font(strFonteTicketRestaurante, Convert.ToInt32(strTamanhoFonteTicketRestaurante))
                        End If
                    Else
                        If strNegrito.ToUpper = "S" Then
                            newFont = New Font(strFonteTicket, Convert.ToInt32(strTamanhoFonteTicket), FontStyle.Bold)
                        Else
                            newFont = New Font(strFonteTicket, Convert.ToInt32(strTamanhoFonteTicket))
                        End If
                    End If
                Else
                    If drEmpresa.Item("COD_RAMO") = "R" Then
                        newFont = New Font(strFonteTicketRestaurante, Convert.ToInt32(strTamanhoFonteTicketRestaurante))
                    Else
                        newFont = New Font(strFonteTicket, Convert.ToInt32(strTamanhoFonteTicket))
                    End If
                End If
                If bImg Then
                    ' With "@img" removed, the rest of the line is a file path. The image is drawn
                    ' at 250 × 140 only when the file exists, but the line always advances yPos by
                    ' 155.
                    Dim strImg As String = strLinha
                    strImg = strImg.Replace("@img", "")
                    If System.IO.File.Exists(strImg) Then
                        Using _image As Drawing.Image = Drawing.Image.FromFile(strImg)
                            e.Graphics.DrawImage(_image, 10, yPos, 250, 140)
                        End Using
                    End If
                    bImg = False
                    yPos = yPos + 155
                Else
                    e.Graphics.DrawString(strLinha, newFont, Brushes.Black, CSng(strMargemEsquerda), yPos)
                    ' The vertical step is fixed at 15 per text line and 155 per image line (140
                    ' of image plus a gap), whatever the font size.
                    yPos = yPos + 15
                End If
                iPage += 1
            End While
            ' More pages are requested only while the reader has data left; the next call
            ' continues from the next unread line.
            If strLinha Is Nothing OrElse _ReadFileImprimir.EndOfStream Then
                e.HasMorePages = False
            Else
                e.HasMorePages = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro prtDoc_PrintPage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Disposes whichever font was created last, on every path including an exception.
            If newFont IsNot Nothing Then newFont.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' When a quotation number is set, reads its expedition data through the Romaneio query and
    ''' shows it in FormReport as a modal dialog, with the print type, copy count, technical flag
    ''' and credit data. A progress alert is shown during the query and closed on every path. A
    ''' blank number shows a message, and a number of Nothing does nothing. The report form is
    ''' disposed at the end in all cases.
    ''' </summary>
    Private Sub Orcamento()
        Dim dtTemp As DataTable = New DataTable
        Dim ds As DataSet = New DataSet
        Dim frm As New FormReport
        Dim cmd As GenericCommand = New GenericCommand
        If Not _strOrcamento.sNRO_ORCAMENTO Is Nothing Then
            If _strOrcamento.sNRO_ORCAMENTO.ToString.Trim <> String.Empty Then
                Try
                    cmd.Connection = _oComandoLocal.Connection
                    If Not _strOrcamento.sNRO_ORCAMENTO Is Nothing AndAlso Not _strOrcamento.sNRO_ORCAMENTO.ToString.Trim = String.Empty Then
                        FechaShow(_oMsg)
                        _oMsg = New FrmShowAlert
                        _oMsg.lblMSG.Text = "Gerando Relatorio"
                        _oMsg.Show(Me)
                        _oMsg.Refresh()
                        cmd.CommandText = ComandoClass.Romaneio(_strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sDTA_ORCAMENTO, _strOrcamento.sCOD_LOJA)
                        If _oAdo.GenericReadSql(dtTemp, cmd, "Expedicao") AndAlso dtTemp.Rows.Count > 0 Then
                            ' When there is no landline number, the mobile number takes its place
                            ' and the area code is blanked, so the report always has one phone
                            ' number.
                            If dtTemp.Rows(0).Item("nro_fone").ToString = String.Empty Then
                                dtTemp.Rows(0).Item("nro_ddd") = ""
                                dtTemp.Rows(0).Item("nro_fone") = dtTemp.Rows(0).Item("nro_celular").ToString
                            End If
                            frm._dtReport = dtTemp
                            frm._bTecnico = _bTecnica
                            frm._sTipo = _strInfo.sTipoIMpressao.ToUpper
                            frm._iVias = _iVias
                            frm._bIMprime = True
                            frm.WindowState = FormWindowState.Maximized
                            frm.StartPosition = FormStartPosition.CenterScreen
                            frm._dtCrediario = _dtCrediario
                            ' The progress alert is closed before the modal report opens, so it
                            ' does not stay open over the report.
                            FechaShow(_oMsg)
                            frm.ShowDialog(Me)
                        End If
                    End If
                Catch ex As Exception
                    MessageBox.Show(Me, ex.Message, "Erro ORCAMENTO", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Finally
                    FechaShow(_oMsg)
                End Try
            Else
                MessageBox.Show(Me, "Não Existe Orcamento Selecionado!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If
        frm.Dispose()
    End Sub
    ''' <summary>
    ''' Records a closing usage entry for the logged-in user, with code 560 and the store code, then
    ''' closes the form. When no one is logged in, nothing is recorded. An exception from DadosUso
    ''' skips Close, so the form stays open and shows the error.
    ''' </summary>
    Private Sub Sair()
        Try
            If Not _drLogon Is Nothing Then DadosUso(_oComandoLocal.Connection, Uso.FECHAMENTO, _drLogon("COD_USUARIO_SISTEMA").ToString, CStr(560), ProPublicas.sCodLoja)
            Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
