' Prints product labels for the rows selected in ProdutoDataGridView, after the user picks a label
' layout in FormEtq002. The chosen layout row is kept in the shared _drEtiqueta field and decides
' the route. Windows layouts go to the per-number Etiqueta_ methods of this partial class. PPLB
' and PPLA layouts are flattened into a DataTable and handed to the matching ClassPrint.ImpLayLbl
' method, with or without barcode. Option Strict Off is what lets cell values typed as Object be
' trimmed, compared to strings and assigned to Decimal through late binding.
Option Strict Off

Imports Auxiliares
Imports Conexao
Imports Almevik

Partial Public Class FormEtq001
    Inherits Form

    ''' <summary>
    ''' Handler for F12. It reads the class fields _bResult, _bPromo, _oMsg, iCasasVlr, objAUX and
    ''' objINI, and writes _drEtiqueta and _oMsg, so those must be set before the click. Every exit
    ''' path, including the early Exit Sub and Return statements, still runs the Finally block.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim dt As New DataTable()
        Dim lpMSG As New ClassPrint.ImpLayLbl()
        Dim formEtq02 As New FormEtq002

        ' Assigning Nothing to an Integer or Decimal gives zero, so iDiv starts at 0. Unless the
        ' INI read for layouts 43, 44 and 46 sets it, the division branches below stay off.
        Dim iNroEtiqueta As Integer = Nothing
        Dim iDiv As Integer = Nothing
        Dim iGrupoDias As Integer = Nothing
        Dim iGrupoDiasTot As Integer = Nothing

        Dim decVlrFinal As Decimal = Nothing
        Dim decVlrVenda As Decimal = Nothing

        Dim dataS As New Auxiliares.Data
        Dim sQtd_div As String = New String(String.Empty)
        Dim sQtdInfo As String = New String(String.Empty)
        Dim form As FormData
        ' Default base date for the computed label dates. Only layouts 43 and 46 replace it with a
        ' user-chosen date.
        Dim dData As Date = PegaData()

        Try
            ' When _bResult is set, the user must confirm through the F12 default message. Any
            ' answer other than Yes cancels printing.
            If _bResult AndAlso SMessages.MsgDefault("F12") <> DialogResult.Yes Then
                Exit Sub
            End If

            ' With an empty grid there is nothing to label, so the layout dialog is never opened.
            If ProdutoDataGridView.RowCount <= 0 Then Exit Sub

            ' FormEtq002 receives the promotion flag before it is shown, so it can offer layouts
            ' for the promotional or the normal price.
            formEtq02._bPromo = _bPromo
            formEtq02.ShowDialog(Me)

            ' _bF9 marks a cancelled dialog. A missing _drEtq means no layout was chosen. Both end
            ' the click without printing.
            If formEtq02._bF9 Then Exit Sub
            If formEtq02._drEtq Is Nothing Then Exit Sub

            _drEtiqueta = formEtq02._drEtq

            ' The progress alert is shown non-modally and refreshed at once, so its text paints
            ' before the long label loop blocks the UI thread.
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Gerando Etiqueta..."
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            ' Windows layouts close the alert right away, because each Etiqueta_ method does its
            ' own printing. They also skip the INI, date and DataTable steps below.
            If Convert.ToInt32(_drEtiqueta("FLG_ETIQUETA")) = TipoImpressao.Windows Then
                FechaShow(_oMsg)

                iNroEtiqueta = Convert.ToInt32(_drEtiqueta("NRO_ETIQUETA"))

                ' Maps the layout number to its routine. Pairs such as 14/15 and 30/31 share one
                ' routine, which gets the number so it can tell them apart. Numbers with no Case
                ' print nothing.
                Select Case iNroEtiqueta
                    Case 1
                        Etiqueta_001()
                    Case 4
                        Etiqueta_004()
                    Case 13
                        Etiqueta_013()
                    Case 14, 15
                        Etiqueta_014_015(iNroEtiqueta)
                    Case 16
                        Etiqueta_016()
                    Case 17
                        Etiqueta_017()
                    Case 18
                        Etiqueta_018()
                    ' Numbers 19 to 29 match this empty Case, so choosing one of them ends
                    ' silently with no label.
                    Case 19, 20, 21, 22, 23, 24, 25, 26, 27, 28, 29
                    Case 30, 31
                        Etiqueta_030_031(iNroEtiqueta)
                    Case 32
                        Etiqueta_032(iNroEtiqueta)
                    Case 33
                        Etiqueta_033(iNroEtiqueta)
                    Case 34
                        Etiqueta_034(iNroEtiqueta)
                    Case 35
                        Etiqueta_035(iNroEtiqueta)
                    Case 36
                        Etiqueta_036(iNroEtiqueta)
                    Case 37
                        Etiqueta_037(iNroEtiqueta)
                    Case 38
                        Etiqueta_038(iNroEtiqueta)
                    Case 39
                        Etiqueta_039(iNroEtiqueta)
                    Case 40
                        Etiqueta_040(iNroEtiqueta)
                    Case 41
                        Etiqueta_041(iNroEtiqueta)
                    Case 42
                        Etiqueta_042(iNroEtiqueta)
                    ' Layouts 51 and 52, like 56 to 59 below, are matched but print nothing on the
                    ' Windows route.
                    Case 51, 52
                    Case 49
                        Etiqueta_049(iNroEtiqueta)
                    Case 50
                        Etiqueta_050(iNroEtiqueta)
                    Case 53
                        Etiqueta_053(iNroEtiqueta)
                    Case 54
                        Etiqueta_054(iNroEtiqueta)
                    Case 55
                        Etiqueta_055(iNroEtiqueta)
                    Case 56, 57, 58, 59
                    Case 60
                        Etiqueta_060(iNroEtiqueta)
                    Case 61
                        Etiqueta_061(iNroEtiqueta)
                End Select

                ' Return ends the handler here. The Finally block still closes the alert and
                ' disposes the dialogs.
                Return
            End If

            ' The second Select handles per-layout setup before PPLB or PPLA printing: a unit
            ' divisor and, for some layouts, a base date.
            iNroEtiqueta = Convert.ToInt32(_drEtiqueta("NRO_ETIQUETA"))

            Select Case iNroEtiqueta
                Case 43, 46
                    If iNroEtiqueta = 43 Then
                        ' Reads QTD_DIV from Etiqueta.ini, under the section named after the
                        ' layout number, in the current directory. The file path depends on CurDir
                        ' at click time, not on the program's folder.
                        objINI.VarIni("043", "QTD_DIV", sQtd_div, CurDir() & "\Etiqueta.ini", "RW")
                    Else
                        objINI.VarIni("046", "QTD_DIV", sQtd_div, CurDir() & "\Etiqueta.ini", "RW")
                    End If

                    ' A missing or blank INI value means no division. "1" keeps iDiv at 1, and the
                    ' iDiv > 1 branches never run.
                    If sQtd_div = String.Empty Then
                        sQtd_div = "1"
                    End If

                    ' A non-numeric QTD_DIV makes Convert.ToInt32 throw, and the Catch block
                    ' reports it.
                    iDiv = Convert.ToInt32(sQtd_div)

                    FechaShow(_oMsg)

                    ' The alert is closed before the date dialog so the two windows do not
                    ' overlap. If the user cancels with F9, nothing is printed.
                    form = New FormData
                    form.ShowDialog(Me)
                    If form._bF9 Then Exit Sub

                    ' The chosen date replaces the default base date. A date later than today
                    ' disables the group-day offsets below, so both computed dates equal it.
                    dData = dataS.SToDT(form._sDtData)

                ' Layout 44 reads the same divisor but asks for no date, so the base date stays
                ' the value from PegaData.
                Case 44
                    objINI.VarIni("044", "QTD_DIV", sQtd_div, CurDir() & "\Etiqueta.ini", "RW")

                    If sQtd_div = String.Empty Then
                        sQtd_div = "1"
                    End If

                    iDiv = Convert.ToInt32(sQtd_div)
            End Select

            ' Layouts that are neither Windows, PPLB nor PPLA end here with nothing printed. For
            ' layouts 43 and 46, the date dialog will already have been shown.
            If Convert.ToInt32(_drEtiqueta("FLG_ETIQUETA")) = TipoImpressao.PPLB Then
                ' MontaTable prepares dt before rows are added. Rows.Add places values by column
                ' position, so the 14-value arrays below must follow dt's column order.
                MontaTable(dt)

                ' FLG_BARRA "N" selects the no-barcode path. There, each physical label is one
                ' DataTable row, so a product with QTD 3 adds three rows with quantity 1.
                If _drEtiqueta("FLG_BARRA") = "N" Then
                    'SEM BARRA
                    For i As Integer = 0 To ProdutoDataGridView.RowCount - 1
                        Dim oRow As DataGridViewRow = ProdutoDataGridView.Rows(i)

                        ' Only checked rows with a positive QTD print. AndAlso checks QTD first,
                        ' so SEL is read only for rows with something to print.
                        If Convert.ToInt32(oRow.Cells("QTD").Value) > 0 AndAlso oRow.Cells("SEL").Value Then
                            ' One iteration per label copy. All the values computed inside are the
                            ' same for every copy of the same grid row.
                            For j As Integer = 0 To Convert.ToInt32(oRow.Cells("QTD").Value) - 1

                                ' In promotion mode, the price printed as final is VLR_PROMO
                                ' rounded to iCasasVlr places. Otherwise it is the normal VENDA
                                ' price.
                                If _bPromo Then
                                    decVlrFinal = objAUX.FormatDec(oRow.Cells("VLR_PROMO").Value, iCasasVlr, True)
                                Else
                                    decVlrFinal = oRow.Cells("VENDA").Value
                                End If

                                decVlrVenda = oRow.Cells("VENDA").Value

                                sQtdInfo = String.Empty

                                ' With a divisor above 1, the label shows a fraction of the pack.
                                ' Example: QTA_INFO 1000, unit G and iDiv 4 give "250" followed by
                                ' the unit text. A VENDA of 10.00 becomes 2.50 at two places.
                                If iDiv > 1 Then
                                    sQtdInfo = objAUX.FormatDec(oRow.Cells("QTA_INFO").Value / iDiv, 0, True) & oRow.Cells("DSC_UNIDADE_MEDIDA").Value

                                    decVlrVenda = objAUX.FormatDec(decVlrVenda / iDiv, iCasasVlr, True)
                                End If

                                ' The first three characters of the trimmed DSC_GRUPO are read as
                                ' a number of days, but only when the base date is not after today
                                ' (compared as DToS output) and those characters pass TestNumero.
                                ' Example: group "030 ..." gives 30.
                                If dataS.DToS(dData) <= dataS.DToS(PegaData()) AndAlso
                                    oRow.Cells("DSC_GRUPO").Value.ToString.Trim.Length >= 3 AndAlso
                                    objAUX.TestNumero(oRow.Cells("DSC_GRUPO").Value.Trim.Substring(0, 3)) Then

                                    iGrupoDias = Convert.ToInt32(oRow.Cells("DSC_GRUPO").Value.Trim.Substring(0, 3))
                                Else
                                    iGrupoDias = 0
                                End If

                                ' Same test again, but doubled. Example: group "030 ..." gives 60,
                                ' so the two label dates fall 30 and 60 days after the base date.
                                ' A failed test gives 0, so both dates equal the base date.
                                If dataS.DToS(dData) <= dataS.DToS(PegaData()) AndAlso
                                    oRow.Cells("DSC_GRUPO").Value.ToString.Trim.Length >= 3 AndAlso
                                    objAUX.TestNumero(oRow.Cells("DSC_GRUPO").Value.Trim.Substring(0, 3)) Then

                                    iGrupoDiasTot = (Convert.ToInt32(oRow.Cells("DSC_GRUPO").Value.Trim.Substring(0, 3)) * 2)
                                Else
                                    iGrupoDiasTot = 0
                                End If

                                ' Quantity is fixed at 1 because each row is one copy. Value 9 is
                                ' the base date plus the doubled days, and value 11 is the base
                                ' date plus the single days, both through DToC.
                                dt.Rows.Add(New Object() {oRow.Cells("CODIGO").Value,
                                                          oRow.Cells("DESCRICAO").Value,
                                                          oRow.Cells("VENDA").Value,
                                                          1,
                                                          oRow.Cells("DSC_GRUPO").Value,
                                                          oRow.Cells("DSC_FANTASIA").Value,
                                                          oRow.Cells("DSC_TECNICO").Value,
                                                          decVlrFinal,
                                                          dataS.DToC(dData.AddDays(iGrupoDiasTot)),
                                                          oRow.Cells("DTA_VENCIMENTO").Value,
                                                          dataS.DToC(dData.AddDays(iGrupoDias)),
                                                          sQtdInfo,
                                                          oRow.Cells("DSC_OBSERVACAO").Value,
                                                          decVlrVenda})
                            Next
                        End If
                    Next

                    ' The alert is closed before the driver call, so any dialog the print routine
                    ' raises is not hidden behind it.
                    FechaShow(_oMsg)

                    ' Sends the finished table to the PPLB no-barcode routine, with the layout
                    ' number and the default connection type.
                    lpMSG.Pplb_Sem_Barra(Me,
                                         dt,
                                         _drEtiqueta("NRO_ETIQUETA"),
                                         Auxiliar.TipoConexao.ConexaoPadrao)
                Else
                    'COM BARRA
                    For i As Integer = 0 To ProdutoDataGridView.RowCount - 1
                        Dim oRow As DataGridViewRow = ProdutoDataGridView.Rows(i)

                        ' The barcode path adds one row per product, not per copy. The quantity is
                        ' passed on in the row instead, so the print routine handles the copies.
                        If Convert.ToInt32(oRow.Cells("QTD").Value) > 0 AndAlso oRow.Cells("SEL").Value Then

                            If _bPromo Then
                                decVlrFinal = objAUX.FormatDec(oRow.Cells("VLR_PROMO").Value, iCasasVlr, True)
                            Else
                                decVlrFinal = oRow.Cells("VENDA").Value
                            End If

                            decVlrVenda = oRow.Cells("VENDA").Value

                            sQtdInfo = String.Empty

                            If iDiv > 1 Then
                                sQtdInfo = objAUX.FormatDec(oRow.Cells("QTA_INFO").Value / iDiv, 0, True) & oRow.Cells("DSC_UNIDADE_MEDIDA").Value

                                decVlrVenda = objAUX.FormatDec(decVlrVenda / iDiv, iCasasVlr, True)
                            End If

                            If dataS.DToS(dData) <= dataS.DToS(PegaData()) AndAlso
                                oRow.Cells("DSC_GRUPO").Value.ToString.Trim.Length >= 3 AndAlso
                                objAUX.TestNumero(oRow.Cells("DSC_GRUPO").Value.Trim.Substring(0, 3)) Then

                                iGrupoDias = Convert.ToInt32(oRow.Cells("DSC_GRUPO").Value.Trim.Substring(0, 3))
                            Else
                                iGrupoDias = 0
                            End If

                            If dataS.DToS(dData) <= dataS.DToS(PegaData()) AndAlso
                                oRow.Cells("DSC_GRUPO").Value.ToString.Trim.Length >= 3 AndAlso
                                objAUX.TestNumero(oRow.Cells("DSC_GRUPO").Value.Trim.Substring(0, 3)) Then

                                iGrupoDiasTot = (Convert.ToInt32(oRow.Cells("DSC_GRUPO").Value.Trim.Substring(0, 3)) * 2)
                            Else
                                iGrupoDiasTot = 0
                            End If

                            ' Same column order as the no-barcode rows, except that value 4
                            ' carries the grid QTD rather than 1.
                            dt.Rows.Add(New Object() {oRow.Cells("CODIGO").Value,
                                                      oRow.Cells("DESCRICAO").Value,
                                                      oRow.Cells("VENDA").Value,
                                                      Convert.ToInt32(oRow.Cells("QTD").Value),
                                                      oRow.Cells("DSC_GRUPO").Value,
                                                      oRow.Cells("DSC_FANTASIA").Value,
                                                      oRow.Cells("DSC_TECNICO").Value,
                                                      decVlrFinal,
                                                      dataS.DToC(dData.AddDays(iGrupoDiasTot)),
                                                      oRow.Cells("DTA_VENCIMENTO").Value,
                                                      dataS.DToC(dData.AddDays(iGrupoDias)),
                                                      sQtdInfo,
                                                      oRow.Cells("DSC_OBSERVACAO").Value,
                                                      decVlrVenda})

                        End If
                    Next

                    FechaShow(_oMsg)

                    ' PPLB barcode printing gets the per-product table built above.
                    lpMSG.Pplb_Com_Barra(Me,
                                         dt,
                                         _drEtiqueta("NRO_ETIQUETA"),
                                         Auxiliar.TipoConexao.ConexaoPadrao)
                End If

            ElseIf Convert.ToInt32(_drEtiqueta("FLG_ETIQUETA")) = TipoImpressao.PPLA Then
                ' The PPLA branch repeats the PPLB logic exactly: same table, same price, divisor
                ' and date rules. Only the ImpLayLbl methods it calls differ.
                MontaTable(dt)

                ' As with PPLB, "N" expands each product into one row per copy.
                If _drEtiqueta("FLG_BARRA") = "N" Then
                    'SEM BARRA
                    For i As Integer = 0 To ProdutoDataGridView.RowCount - 1
                        Dim oRow As DataGridViewRow = ProdutoDataGridView.Rows(i)

                        If Convert.ToInt32(oRow.Cells("QTD").Value) > 0 AndAlso oRow.Cells("SEL").Value Then
                            ' One row per copy, so a QTD of 2 produces two identical rows with
                            ' quantity 1.
                            For j As Integer = 0 To Convert.ToInt32(oRow.Cells("QTD").Value) - 1

                                If _bPromo Then
                                    decVlrFinal = objAUX.FormatDec(oRow.Cells("VLR_PROMO").Value, iCasasVlr, True)
                                Else
                                    decVlrFinal = oRow.Cells("VENDA").Value
                                End If

                                decVlrVenda = oRow.Cells("VENDA").Value

                                sQtdInfo = String.Empty

                                If iDiv > 1 Then
                                    sQtdInfo = objAUX.FormatDec(oRow.Cells("QTA_INFO").Value / iDiv, 0, True) & oRow.Cells("DSC_UNIDADE_MEDIDA").Value

                                    decVlrVenda = objAUX.FormatDec(decVlrVenda / iDiv, iCasasVlr, True)
                                End If

                                If dataS.DToS(dData) <= dataS.DToS(PegaData()) AndAlso
                                    oRow.Cells("DSC_GRUPO").Value.ToString.Trim.Length >= 3 AndAlso
                                    objAUX.TestNumero(oRow.Cells("DSC_GRUPO").Value.Trim.Substring(0, 3)) Then

                                    iGrupoDias = Convert.ToInt32(oRow.Cells("DSC_GRUPO").Value.Trim.Substring(0, 3))
                                Else
                                    iGrupoDias = 0
                                End If

                                If dataS.DToS(dData) <= dataS.DToS(PegaData()) AndAlso
                                    oRow.Cells("DSC_GRUPO").Value.ToString.Trim.Length >= 3 AndAlso
                                    objAUX.TestNumero(oRow.Cells("DSC_GRUPO").Value.Trim.Substring(0, 3)) Then

                                    iGrupoDiasTot = (Convert.ToInt32(oRow.Cells("DSC_GRUPO").Value.Trim.Substring(0, 3)) * 2)
                                Else
                                    iGrupoDiasTot = 0
                                End If

                                ' Value order must match dt's columns, like the PPLB rows.
                                dt.Rows.Add(New Object() {oRow.Cells("CODIGO").Value,
                                                          oRow.Cells("DESCRICAO").Value,
                                                          oRow.Cells("VENDA").Value,
                                                          1,
                                                          oRow.Cells("DSC_GRUPO").Value,
                                                          oRow.Cells("DSC_FANTASIA").Value,
                                                          oRow.Cells("DSC_TECNICO").Value,
                                                          decVlrFinal,
                                                          dataS.DToC(dData.AddDays(iGrupoDiasTot)),
                                                          oRow.Cells("DTA_VENCIMENTO").Value,
                                                          dataS.DToC(dData.AddDays(iGrupoDias)),
                                                          sQtdInfo,
                                                          oRow.Cells("DSC_OBSERVACAO").Value,
                                                          decVlrVenda})
                            Next
                        End If
                    Next

                    FechaShow(_oMsg)

                    ' Hands the per-copy table to the PPLA no-barcode routine.
                    lpMSG.Ppla_Sem_Barra(Me,
                                         dt,
                                         _drEtiqueta("NRO_ETIQUETA"),
                                         Auxiliar.TipoConexao.ConexaoPadrao)
                Else
                    'COM BARRA
                    For i As Integer = 0 To ProdutoDataGridView.RowCount - 1
                        Dim oRow As DataGridViewRow = ProdutoDataGridView.Rows(i)

                        ' The barcode path again adds a single row per selected product, and the
                        ' copy count travels in the quantity value.
                        If Convert.ToInt32(oRow.Cells("QTD").Value) > 0 AndAlso oRow.Cells("SEL").Value Then

                            If _bPromo Then
                                decVlrFinal = objAUX.FormatDec(oRow.Cells("VLR_PROMO").Value, iCasasVlr, True)
                            Else
                                decVlrFinal = oRow.Cells("VENDA").Value
                            End If

                            decVlrVenda = oRow.Cells("VENDA").Value

                            sQtdInfo = String.Empty

                            If iDiv > 1 Then
                                sQtdInfo = objAUX.FormatDec(oRow.Cells("QTA_INFO").Value / iDiv, 0, True) & oRow.Cells("DSC_UNIDADE_MEDIDA").Value

                                decVlrVenda = objAUX.FormatDec(decVlrVenda / iDiv, iCasasVlr, True)
                            End If

                            If dataS.DToS(dData) <= dataS.DToS(PegaData()) AndAlso
                                oRow.Cells("DSC_GRUPO").Value.ToString.Trim.Length >= 3 AndAlso
                                objAUX.TestNumero(oRow.Cells("DSC_GRUPO").Value.Trim.Substring(0, 3)) Then

                                iGrupoDias = Convert.ToInt32(oRow.Cells("DSC_GRUPO").Value.Trim.Substring(0, 3))
                            Else
                                iGrupoDias = 0
                            End If

                            If dataS.DToS(dData) <= dataS.DToS(PegaData()) AndAlso
                                oRow.Cells("DSC_GRUPO").Value.ToString.Trim.Length >= 3 AndAlso
                                objAUX.TestNumero(oRow.Cells("DSC_GRUPO").Value.Trim.Substring(0, 3)) Then

                                iGrupoDiasTot = (Convert.ToInt32(oRow.Cells("DSC_GRUPO").Value.Trim.Substring(0, 3)) * 2)
                            Else
                                iGrupoDiasTot = 0
                            End If

                            ' Value 4 carries the grid QTD, so one row can stand for several
                            ' labels.
                            dt.Rows.Add(New Object() {oRow.Cells("CODIGO").Value,
                                                      oRow.Cells("DESCRICAO").Value,
                                                      oRow.Cells("VENDA").Value,
                                                      Convert.ToInt32(oRow.Cells("QTD").Value),
                                                      oRow.Cells("DSC_GRUPO").Value,
                                                      oRow.Cells("DSC_FANTASIA").Value,
                                                      oRow.Cells("DSC_TECNICO").Value,
                                                      decVlrFinal,
                                                      dataS.DToC(dData.AddDays(iGrupoDiasTot)),
                                                      oRow.Cells("DTA_VENCIMENTO").Value,
                                                      dataS.DToC(dData.AddDays(iGrupoDias)),
                                                      sQtdInfo,
                                                      oRow.Cells("DSC_OBSERVACAO").Value,
                                                      decVlrVenda})

                        End If
                    Next

                    FechaShow(_oMsg)

                    ' Hands the per-product table to the PPLA barcode routine.
                    lpMSG.Ppla_Com_Barra(Me,
                                         dt,
                                         _drEtiqueta("NRO_ETIQUETA"),
                                         Auxiliar.TipoConexao.ConexaoPadrao)
                End If
            End If

        Catch ex As Exception
            ' Any failure, including a bad INI value, a conversion error in a cell, or an error
            ' raised by the print routine, is shown to the user. It is not rethrown.
            MessageBox.Show(ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The alert is closed again here so it also disappears after an exception or an early
            ' exit. Both dialogs are disposed because ShowDialog does not dispose forms. The date
            ' form exists only for layouts 43 and 46.
            FechaShow(_oMsg)
            formEtq02.Dispose()
            If form IsNot Nothing Then form.Dispose()
        End Try
    End Sub

End Class
