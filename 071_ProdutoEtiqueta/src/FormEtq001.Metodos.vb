' Loads products into a grid where the user picks label quantities, then packs the selected
' products three to a row into a label table and hands that table to a print form. It also draws
' bar codes from a bit string. On load, either a query runs or a table supplied from outside is
' used. Each result table is placed in _dtProdEtq before Preenche copies its new products into the
' grid; VerificaProd skips codes already shown. Marcar and the quantity cells set which rows
' Etiqueta_061 prints. _oMsg is the shared progress window, and _oComando is the shared command
' that both the load query and the lot lookup reuse.
Imports System.Drawing.Text
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports ClassPrint
Imports ClassPrint.FormPrint
Imports Auxiliares
Imports Auxiliares.FrmShowAlert
Imports Auxiliares.Publicas
Imports Almevik
Imports Almevik.ProPublicas

Partial Public Class FormEtq001
    Inherits System.Windows.Forms.Form

#Region "Declaração de Variáveis"
#End Region


    ''' <summary>
    ''' Repeats each checked product once per unit of QTD and fills three label slots per table row,
    ''' left to right. For example, product A with QTD 2 and B with QTD 2 give row 0 = A, A, B and
    ''' row 1 = B, with slots 2 and 3 left empty. The print form opens only when at least one row
    ''' was checked with a positive quantity.
    ''' </summary>
    Private Sub Etiqueta_061(ByVal iEtq As Integer)
        Dim p As New FormPrint
        Try

            Dim i, j As Int32
            Dim tem As Boolean
            tem = False

            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.Show(Me)
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            With p.dtEtiqueta
                .Columns.Add("DSC_PRODUTO1")
                .Columns.Add("COD_PRODUTO1")
                .Columns.Add("VALOR_VENDA1")
                .Columns.Add("DSC_PRODUTO2")
                .Columns.Add("COD_PRODUTO2")
                .Columns.Add("VALOR_VENDA2")
                .Columns.Add("DSC_PRODUTO3")
                .Columns.Add("COD_PRODUTO3")
                .Columns.Add("VALOR_VENDA3")
            End With

            ' The first row is created up front so that the slot-filling branch always has row j =
            ' 0 to write into.
            p.dtEtiqueta.Rows.Add()

            ' i is the next free slot (1 to 3) in row j; once it passes 3, a new row is started.
            i = 1
            j = 0

            For k As Int32 = 1 To ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Text = "Produto " & k & " De " & ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                ' A row counts only when SEL is checked and QTD is above zero; QTD is compared
                ' through late binding, so the cell value is converted at run time.
                If CBool(ProdutoDataGridView.Rows(k - 1).Cells("SEL").Value) AndAlso ProdutoDataGridView.Rows(k - 1).Cells("QTD").Value > 0 Then
                    tem = True
                    ' One label per unit: a QTD of 4 runs this inner loop four times.
                    For ii As Int32 = 0 To ProdutoDataGridView.Rows(k - 1).Cells("QTD").Value - 1
                        With ProdutoDataGridView.Rows(k - 1)
                            ' On overflow, the new row's slot 1 is written here and i jumps to 2,
                            ' so the next copy goes to slot 2 of that same row.
                            If i > 3 Then
                                p.dtEtiqueta.Rows.Add()
                                i = 2
                                j = p.dtEtiqueta.Rows.Count - 1
                                p.dtEtiqueta.Rows(j).Item("COD_PRODUTO1") = .Cells("CODIGO").Value
                                p.dtEtiqueta.Rows(j).Item("DSC_PRODUTO1") = .Cells("DESCRICAO").Value
                                p.dtEtiqueta.Rows(j).Item("VALOR_VENDA1") = objAUX.FormatDec(.Cells("VENDA").Value, iCasasVlr, True)
                            Else
                                p.dtEtiqueta.Rows(j).Item("COD_PRODUTO" & i) = .Cells("CODIGO").Value
                                p.dtEtiqueta.Rows(j).Item("DSC_PRODUTO" & i) = .Cells("DESCRICAO").Value
                                p.dtEtiqueta.Rows(j).Item("VALOR_VENDA" & i) = objAUX.FormatDec(.Cells("VENDA").Value, iCasasVlr, True)
                                i += 1
                            End If
                        End With
                    Next
                End If
            Next

            ' Closes the progress window before the modal print dialog opens; Finally closes it
            ' again on every path, including errors.
            Auxiliar.FechaShow(_oMsg)

            ' When nothing qualified, no dialog is shown and the filled table is simply discarded
            ' when p is disposed.
            If tem Then
                p.iEtiqueta = iEtq
                p.ShowDialog()
            End If

            Exit Sub
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Etiqueta_016", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShow(_oMsg)
            ' Disposing in Finally releases the print form whether the dialog ran, was skipped or
            ' an exception occurred.
            p.Dispose()
        End Try
    End Sub

