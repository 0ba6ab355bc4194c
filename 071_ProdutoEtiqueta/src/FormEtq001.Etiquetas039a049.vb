' Builds the print data for five small product-label layouts (39, 40, 41, 42 and 49) as part of
' the FormEtq001 form. Each routine walks the rows of ProdutoDataGridView, keeps those marked in
' SEL with a positive QTD, and repeats each product once per unit of QTD. The copies are packed
' into numbered slots (COD_PRODUTOn, DSC_PRODUTOn, VALOR_VENDAn) across the rows of FormPrint's
' dtEtiqueta. The label number is then handed to FormPrint, which is shown modally. The routines
' share the class-level _oMsg progress alert and read drEmpresa, objAUX and ProPublicas.iCasasVlr,
' none of which is owned here.
Imports ClassPrint
Imports Auxiliares
Imports Almevik

Partial Public Class FormEtq001
    Inherits System.Windows.Forms.Form

#Region "Form"

#End Region

#Region "Dados das Etiquetas"

#Region "39 - Pequena 1 Coluna de 42 mm 23 Produtos"

    ''' <summary>
    ''' Fills label layout 39, whose fill threshold of 1 puts every printed copy alone in slot 1 of
    ''' its own row. For example, two selected products with QTD 2 and 1 give three rows: the first
    ''' copy lands in the pre-created row, and each later copy opens a new one.
    ''' </summary>
    Private Sub Etiqueta_039(iEtq As Integer)

        Dim oEtq As New FormPrint
        Dim indicecoluna As Integer
        Dim indicelinha As Integer
        Dim gerar As Boolean = False
        Dim loja As String = String.Empty

        Try
            ' _oMsg is a form-level field, so each call replaces whatever alert it held before; it
            ' is shown with this form as owner.
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.Show(Me)
            _oMsg.lblMSG.Text = "Aguarde..."
            ' The loop below runs on the UI thread without yielding, so explicit Refresh calls are
            ' what make the text actually repaint.
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            '*** MONTAR AS COLUNAS DO ETIQUETA
            With oEtq.dtEtiqueta
                ' Columns.Add with only a name creates String columns. Slot fields are later
                ' addressed by a name built from a prefix plus indicecoluna, so every numbered
                ' column the slot counter can reach must be declared here.
                .Columns.Add("DSC_LOJA")
                .Columns.Add("DSC_PRODUTO1")
                .Columns.Add("COD_PRODUTO1")
                .Columns.Add("VALOR_VENDA1")
                .Columns.Add("DSC_PRODUTO2")
                .Columns.Add("COD_PRODUTO2")
                .Columns.Add("VALOR_VENDA2")
                .Columns.Add("DSC_PRODUTO3")
                .Columns.Add("COD_PRODUTO3")
                .Columns.Add("VALOR_VENDA3")
                .Columns.Add("DSC_PRODUTO4")
                .Columns.Add("COD_PRODUTO4")
                .Columns.Add("VALOR_VENDA4")
            End With

            ' One row is created up front so that indicelinha 0 is valid for the first copy. If no
            ' product qualifies, this row stays empty, but it is never printed because gerar stays
            ' False.
            oEtq.dtEtiqueta.Rows.Add()
            ' indicecoluna is the next free slot in the current row; indicelinha is the index of
            ' the row being filled.
            indicecoluna = 1
            indicelinha = 0
            ' The store name is read once and copied into every row that receives labels.
            loja = drEmpresa("DSC_LOJA").ToString

            ' The counter is 1-based, which is why every grid access uses i - 1.
            For i As Integer = 1 To ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Text = "Produto " & i & " De " & ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                ' A row produces labels only when SEL converts to True and QTD is above zero; any
                ' other row is skipped without touching the table.
                If CBool((ProdutoDataGridView.Rows(i - 1).Cells("SEL").Value)) = True Then
                    If (ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value) > 0 Then
                        gerar = True
                        ' This stamps the store on the current row when a qualifying product
                        ' starts, which is how the first row gets it; rows created later get it
                        ' inside the loop.
                        oEtq.dtEtiqueta.Rows(indicelinha).Item("DSC_LOJA") = loja
                        ' The upper bound QTD - 1 is evaluated once when the loop starts, so
                        ' exactly QTD copies of the product are written.
                        For x As Integer = 0 To ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value - 1
                            Dim dr As DataGridViewRow = ProdutoDataGridView.Rows((i - 1))

                            ' With a threshold of 1, the first copy fills slot 1 and leaves
                            ' indicecoluna at 2, so every later copy takes this branch. Resetting
                            ' to 2 rather than 1 records that slot 1 of the new row is already
                            ' used, leaving slots 2 to 4 empty.
                            If indicecoluna > 1 Then
                                oEtq.dtEtiqueta.Rows.Add()
                                indicecoluna = 2
                                ' The row just added is always the last one, so its index is Count
                                ' - 1.
                                indicelinha = oEtq.dtEtiqueta.Rows.Count - 1
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("DSC_LOJA") = loja
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("COD_PRODUTO1") = dr.Cells("CODIGO").Value
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("DSC_PRODUTO1") = dr.Cells("DESCRICAO").Value
                                ' The sale price is formatted by objAUX.FormatDec with
                                ' ProPublicas.iCasasVlr decimal places before being stored as
                                ' text.
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("VALOR_VENDA1") = objAUX.FormatDec(dr.Cells("VENDA").Value, ProPublicas.iCasasVlr, True)
                            Else
                                ' In this layout the branch is reached only while indicecoluna is
                                ' 1, that is, for the very first copy, which goes into the row
                                ' created before the loop.
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("COD_PRODUTO" & indicecoluna) = dr.Cells("CODIGO").Value
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("DSC_PRODUTO" & indicecoluna) = dr.Cells("DESCRICAO").Value
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("VALOR_VENDA" & indicecoluna) = objAUX.FormatDec(dr.Cells("VENDA").Value, ProPublicas.iCasasVlr, True)
                                indicecoluna += 1
                            End If
                            dr = Nothing
                        Next

                    End If
                End If
            Next
            ' The alert is closed before the print form opens so it is not left behind it; the
            ' Finally block repeats the call for the exception path.
            Auxiliar.FechaShow(_oMsg)

            ' gerar becomes True as soon as any product qualifies, so an empty selection ends here
            ' without opening the print form.
            If gerar Then
                ' iEtiqueta has to be set before ShowDialog, which blocks until the print form is
                ' closed.
                oEtq.iEtiqueta = iEtq
                oEtq.ShowDialog()
            End If

        Catch ex As Exception
            ' Any exception stops processing of the remaining grid rows and skips the print form;
            ' the caption names this routine.
            MessageBox.Show(Me, ex.Message, "Erro Etiqueta_039", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShow(_oMsg)
            ' A form shown with ShowDialog is not disposed when it closes, so disposing it here
            ' releases the print form and its table on both success and failure.
            oEtq.Dispose()
        End Try

    End Sub
#End Region

#Region "40 - Pequena 1 Coluna de 50 mm 21 Produtos"

    ''' <summary>
    ''' Fills label layout 40 with the same column set, store stamping and threshold of 1 as
    ''' Etiqueta_039, so it builds the same one-copy-per-row table. It differs only in the iEtq
    ''' value passed through and the error caption.
    ''' </summary>
    Private Sub Etiqueta_040(iEtq As Integer)

        Dim oEtq As New FormPrint
        Dim indicecoluna As Integer
        Dim indicelinha As Integer
        Dim gerar As Boolean = False
        Dim loja As String = String.Empty

        Try
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.Show(Me)
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            '*** MONTAR AS COLUNAS DO ETIQUETA
            With oEtq.dtEtiqueta
                .Columns.Add("DSC_LOJA")
                .Columns.Add("DSC_PRODUTO1")
                .Columns.Add("COD_PRODUTO1")
                .Columns.Add("VALOR_VENDA1")
                .Columns.Add("DSC_PRODUTO2")
                .Columns.Add("COD_PRODUTO2")
                .Columns.Add("VALOR_VENDA2")
                .Columns.Add("DSC_PRODUTO3")
                .Columns.Add("COD_PRODUTO3")
                .Columns.Add("VALOR_VENDA3")
                .Columns.Add("DSC_PRODUTO4")
                .Columns.Add("COD_PRODUTO4")
                .Columns.Add("VALOR_VENDA4")
            End With

            oEtq.dtEtiqueta.Rows.Add()
            indicecoluna = 1
            indicelinha = 0
            ' The store name comes from the same drEmpresa row used by the other layouts that
            ' print it.
            loja = drEmpresa("DSC_LOJA").ToString

            For i As Integer = 1 To ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Text = "Produto " & i & " De " & ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                If CBool((ProdutoDataGridView.Rows(i - 1).Cells("SEL").Value)) = True Then
                    If (ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value) > 0 Then
                        gerar = True
                        oEtq.dtEtiqueta.Rows(indicelinha).Item("DSC_LOJA") = loja
                        For x As Integer = 0 To ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value - 1
                            Dim dr As DataGridViewRow = ProdutoDataGridView.Rows((i - 1))

                            ' After the first copy, each later copy opens its own row and leaves
                            ' slots 2 to 4 blank.
                            If indicecoluna > 1 Then
                                oEtq.dtEtiqueta.Rows.Add()
                                indicecoluna = 2
                                indicelinha = oEtq.dtEtiqueta.Rows.Count - 1
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("DSC_LOJA") = loja
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("COD_PRODUTO1") = dr.Cells("CODIGO").Value
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("DSC_PRODUTO1") = dr.Cells("DESCRICAO").Value
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("VALOR_VENDA1") = objAUX.FormatDec(dr.Cells("VENDA").Value, ProPublicas.iCasasVlr, True)
                            Else
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("COD_PRODUTO" & indicecoluna) = dr.Cells("CODIGO").Value
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("DSC_PRODUTO" & indicecoluna) = dr.Cells("DESCRICAO").Value
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("VALOR_VENDA" & indicecoluna) = objAUX.FormatDec(dr.Cells("VENDA").Value, ProPublicas.iCasasVlr, True)
                                indicecoluna += 1
                            End If
                            dr = Nothing
                        Next

                    End If
                End If
            Next
            Auxiliar.FechaShow(_oMsg)

            If gerar Then
                oEtq.iEtiqueta = iEtq
                ' This is shown without an owner argument, as in layouts 39, 41 and 42.
                oEtq.ShowDialog()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Etiqueta_040", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShow(_oMsg)
            oEtq.Dispose()
        End Try

    End Sub

