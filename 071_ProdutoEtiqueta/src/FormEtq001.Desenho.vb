' Lays out the product grid, reacts to clicks on its selection column, turns a digit string into a
' pattern of '0' and '1' characters, and fills a five-across label table for printing. Desenhar
' must run first: it creates the columns by name, and both the click handler and Etiqueta_001 look
' up cells by those names (SEL, QTD, CODIGO, DESCRICAO, VENDA). Etiqueta_001 reads only checked
' rows with a positive quantity and writes one label per unit into rows of five slots. It opens
' the print form only if it wrote something. Each method catches its own exceptions and shows them
' in a message box instead of rethrowing.
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports Auxiliares
Imports Almevik


Partial Public Class FormEtq001
    Inherits Form

#Region "EVENTOS"

    ''' <summary>
    ''' Stores the clicked column index in the shared field _iSel, then calls Marcar(False) only
    ''' when that column is the selection column. The name is lowered before comparing with "sel",
    ''' so it matches the "SEL" column built by Desenhar.
    ''' </summary>
    Private Sub ProdutoDataGridView_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles ProdutoDataGridView.CellContentClick
        Try
            ' Skips an empty grid and the case with no current row before CurrentCell is read.
            If ProdutoDataGridView.RowCount > 0 AndAlso Not ProdutoDataGridView.CurrentRow Is Nothing Then
                _iSel = ProdutoDataGridView.CurrentCell.ColumnIndex
                If ProdutoDataGridView.Columns(_iSel).Name.ToLower = "sel" Then Marcar(False)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ProdutoDataGridView_CellContentClick", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "FUNCOES"

    ''' <summary>
    ''' Builds the pattern in three steps. The first digit only picks a six-character parity string.
    ''' The first half of the remaining digits is encoded with one of two seven-character sets,
    ''' chosen per position by that parity string, and the rest with a third set. Fixed strings go
    ''' before, between and after the halves. With 13 digits, 12 remain after the first, giving 6 +
    ''' 6×7 + 5 + 6×7 + 6 = 101 characters.
    ''' </summary>
    Private Function ConvertToBin(ByVal strEANCode As String) As String
        Dim strEANCodeB As New String("")
        Dim strEANBin As New String("")
        Dim strAux As New String("")
        Dim i As Integer
        Try

            strEANCode = Trim(strEANCode)
            strEANCodeB = strEANCode
            ' Rejects any non-digit before encoding. Err.Raise surfaces as an exception caught
            ' below, so the caller gets an empty string after a message box.
            For i = 0 To strEANCode.Length - 1
                Select Case strEANCodeB(i).ToString
                    Case "0" To "9"
                        ' codigo valido
                    Case Else
                        Err.Raise(5, "EAN2Bin", "Invalid char on EAN Code")
                End Select
            Next

            ' Drops the first digit, which is carried only through the parity string chosen below
            ' and is never encoded by itself.
            strEANCodeB = Mid(strEANCodeB, 2)

            ' An empty input reaches here with no digits, and CInt on an empty string throws,
            ' which also ends in the message box and empty-string return.
            Select Case CInt(Strings.Left(strEANCode, 1))
                Case 0
                    strAux = "000000"
                Case 1
                    strAux = "001011"
                Case 2
                    strAux = "001101"
                Case 3
                    strAux = "001110"
                Case 4
                    strAux = "010011"
                Case 5
                    strAux = "011001"
                Case 6
                    strAux = "011100"
                Case 7
                    strAux = "010101"
                Case 8
                    strAux = "010110"
                Case 9
                    strAux = "011010"
            End Select

            strEANBin = "000101"
            ' Integer division puts the smaller half on the left when the remaining count is odd.
            ' The parity character at the same position picks the set: "0" chooses the first code
            ' in each IIf, anything else the second. For example, a first digit of 4 gives
            ' "010011", so positions 2, 5 and 6 use the second set.
            For i = 1 To (Len(strEANCodeB) \ 2)
                Select Case CInt(Mid(strEANCodeB, i, 1))
                    Case 0
                        strEANBin = strEANBin & IIf(Mid(strAux, i, 1) = "0", "0001101", "0100111")
                    Case 1
                        strEANBin = strEANBin & IIf(Mid(strAux, i, 1) = "0", "0011001", "0110011")
                    Case 2
                        strEANBin = strEANBin & IIf(Mid(strAux, i, 1) = "0", "0010011", "0011011")
                    Case 3
                        strEANBin = strEANBin & IIf(Mid(strAux, i, 1) = "0", "0111101", "0100001")
                    Case 4
                        strEANBin = strEANBin & IIf(Mid(strAux, i, 1) = "0", "0100011", "0011101")
                    Case 5
                        strEANBin = strEANBin & IIf(Mid(strAux, i, 1) = "0", "0110001", "0111001")
                    Case 6
                        strEANBin = strEANBin & IIf(Mid(strAux, i, 1) = "0", "0101111", "0000101")
                    Case 7
                        strEANBin = strEANBin & IIf(Mid(strAux, i, 1) = "0", "0111011", "0010001")
                    Case 8
                        strEANBin = strEANBin & IIf(Mid(strAux, i, 1) = "0", "0110111", "0001001")
                    Case 9
                        strEANBin = strEANBin & IIf(Mid(strAux, i, 1) = "0", "0001011", "0010111")
                End Select
            Next
            strEANBin = strEANBin & "01010"

            ' Right-half digits use a single set, with no dependence on the parity string.
            For i = (Len(strEANCodeB) \ 2) + 1 To Len(strEANCodeB)
                Select Case CInt(Mid(strEANCodeB, i, 1))
                    Case 0
                        strEANBin = strEANBin & "1110010"
                    Case 1
                        strEANBin = strEANBin & "1100110"
                    Case 2
                        strEANBin = strEANBin & "1101100"
                    Case 3
                        strEANBin = strEANBin & "1000010"
                    Case 4
                        strEANBin = strEANBin & "1011100"
                    Case 5
                        strEANBin = strEANBin & "1001110"
                    Case 6
                        strEANBin = strEANBin & "1010000"
                    Case 7
                        strEANBin = strEANBin & "1000100"
                    Case 8
                        strEANBin = strEANBin & "1001000"
                    Case 9
                        strEANBin = strEANBin & "1110100"
                End Select
            Next
            strEANBin = strEANBin & "101000"

            Return strEANBin
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ConvertToBin", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Rows and columns are cleared first whenever columns already exist, so calling this again
    ''' rebuilds the grid instead of adding duplicate columns.
    ''' </summary>
    Private Sub Desenhar()
        Dim myColSEL As New DataGridViewCheckBoxColumn
        Dim iOrdem As Integer = 0
        Try

            If ProdutoDataGridView.ColumnCount > 0 Then
                ProdutoDataGridView.Rows.Clear()
                ProdutoDataGridView.Columns.Clear()
            End If

            myColSEL.Name = "SEL"
            myColSEL.HeaderText = "S"
            myColSEL.TrueValue = True
            myColSEL.FalseValue = False
            myColSEL.Width = 40

            Dim oGrid As DataGridView = ProdutoDataGridView

            ' These column names are the keys the rest of the form uses to read cells, so renaming
            ' one here breaks lookups such as those in Etiqueta_001 and the "sel" test in the
            ' click handler.
            oGrid.Columns.Add("CODIGO", "Código")
            oGrid.Columns("CODIGO").Width = 160
            oGrid.Columns("CODIGO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
            oGrid.Columns("CODIGO").DisplayIndex = 0

            oGrid.Columns.Add("DESCRICAO", "Descrição")
            oGrid.Columns("DESCRICAO").Width = 250
            ' When arrSeq is set, the description narrows from 250 to 200, making room for the
            ' extra SEQ column added further down.
            If Not IsNothing(arrSeq) Then oGrid.Columns("DESCRICAO").Width = 200
            ' iOrdem is incremented before each column's DisplayIndex is set, so display positions
            ' run 0, 1, 2 and so on in order of addition, with no gaps when optional columns are
            ' skipped.
            iOrdem += 1
            oGrid.Columns("DESCRICAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
            oGrid.Columns("DESCRICAO").DisplayIndex = iOrdem

            iOrdem += 1
            oGrid.Columns.Add("VENDA", "Venda")
            oGrid.Columns("VENDA").Width = 80
            oGrid.Columns("VENDA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oGrid.Columns("VENDA").DisplayIndex = iOrdem

            iOrdem += 1
            oGrid.Columns.Add("QTA_ESTOQUE", "Estoque")
            oGrid.Columns("QTA_ESTOQUE").Width = 80
            oGrid.Columns("QTA_ESTOQUE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oGrid.Columns("QTA_ESTOQUE").DisplayIndex = iOrdem

            iOrdem += 1
            oGrid.Columns.Add("QTD", "Qtd")
            oGrid.Columns("QTD").Width = 50
            oGrid.Columns("QTD").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oGrid.Columns("QTD").DisplayIndex = iOrdem

            If Not IsNothing(arrSeq) Then
                iOrdem += 1
                oGrid.Columns.Add("SEQ", "SEQ")
                oGrid.Columns("SEQ").Width = 50
                oGrid.Columns("SEQ").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                oGrid.Columns("SEQ").DisplayIndex = iOrdem
            End If

            ' The checkbox column comes after the optional SEQ column, so it shows right after QTD
            ' or SEQ. The TrueValue and FalseValue set above make its Value a Boolean, which
            ' Etiqueta_001 tests directly.
            iOrdem += 1
            myColSEL.DisplayIndex = iOrdem
            oGrid.Columns.Add(myColSEL)

            iOrdem += 1
            ' These columns are hidden and only carry per-row data. They still have to exist so
            ' that code reading them by name finds them.
            oGrid.Columns.Add("DSC_FANTASIA", "DSC_FANTASIA")
            oGrid.Columns("DSC_FANTASIA").Width = 50
            oGrid.Columns("DSC_FANTASIA").Visible = False
            oGrid.Columns("DSC_FANTASIA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oGrid.Columns("DSC_FANTASIA").DisplayIndex = iOrdem

            iOrdem += 1
            oGrid.Columns.Add("DSC_GRUPO", "DSC_GRUPO")
            oGrid.Columns("DSC_GRUPO").Width = 50
            oGrid.Columns("DSC_GRUPO").Visible = False
            oGrid.Columns("DSC_GRUPO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oGrid.Columns("DSC_GRUPO").DisplayIndex = iOrdem

            iOrdem += 1
            oGrid.Columns.Add("DSC_TECNICO", "DSC_TECNICO")
            oGrid.Columns("DSC_TECNICO").Width = 50
            oGrid.Columns("DSC_TECNICO").Visible = False
            oGrid.Columns("DSC_TECNICO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oGrid.Columns("DSC_TECNICO").DisplayIndex = iOrdem

            iOrdem += 1
            oGrid.Columns.Add("QTD_DURACAO", "QTD_DURACAO")
            oGrid.Columns("QTD_DURACAO").Visible = False
            oGrid.Columns("QTD_DURACAO").DisplayIndex = iOrdem

            iOrdem += 1
            oGrid.Columns.Add("DTA_VENCIMENTO", "DTA_VENCIMENTO")
            oGrid.Columns("DTA_VENCIMENTO").Visible = False
            oGrid.Columns("DTA_VENCIMENTO").DisplayIndex = iOrdem

            iOrdem += 1
            oGrid.Columns.Add("DSC_UNIDADE_MEDIDA", "DSC_UNIDADE_MEDIDA")
            oGrid.Columns("DSC_UNIDADE_MEDIDA").Visible = False
            oGrid.Columns("DSC_UNIDADE_MEDIDA").DisplayIndex = iOrdem

            iOrdem += 1
            oGrid.Columns.Add("QTA_INFO", "QTA_INFO")
            oGrid.Columns("QTA_INFO").Visible = False
            oGrid.Columns("QTA_INFO").DisplayIndex = iOrdem

            iOrdem += 1
            oGrid.Columns.Add("DSC_OBSERVACAO", "DSC_OBSERVACAO")
            oGrid.Columns("DSC_OBSERVACAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oGrid.Columns("DSC_OBSERVACAO").Visible = False
            oGrid.Columns("DSC_OBSERVACAO").DisplayIndex = iOrdem

            ' VLR_PROMO exists only when _bPromo is set, so any code reading that column must
            ' check the same flag first.
            If _bPromo Then
                iOrdem += 1
                oGrid.Columns.Add("VLR_PROMO", "VLR_PROMO")
                oGrid.Columns("VLR_PROMO").Width = 80
                oGrid.Columns("VLR_PROMO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                oGrid.Columns("VLR_PROMO").Visible = False
                oGrid.Columns("VLR_PROMO").DisplayIndex = iOrdem
            End If

            iOrdem += 1
            oGrid.Columns.Add("VALOR_VENDA", "VALOR_VENDA")
            oGrid.Columns("VALOR_VENDA").Width = 80
            oGrid.Columns("VALOR_VENDA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oGrid.Columns("VALOR_VENDA").Visible = False
            oGrid.Columns("VALOR_VENDA").DisplayIndex = iOrdem

            oGrid = Nothing

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Fills oPrint.dtEtiqueta with five label slots per row, then opens the print form. iEtq is
    ''' the next free slot (1 to 5) in row iLinha. When it passes 5, a new row is added, slot 1 is
    ''' filled and iEtq becomes 2. For example, seven labels fill slots 1 to 5 of row 0 and slots 1
    ''' to 2 of row 1, leaving slots 3 to 5 of row 1 empty.
    ''' </summary>
    Private Sub Etiqueta_001()
        Dim oPrint As New ClassPrint.FormPrint
        Dim iEtq As Integer
        Dim iLinha As Integer
        Dim bGravado As Boolean = False
        Try
            ' Shows a modeless wait box owned by the form. The Refresh calls make it repaint,
            ' because the loop below runs on the UI thread without yielding.
            _oMsg = New FrmShowAlert
            _oMsg.Show(Me)
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            With oPrint.dtEtiqueta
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
            End With
            ' The first row is added up front so that the first label lands in row 0, slot 1,
            ' before any overflow check runs.
            oPrint.dtEtiqueta.Rows.Add()
            iEtq = 1
            iLinha = 0
            For cnt As Integer = 1 To ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Text = "Produto " & cnt & " De " & ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                ' Only checked rows with a quantity above zero are printed. The quantity is the
                ' number of copies of that product's label written by the inner loop.
                If ProdutoDataGridView.Rows(cnt - 1).Cells("SEL").Value AndAlso ProdutoDataGridView.Rows(cnt - 1).Cells("QTD").Value > 0 Then
                    bGravado = True
                    For i As Integer = 0 To ProdutoDataGridView.Rows(cnt - 1).Cells("QTD").Value - 1
                        With ProdutoDataGridView.Rows(cnt - 1)
                            If iEtq > 5 Then
                                oPrint.dtEtiqueta.Rows.Add()
                                iEtq = 2
                                iLinha = oPrint.dtEtiqueta.Rows.Count - 1
                                oPrint.dtEtiqueta.Rows(iLinha).Item("COD_PRODUTO1") = .Cells("CODIGO").Value
                                oPrint.dtEtiqueta.Rows(iLinha).Item("DSC_PRODUTO1") = .Cells("DESCRICAO").Value
                                oPrint.dtEtiqueta.Rows(iLinha).Item("VALOR_VENDA1") = Publicas.objAUX.FormatDec(.Cells("VENDA").Value, ProPublicas.iCasasVlr, True)
                            Else
                                oPrint.dtEtiqueta.Rows(iLinha).Item("COD_PRODUTO" & iEtq) = .Cells("CODIGO").Value
                                oPrint.dtEtiqueta.Rows(iLinha).Item("DSC_PRODUTO" & iEtq) = .Cells("DESCRICAO").Value
                                oPrint.dtEtiqueta.Rows(iLinha).Item("VALOR_VENDA" & iEtq) = Publicas.objAUX.FormatDec(.Cells("VENDA").Value, ProPublicas.iCasasVlr, True)
                                iEtq += 1
                            End If
                        End With
                    Next
                End If
            Next
            ' Closes the wait box before the modal print dialog. The call in Finally covers the
            ' exception path.
            Auxiliar.FechaShow(_oMsg)
            If bGravado Then
                ' The print form is opened only when at least one label was written, so an empty
                ' selection or all-zero quantities open nothing.
                oPrint.iEtiqueta = 1
                oPrint.ShowDialog()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Etiqueta_001", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShow(_oMsg)
            ' Disposing in Finally releases the print form in every case: after it was shown, when
            ' it was skipped, or after an exception.
            oPrint.Dispose()
        End Try
    End Sub

#End Region

End Class