#Region "Load Form"

    ''' <summary>
    ''' Has two modes. When _bExterno is False, it runs _sSelecao and feeds every returned table to
    ''' Preenche, then applies preset quantities. When it is True, _dtProdEtq must already hold the
    ''' rows to show. With no products in either mode, the form warns and closes itself.
    ''' </summary>
    Private Sub FormEtiqueta_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Try
            ' The command shares the generic connection; Preenche later reuses the same command
            ' object for its lot lookups.
            _oComando.Connection = Conexao.GenericCommand.GenericConnection

            TextBoxPesquisar.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            TextBoxPesquisar.AutoCompleteSource = AutoCompleteSource.CustomSource

            If Not _bExterno Then
                _oComando.CommandText = _sSelecao
                _dsProd = New DataSet

                _oMsg = New Auxiliares.FrmShowAlert
                _oMsg.lblMSG.Text = "Selecionando Produtos..."
                _oMsg.Show(Me)
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                ' A query can return several tables. Each one is loaded in turn, and a product
                ' that appears in more than one table is added only once, because Preenche checks
                ' VerificaProd.
                If _oAdo.GenericReadSql(_dsProd, _oComando, "Produto", Nothing, True) AndAlso _dsProd.Tables.Count > 0 Then
                    For i As Int32 = 0 To _dsProd.Tables.Count - 1
                        _dtProdEtq = New DataTable

                        _oMsg.lblMSG.Text = "Selecionando Produtos..."
                        _oMsg.lblMSG.Refresh()
                        _oMsg.Refresh()

                        ' Preenche reads _dtProdEtq rather than taking a parameter, so this
                        ' assignment must come before each call.
                        _dtProdEtq = _dsProd.Tables(i)
                        Preenche()
                    Next

                    ' arrProdutos, arrEtiquetas and arrSeq are read with the same index j, so they
                    ' act as parallel arrays. A grid row whose code matches arrProdutos(j) gets
                    ' that quantity and sequence and is checked.
                    If Not IsNothing(arrEtiquetas) Then
                        For i As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                            For j As Integer = 0 To arrProdutos.Length - 1
                                If arrProdutos(j) = ProdutoDataGridView.Rows(i).Cells("CODIGO").Value Then
                                    ProdutoDataGridView.Rows(i).Cells("QTD").Value = arrEtiquetas(j)
                                    ProdutoDataGridView.Rows(i).Cells("SEQ").Value = arrSeq(j)
                                    ProdutoDataGridView.Rows(i).Cells("SEL").Value = True
                                    ' Stops at the first matching code, so a duplicated code in
                                    ' arrProdutos uses its first entry.
                                    Exit For
                                End If
                            Next
                        Next
                    End If

                    ProdutoDataGridView.Select()
                    ' Puts focus on the first row's quantity cell so the user can type a count
                    ' straight away.
                    ProdutoDataGridView.Rows(0).Cells("QTD").Selected = True
                Else
                    MessageBox.Show("Não Existe Produto Para Esta Seleção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' Closes the form from inside its own Load handler.
                    sair()
                End If
            Else
                If _dtProdEtq.Rows.Count > 0 Then
                    Preenche()
                    ProdutoDataGridView.Select()
                Else
                    MessageBox.Show("Não Existe Produtos Para Impressão de Etiqueta !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    sair()
                End If
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(Me, ex.Message, "Erro FormEtiqueta_Load", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShow(_oMsg)
        End Try
    End Sub
#End Region


#Region "Gerar Codigo de Barra"
    ''' <summary>
    ''' Paints a white box and then one black bar for every "1" in the bit string from ConvertToBin.
    ''' Bar width is the box width divided by the bit count. For example, a 0-to-100 box with 50
    ''' bits gives bars 2 wide. Errors are reported in a message box instead of being raised to the
    ''' caller.
    ''' </summary>
    Public Sub GeraBarra(ByVal strEANCode As String, ByRef objDraw As Graphics, _
                         Optional ByVal sngX1 As Single = -1, _
                         Optional ByVal sngY1 As Single = -1, _
                         Optional ByVal sngX2 As Single = -1, _
                         Optional ByVal sngY2 As Single = -1, _
                         Optional ByVal FontForText As Font = Nothing)

        Dim StringFormatParam As New StringFormat

        Try
            Dim binEANCode As String
            Dim i As Single
            Dim sngCurX As Single
            Dim sngCurY As Single
            Dim sngBarHeight As Single
            Dim sngWidthEachBar As Single

            binEANCode = ConvertToBin(strEANCode)

            Dim bFontPadrao As Boolean = FontForText Is Nothing
            ' The font is used only to measure its height; a default font created here is disposed
            ' right after that measurement.
            If bFontPadrao Then FontForText = New Font("Courier New", 10.0)

            ' -1 marks an argument that was not supplied. The default box is 0,0 to 10,10.
            If sngX1 = -1 Then sngX1 = 0
            If sngY1 = -1 Then sngY1 = 0
            If sngX2 = -1 Then sngX2 = 10
            If sngY2 = -1 Then sngY2 = 10

            sngCurX = sngX1
            ' This value is passed to FillRectangle as the bar height, leaving 1.5 font heights
            ' free below the bars. For example, Y2 = 100 with a 16-unit font gives bars 76 tall.
            sngCurY = sngY2 - (1.5 * FontForText.Height)
            If bFontPadrao Then FontForText.Dispose()

            Using oBranco As New SolidBrush(Color.White)
                objDraw.FillRectangle(oBranco, sngX1, sngY1, sngX2 - sngX1, sngY2 - sngY1)
            End Using
            sngWidthEachBar = (sngX2 - sngX1) / binEANCode.Length

            Using oPreto As New SolidBrush(Color.Black)
                ' Each bar's left edge is recomputed as X1 + i * width instead of being added up
                ' step by step, so rounding error does not build up across the bars.
                For i = 1 To Len(binEANCode)
                    If Mid(binEANCode, i, 1) = "1" Then
                        objDraw.FillRectangle(oPreto, sngCurX, sngY1, sngWidthEachBar, sngCurY)
                    End If
                    sngCurX = sngX1 + i * sngWidthEachBar
                Next
            End Using

            StringFormatParam.Alignment = StringAlignment.Center
            StringFormatParam.FormatFlags = StringFormatFlags.NoWrap

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro GeraBarra", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Deletes every file in c:\Barra\ and repaints the progress window between deletions, so _oMsg
    ''' must already exist. Any failure, such as a missing folder or a locked file, shows a message
    ''' and stops the remaining deletions.
    ''' </summary>
    Private Sub LimpaImg()
        Try
            Dim files() As String = System.IO.Directory.GetFiles("c:\Barra\")
            For Each sArquivo As String In files
                _oMsg.Refresh()
                _oMsg.lblMSG.Refresh()
                System.IO.File.Delete(sArquivo)
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro LimpaImg", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#Region "Marcar Produtos"
    ''' <summary>
    ''' With bTodos False, toggles SEL on the current row only. With bTodos True, the inverse of the
    ''' current row's SEL is applied to every row. Unchecking asks for confirmation and sets every
    ''' QTD to zero. Checking fills empty quantities from stock and checks only rows that end up
    ''' with a positive quantity.
    ''' </summary>
    Private Sub Marcar(ByVal bTodos As Boolean)
        Try
            _iSel = -1

            If ProdutoDataGridView.Rows.Count > 0 Then

                ' Falls back to row 0 when the grid has no current row.
                If ProdutoDataGridView.CurrentRow IsNot Nothing AndAlso ProdutoDataGridView.CurrentRow.Index > -1 Then
                    _iSel = ProdutoDataGridView.CurrentRow.Index
                Else
                    _iSel = 0
                End If

                Dim bCheck As Boolean = Not CBool(ProdutoDataGridView.Rows(_iSel).Cells("SEL").Value)

                If bTodos = False Then
                    ProdutoDataGridView.Rows(_iSel).Cells("SEL").Value = bCheck
                Else
                    bCheck = Not CBool(ProdutoDataGridView.Rows(_iSel).Cells("SEL").Value)
                    If Not bCheck Then
                        ' Only Yes clears the grid. Any other answer leaves the grid as it is.
                        If MessageBox.Show(Me, "As Quantidades serão Zeradas !" & vbNewLine & "Continuar mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.Yes Then Exit Sub
                    End If

                    For i As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                        If bCheck = False Then
                            ProdutoDataGridView.Rows(i).Cells("QTD").Value = 0
                            ProdutoDataGridView.Rows(i).Cells("SEL").Value = bCheck
                        Else
                            ' For example, a row with QTD 0 and QTA_ESTOQUE 5 becomes QTD 5 and
                            ' checked, while a row whose stock is 0 stays unchecked.
                            If ProdutoDataGridView.Rows(i).Cells("QTD").Value <= 0 Then
                                ProdutoDataGridView.Rows(i).Cells("QTD").Value = ProdutoDataGridView.Rows(i).Cells("QTA_ESTOQUE").Value
                            End If
                            ProdutoDataGridView.Rows(i).Cells("SEL").Value = ProdutoDataGridView.Rows(i).Cells("QTD").Value > 0
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, "Marcar: " & vbNewLine & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "Monta Table com Produtos"
    ''' <summary>
    ''' Replaces the caller's table with a new one of untyped columns, because the parameter is
    ''' ByRef. Any error is raised again with the method name prefixed.
    ''' </summary>
    Private Sub MontaTable(ByRef dtAux As DataTable)
        Try
            ' TABELA AUXILIAR DOS PRODUTOS
            dtAux = New DataTable

            dtAux.Columns.Add("COD_PRODUTO")
            dtAux.Columns.Add("DSC_PRODUTO")
            dtAux.Columns.Add("VALOR_VENDA")

            dtAux.Columns.Add("QTD")
            dtAux.Columns.Add("DSC_GRUPO")
            dtAux.Columns.Add("DSC_FANTASIA")
            dtAux.Columns.Add("DSC_TECNICO")

            dtAux.Columns.Add("VALOR_PROMOCAO")

            dtAux.Columns.Add("DTA_DURACAO")
            dtAux.Columns.Add("DTA_VENCIMENTO")
            dtAux.Columns.Add("DTA_GRUPO")

            dtAux.Columns.Add("DSC_UNIDADE_COMPLEMENTAR")
            dtAux.Columns.Add("DSC_OBSERVACAO")
            dtAux.Columns.Add("VALOR_TOTAL")

        Catch ex As Exception
            Throw New Exception("MontaTable" & vbNewLine & ex.Message)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' For each product in _dtProdEtq that is not yet in the grid, this works out a starting
    ''' quantity, fetches the latest active lot expiry date and adds a grid row. Rows.Add is
    ''' positional, so the argument order must match the grid's column order. When arrSeq is set, an
    ''' extra 0 fills one more column after the two quantity columns. The last column holds
    ''' VLR_FINAL when _bPromo is on, and VALOR_VENDA otherwise.
    ''' </summary>
    Private Sub Preenche()
        Dim bPromocao As Boolean = False
        Dim dQtd As Decimal = 0D
        Dim _dValFinal As Decimal = 0.0

        Dim _dtAux As New DataTable
        Dim _sVenciment As String = String.Empty

        Try
            If _dtProdEtq.Rows.Count > 0 Then
                ' Grid columns are created on the first fill only.
                If ProdutoDataGridView.ColumnCount = 0 Then Desenhar()

                For i As Integer = 0 To _dtProdEtq.Rows.Count - 1
                    _dValFinal = 0D
                    Dim drAux As DataRow = _dtProdEtq.Rows(i)
                    ' Verifica se o Produto já está integrado na Grid
                    If Not VerificaProd(drAux("COD_PRODUTO")) Then
                        dQtd = 0D
                        bPromocao = False
                        ' In internal mode the stock is used only when it is positive: stock -3
                        ' gives 0. In external mode the supplied QTD is always used.
                        If Not _bExterno AndAlso drAux("QTA_ESTOQUE") > 0 Then dQtd = drAux("QTA_ESTOQUE") Else If _bExterno Then dQtd = drAux("QTD")
                        _dtAux = New DataTable
                        _sVenciment = String.Empty

                        ' Single quotes are doubled in both values so the SQL literals stay well
                        ' formed. TOP 1 with a descending order returns the latest expiry date,
                        ' formatted as dd/mm/yyyy by style 103.
                        _oComando.CommandText = "  SELECT TOP 1 CONVERT(VARCHAR,DTA_VENCIMENTO,103) AS DTA_VENCIMENTO FROM TB_LOTE  " & _
                                                " WHERE COD_LOJA ='" & Replace(ProPublicas.sCodLoja, "'", "''") & "' AND STATUS_LOTE='A' AND COD_PRODUTO='" & Replace(drAux("COD_PRODUTO").ToString, "'", "''") & "'" & vbNewLine & _
                                                "  ORDER BY DTA_VENCIMENTO DESC" & vbNewLine

                        ' With no active lot, the expiry field stays an empty string.
                        If _oAdo.GenericReadSql(_dtAux, _oComando, "TB_LOTE", Nothing, True) AndAlso _dtAux.Rows.Count > 0 Then
                            _sVenciment = _dtAux.Rows(0)("DTA_VENCIMENTO")
                        End If

                        TextBoxPesquisar.AutoCompleteCustomSource.Add(drAux("dsc_produto").ToString)

                        ' In promotion mode the final value comes from VLR_FINAL and stays 0 when
                        ' that field is null.
                        If _bPromo Then

                            If drAux("VLR_FINAL") IsNot DBNull.Value Then _dValFinal = drAux("VLR_FINAL")

                            ' bPromocao is True whenever the starting quantity is positive; it
                            ' goes into the column right after the quantities, or after the extra
                            ' 0 when arrSeq is set.
                            If dQtd > 0 Then bPromocao = True

                            ' The four Rows.Add calls in this method differ only in the extra 0
                            ' and the source of the final value; a column change must be made in
                            ' all four.
                            If Not IsNothing(arrSeq) Then
                                ProdutoDataGridView.Rows.Add( _
                                drAux("COD_PRODUTO"),
                                drAux("DSC_PRODUTO"),
                                Convert.ToDecimal(objAUX.FormatDec(drAux("VALOR_VENDA"), iCasasVlr, True)),
                                objAUX.FormatDec(dQtd, 0, True),
                                objAUX.FormatDec(dQtd, 0, True),
                                0,
                                bPromocao,
                                drAux("FANTASIA_EMPRESA"),
                                drAux("DSC_GRUPO_PRODUTO"),
                                drAux("DSC_TECNICO").ToString,
                                drAux("QTD_DURACAO"),
                                _sVenciment,
                                drAux("DSC_UNIDADE_MEDIDA").ToString,
                                drAux("QTA_INFO"),
                                drAux("DSC_OBSERVACAO").ToString.Trim,
                                Convert.ToDecimal(objAUX.FormatDec(_dValFinal, iCasasVlr, True)))
                            Else
                                ProdutoDataGridView.Rows.Add( _
                                drAux("COD_PRODUTO"),
                                drAux("DSC_PRODUTO"),
                                Convert.ToDecimal(objAUX.FormatDec(drAux("VALOR_VENDA"), iCasasVlr, True)),
                                objAUX.FormatDec(dQtd, 0, True),
                                objAUX.FormatDec(dQtd, 0, True),
                                bPromocao,
                                drAux("FANTASIA_EMPRESA"),
                                drAux("DSC_GRUPO_PRODUTO"),
                                drAux("DSC_TECNICO").ToString,
                                drAux("QTD_DURACAO"),
                                _sVenciment,
                                drAux("DSC_UNIDADE_MEDIDA").ToString,
                                drAux("QTA_INFO"),
                                drAux("DSC_OBSERVACAO").ToString.Trim,
                                Convert.ToDecimal(objAUX.FormatDec(_dValFinal, iCasasVlr, True)))
                            End If

                        Else

                            If dQtd > 0 Then bPromocao = True

                            If Not IsNothing(arrSeq) Then

                                ProdutoDataGridView.Rows.Add(drAux("COD_PRODUTO"), _
                                                drAux("DSC_PRODUTO"), _
                                                Convert.ToDecimal(objAUX.FormatDec(drAux("VALOR_VENDA"), iCasasVlr, True)), _
                                                objAUX.FormatDec(dQtd, 0, True), _
                                                objAUX.FormatDec(dQtd, 0, True), _
                                                0, _
                                                bPromocao, _
                                                drAux("FANTASIA_EMPRESA"), drAux("DSC_GRUPO_PRODUTO"), _
                                                drAux("DSC_TECNICO").ToString, drAux("QTD_DURACAO"), _
                                                _sVenciment, drAux("DSC_UNIDADE_MEDIDA").ToString, drAux("QTA_INFO"), _
                                                drAux("DSC_OBSERVACAO").ToString.Trim, _
                                                Convert.ToDecimal(objAUX.FormatDec(drAux("VALOR_VENDA"), iCasasVlr, True)))
                            Else
                                ProdutoDataGridView.Rows.Add(drAux("COD_PRODUTO"), drAux("DSC_PRODUTO"), Convert.ToDecimal(objAUX.FormatDec(drAux("VALOR_VENDA"), iCasasVlr, True)), objAUX.FormatDec(dQtd, 0, True), objAUX.FormatDec(dQtd, 0, True), bPromocao, drAux("FANTASIA_EMPRESA"), drAux("DSC_GRUPO_PRODUTO"), drAux("DSC_TECNICO").ToString, drAux("QTD_DURACAO"), _sVenciment, drAux("DSC_UNIDADE_MEDIDA").ToString, drAux("QTA_INFO"), drAux("DSC_OBSERVACAO").ToString.Trim, Convert.ToDecimal(objAUX.FormatDec(drAux("VALOR_VENDA"), iCasasVlr, True)))
                            End If

                        End If

                    End If

                Next

                ' Sorting by description after each fill means the row order does not follow the
                ' load order.
                ProdutoDataGridView.Sort(ProdutoDataGridView.Columns("DESCRICAO"), ComponentModel.ListSortDirection.Ascending)
                ProdutoDataGridView.Select()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Preenche", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#Region "Imprimir Código de Barras"
    ''' <summary>
    ''' Draws the same bars as GeraBarra, but onto a TextBox through CreateGraphics, using the
    ''' control's back and fore colors. By default the bars fill the whole control. Drawing made
    ''' this way is lost when the control repaints.
    ''' </summary>
    Public Sub Print(ByVal strEANCode As String, ByRef objPicBox As System.Windows.Forms.TextBox, _
                     Optional ByVal sngX1 As Single = -1, _
                     Optional ByVal sngY1 As Single = -1, _
                     Optional ByVal sngX2 As Single = -1, _
                     Optional ByVal sngY2 As Single = -1, _
                     Optional ByVal FontForText As Font = Nothing)

        Dim StringFormatParam As New StringFormat
        Dim binEANCode As String
        Dim i As Single
        Dim sngCurX As Single
        Dim sngCurY As Single
        Dim sngBarHeight As Single
        Dim sngWidthEachBar As Single

        binEANCode = ConvertToBin(strEANCode)

        Dim bFontPadrao As Boolean = FontForText Is Nothing
        If bFontPadrao Then FontForText = New Font("Courier New", 10.0)

        If sngX1 = -1 Then sngX1 = 0
        If sngY1 = -1 Then sngY1 = 0
        If sngX2 = -1 Then sngX2 = objPicBox.Width
        If sngY2 = -1 Then sngY2 = objPicBox.Height

        sngCurX = sngX1
        sngCurY = sngY2 - (1.5 * FontForText.Height)
        If bFontPadrao Then FontForText.Dispose()

        ' The graphics object and both brushes are disposed when the block ends.
        Using oGraf As Graphics = objPicBox.CreateGraphics, oFundo As New SolidBrush(objPicBox.BackColor), oFrente As New SolidBrush(objPicBox.ForeColor)
            oGraf.FillRectangle(oFundo, sngX1, sngY1, sngX2 - sngX1, sngY2 - sngY1)
            sngWidthEachBar = (sngX2 - sngX1) / binEANCode.Length

            For i = 1 To Len(binEANCode)
                If Mid(binEANCode, i, 1) = "1" Then
                    oGraf.FillRectangle(oFrente, sngCurX, sngY1, sngWidthEachBar, sngCurY)
                End If
                sngCurX = sngX1 + i * sngWidthEachBar
            Next
        End Using
        StringFormatParam.Alignment = StringAlignment.Center
        StringFormatParam.FormatFlags = StringFormatFlags.NoWrap
    End Sub
#End Region

    Private Sub sair()
        Try
            Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#Region "Verifica se já está na gradeGrid"
    ''' <summary>
    ''' Linear scan of the grid by product code, so filling n products costs about n² comparisons.
    ''' If the check throws, it returns False and the product is added again.
    ''' </summary>
    Private Function VerificaProd(ByVal sCodigo As String) As Boolean
        Try
            VerificaProd = False
            For i As Integer = 0 To ProdutoDataGridView.RowCount - 1
                If sCodigo = ProdutoDataGridView.Rows(i).Cells("CODIGO").Value Then
                    Return True
                End If
            Next
        Catch ex As Exception
            VerificaProd = False
            MessageBox.Show(ex.Message, "Erro VerificaProd", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
#End Region

    ''' <summary>
    ''' JPEG-encodes the image into memory and returns the bytes. On failure it shows a message and
    ''' returns Nothing, so callers must check for Nothing.
    ''' </summary>
    Public Function ImageToByteArray(ByVal imageIn As Image) As Byte()
        Dim ms As New System.IO.MemoryStream()
        Try
            imageIn.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg)
            Return ms.ToArray()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ImageToByteArray", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' F6, F9 and F12 call the matching button handlers with empty event arguments, so a key press
    ''' and a button click behave the same. Enter moves focus from the search box to the grid.
    ''' </summary>
    Private Sub FormEtiqueta_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    If TextBoxPesquisar.Focused Then
                        ProdutoDataGridView.Focus()
                    End If
                Case Keys.F3
                    TextBoxPesquisar.Focus()
                    TextBoxPesquisar.SelectAll()
                Case Keys.F6
                    F6Button_Click(sender, New System.EventArgs)
                Case Keys.F9
                    F9Button_Click(sender, New System.EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormEtiqueta_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