#End Region

#Region "41 - Pequena 1 Coluna de 50 mm com 16 produtos"

    ''' <summary>
    ''' Fills label layout 41, which has no store column and packs up to four copies per row, each
    ''' with an extra whole-number price. For example, a single product with QTD 6 fills slots 1 to
    ''' 4 of row 0. The fifth copy then opens row 1 in slot 1, and the sixth takes slot 2, leaving
    ''' slots 3 and 4 empty.
    ''' </summary>
    Private Sub Etiqueta_041(iEtq As Integer)

        Dim oEtq As New FormPrint
        Dim indicecoluna As Integer
        Dim indicelinha As Integer
        Dim gerar As Boolean = False

        Try
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.Show(Me)
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            '*** MONTAR AS COLUNAS DO ETIQUETA
            With oEtq.dtEtiqueta
                ' Here the code column precedes the description; only the names matter, because
                ' every write addresses columns by name.
                .Columns.Add("COD_PRODUTO1")
                .Columns.Add("DSC_PRODUTO1")
                .Columns.Add("VALOR_VENDA1")
                .Columns.Add("VALOR_INT1")
                .Columns.Add("COD_PRODUTO2")
                .Columns.Add("DSC_PRODUTO2")
                .Columns.Add("VALOR_VENDA2")
                .Columns.Add("VALOR_INT2")
                .Columns.Add("COD_PRODUTO3")
                .Columns.Add("DSC_PRODUTO3")
                .Columns.Add("VALOR_VENDA3")
                .Columns.Add("VALOR_INT3")
                .Columns.Add("COD_PRODUTO4")
                .Columns.Add("DSC_PRODUTO4")
                .Columns.Add("VALOR_VENDA4")
                .Columns.Add("VALOR_INT4")
            End With

            oEtq.dtEtiqueta.Rows.Add()
            indicecoluna = 1
            indicelinha = 0

            For i As Integer = 1 To ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Text = "Produto " & i & " De " & ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                If CBool((ProdutoDataGridView.Rows(i - 1).Cells("SEL").Value)) = True Then
                    If (ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value) > 0 Then
                        gerar = True
                        ' Copies run on from the slot where the previous product stopped, so one
                        ' row can hold copies of different products.
                        For x As Integer = 0 To ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value - 1
                            Dim dr As DataGridViewRow = ProdutoDataGridView.Rows((i - 1))

                            ' indicecoluna reaches 5 only after slot 4 has been written, so a new
                            ' row is started exactly when the current one is full.
                            If indicecoluna > 4 Then
                                oEtq.dtEtiqueta.Rows.Add()
                                indicecoluna = 2
                                indicelinha = oEtq.dtEtiqueta.Rows.Count - 1
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("COD_PRODUTO1") = dr.Cells("CODIGO").Value
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("DSC_PRODUTO1") = dr.Cells("DESCRICAO").Value
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("VALOR_VENDA1") = objAUX.FormatDec(dr.Cells("VENDA").Value, ProPublicas.iCasasVlr, True)
                                ' VALOR_INT holds the same VENDA value formatted with zero decimal
                                ' places, alongside the price formatted with the configured
                                ' decimals.
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("VALOR_INT1") = objAUX.FormatDec(dr.Cells("VENDA").Value, 0, True)
                            Else
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("COD_PRODUTO" & indicecoluna) = dr.Cells("CODIGO").Value
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("DSC_PRODUTO" & indicecoluna) = dr.Cells("DESCRICAO").Value
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("VALOR_VENDA" & indicecoluna) = objAUX.FormatDec(dr.Cells("VENDA").Value, ProPublicas.iCasasVlr, True)
                                ' Both price forms are written for every slot so that each filled
                                ' slot carries matching values.
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("VALOR_INT" & indicecoluna) = objAUX.FormatDec(dr.Cells("VENDA").Value, 0, True)
                                indicecoluna += 1
                            End If
                            dr = Nothing
                        Next

                    End If
                End If
            Next
            Auxiliar.FechaShow(_oMsg)

            If gerar Then
                oEtq.iEtiqueta = iEtq
                oEtq.ShowDialog()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Etiqueta_041", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShow(_oMsg)
            oEtq.Dispose()
        End Try

    End Sub
#End Region

#Region "42 - Pequena 1 Coluna de 50 mm 12 Produtos"

    ''' <summary>
    ''' Fills label layout 42, which has no store column and packs up to six copies per row. For
    ''' example, one product with QTD 13 gives three rows: six copies, six copies, then a single
    ''' copy in slot 1.
    ''' </summary>
    Private Sub Etiqueta_042(iEtq As Integer)

        Dim oEtq As New FormPrint
        Dim indicecoluna As Integer
        Dim indicelinha As Integer
        Dim gerar As Boolean = False

        Try
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.Show(Me)
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            '*** MONTAR AS COLUNAS DO ETIQUETA
            With oEtq.dtEtiqueta
                ' Six numbered groups are declared because the slot counter can reach 6 before a
                ' new row is opened.
                .Columns.Add("DSC_PRODUTO1")
                .Columns.Add("COD_PRODUTO1")
                .Columns.Add("VALOR_VENDA1")
                .Columns.Add("DSC_PRODUTO2")
                .Columns.Add("COD_PRODUTO2")
                .Columns.Add("VALOR_VENDA2")
                .Columns.Add("DSC_PRODUTO3")
                .Columns.Add("COD_PRODUTO3")
                .Columns.Add("VALOR_VENDA3")
                .Columns.Add("DSC_PRODUTO4")
                .Columns.Add("COD_PRODUTO4")
                .Columns.Add("VALOR_VENDA4")
                .Columns.Add("DSC_PRODUTO5")
                .Columns.Add("COD_PRODUTO5")
                .Columns.Add("VALOR_VENDA5")
                .Columns.Add("DSC_PRODUTO6")
                .Columns.Add("COD_PRODUTO6")
                .Columns.Add("VALOR_VENDA6")
            End With

            oEtq.dtEtiqueta.Rows.Add()
            indicecoluna = 1
            indicelinha = 0

            For i As Integer = 1 To ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Text = "Produto " & i & " De " & ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                If CBool((ProdutoDataGridView.Rows(i - 1).Cells("SEL").Value)) = True Then
                    If (ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value) > 0 Then
                        gerar = True
                        For x As Integer = 0 To ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value - 1
                            Dim dr As DataGridViewRow = ProdutoDataGridView.Rows((i - 1))

                            ' After slot 6 is written, indicecoluna is 7, which triggers a new
                            ' row. Copies wrap from one row to the next with no gap between
                            ' products.
                            If indicecoluna > 6 Then
                                oEtq.dtEtiqueta.Rows.Add()
                                indicecoluna = 2
                                indicelinha = oEtq.dtEtiqueta.Rows.Count - 1
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("COD_PRODUTO1") = dr.Cells("CODIGO").Value
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("DSC_PRODUTO1") = dr.Cells("DESCRICAO").Value
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("VALOR_VENDA1") = objAUX.FormatDec(dr.Cells("VENDA").Value, ProPublicas.iCasasVlr, True)
                            Else
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("COD_PRODUTO" & indicecoluna) = dr.Cells("CODIGO").Value
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("DSC_PRODUTO" & indicecoluna) = dr.Cells("DESCRICAO").Value
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("VALOR_VENDA" & indicecoluna) = objAUX.FormatDec(dr.Cells("VENDA").Value, ProPublicas.iCasasVlr, True)
                                ' Advancing only in this branch keeps indicecoluna pointing at the
                                ' next free slot of the current row.
                                indicecoluna += 1
                            End If
                            dr = Nothing
                        Next

                    End If
                End If
            Next
            Auxiliar.FechaShow(_oMsg)

            If gerar Then
                oEtq.iEtiqueta = iEtq
                oEtq.ShowDialog()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Etiqueta_042", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShow(_oMsg)
            oEtq.Dispose()
        End Try

    End Sub
#End Region

#Region "49 - Pequena 1 Coluna de 50 mm com 7 produtos"

    ''' <summary>
    ''' Fills label layout 49 with up to seven copies per row plus the store name. For example,
    ''' product A with QTD 5 followed by product B with QTD 4 gives row 0 holding A five times and B
    ''' twice, then row 1 holding B twice in slots 1 and 2.
    ''' </summary>
    Private Sub Etiqueta_049(iEtq As Integer)

        Dim oEtq As New FormPrint
        Dim indicecoluna As Integer
        Dim indicelinha As Integer
        Dim gerar As Boolean = False
        Dim loja As String = String.Empty

        Try
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.Show(Me)
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            '*** MONTAR AS COLUNAS DO ETIQUETA
            With oEtq.dtEtiqueta
                ' The store column plus seven numbered groups match the highest slot this layout's
                ' counter can reach.
                .Columns.Add("DSC_LOJA")
                .Columns.Add("DSC_PRODUTO1")
                .Columns.Add("COD_PRODUTO1")
                .Columns.Add("VALOR_VENDA1")
                .Columns.Add("DSC_PRODUTO2")
                .Columns.Add("COD_PRODUTO2")
                .Columns.Add("VALOR_VENDA2")
                .Columns.Add("DSC_PRODUTO3")
                .Columns.Add("COD_PRODUTO3")
                .Columns.Add("VALOR_VENDA3")
                .Columns.Add("DSC_PRODUTO4")
                .Columns.Add("COD_PRODUTO4")
                .Columns.Add("VALOR_VENDA4")
                .Columns.Add("DSC_PRODUTO5")
                .Columns.Add("COD_PRODUTO5")
                .Columns.Add("VALOR_VENDA5")
                .Columns.Add("DSC_PRODUTO6")
                .Columns.Add("COD_PRODUTO6")
                .Columns.Add("VALOR_VENDA6")
                .Columns.Add("DSC_PRODUTO7")
                .Columns.Add("COD_PRODUTO7")
                .Columns.Add("VALOR_VENDA7")
            End With

            oEtq.dtEtiqueta.Rows.Add()
            indicecoluna = 1
            indicelinha = 0
            loja = drEmpresa("DSC_LOJA").ToString

            For i As Integer = 1 To ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Text = "Produto " & i & " De " & ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                If CBool((ProdutoDataGridView.Rows(i - 1).Cells("SEL").Value)) = True Then
                    If (ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value) > 0 Then
                        gerar = True
                        ' When a product starts in the middle of a row, this rewrites the same
                        ' store value on that row; new rows receive it when they are created.
                        oEtq.dtEtiqueta.Rows(indicelinha).Item("DSC_LOJA") = loja
                        For x As Integer = 0 To ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value - 1
                            Dim dr As DataGridViewRow = ProdutoDataGridView.Rows((i - 1))

                            ' The threshold of 7 means a row is closed only after its seventh slot
                            ' is written.
                            If indicecoluna > 7 Then

                                oEtq.dtEtiqueta.Rows.Add()
                                indicecoluna = 2
                                indicelinha = oEtq.dtEtiqueta.Rows.Count - 1

                                ' Every new row is stamped with the store, so every row that
                                ' reaches the print form carries it.
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("DSC_LOJA") = loja
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("COD_PRODUTO1") = dr.Cells("CODIGO").Value
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("DSC_PRODUTO1") = dr.Cells("DESCRICAO").Value
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("VALOR_VENDA1") = objAUX.FormatDec(dr.Cells("VENDA").Value, ProPublicas.iCasasVlr, True)
                            Else
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("COD_PRODUTO" & indicecoluna) = dr.Cells("CODIGO").Value
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("DSC_PRODUTO" & indicecoluna) = dr.Cells("DESCRICAO").Value
                                oEtq.dtEtiqueta.Rows(indicelinha).Item("VALOR_VENDA" & indicecoluna) = objAUX.FormatDec(dr.Cells("VENDA").Value, ProPublicas.iCasasVlr, True)
                                indicecoluna += 1
                            End If
                            dr = Nothing
                        Next

                    End If
                End If
            Next
            Auxiliar.FechaShow(_oMsg)

            If gerar Then
                oEtq.iEtiqueta = iEtq
                ' Unlike the other layouts, the print form is shown with this form as owner.
                oEtq.ShowDialog(Me)
            End If

        Catch ex As Exception
            ' The error caption identifies this layout's routine.
            MessageBox.Show(Me, ex.Message, "Erro Etiqueta_049", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShow(_oMsg)
            oEtq.Dispose()
        End Try

    End Sub

#End Region


#End Region

End Class
