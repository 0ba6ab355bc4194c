' Loads one client's sales and open financial titles into vendaDataGridView, then updates totals;
' PreencheForm fills the header labels and can start that load. PegaVendaTitulo builds the sales
' query from optional store, dependent and date filters and fills one grid row per sale, letting
' the user remove same-day duplicates. It then loads the sale items from what remains in the grid,
' appends the title rows after the sales, and finally calls the selection handler and
' AtualizaValores. The grid row order is shared state: sale rows come first, at indices matching
' their data rows, and title rows follow from the first free index.
Imports TorneRia.ComandoTxt
Imports Auxiliares.Data
Imports Auxiliares.Publicas
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares
Imports System.Windows.Forms
Imports TorneRia
Imports TorneRia.ApoFuncoes
Imports TorneRia.Publicas
Imports Microsoft.Reporting.WinForms


Partial Public Class FormQui001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each run rebuilds the grid from scratch and stores the earliest sale or title date in
    ''' _sDtFirst and the sale items in _dtItens. A failure in one phase shows a message box, and
    ''' the remaining phases still run.
    ''' </summary>
    Private Function PegaVendaTitulo(ByVal codCliente As String, Optional ByVal codDependente As String = "", Optional ByVal dateDe As Date = Nothing, Optional dateAte As Date = Nothing) As Boolean
        PegaVendaTitulo = Nothing
        Dim iVenda As Integer = 0
        Dim iCont1 As Integer
        Dim idxItens As Integer
        Dim drItens As DataTable = New DataTable
        Dim oDtV As DataTable = New DataTable
        Dim oDtT As DataTable = New DataTable
        Dim drTemp As DataRow()
        Dim oCmd As GenericCommand = New GenericCommand
        Dim sCmdTxt As String = New String(CType(String.Empty, Char()))
        Dim sDtaBase As String = New String(CType(String.Empty, Char()))
        Dim [sTop] As String = New String(CType(String.Empty, Char()))
        Dim sDtaTimer As String = New String(CType(String.Empty, Char()))

        Dim iCont2 As Integer 'SISADM-671

        Try
            ' Clearing first is required because sale rows are later addressed by the same index
            ' as their data rows, starting at zero.
            Me.vendaDataGridView.Rows.Clear()
            oMsg = New FrmShowAlert
            oMsg.lblMSG.Text = "Carregando informações do Cliente, Aguarde!"
            oMsg.Show(Me)
            oMsg.Refresh()
            ' bDspMsgPrd stays False while rows are filled and is set back to True just before the
            ' explicit SelectionChanged call at the end.
            Me.bDspMsgPrd = False
            Dim valDescTDosTitulos As Decimal = 0.0
            Dim valTotDosTitulos As Decimal = 0.0
            Dim valDescTDasVendas As Decimal = 0.0
            Dim valTotDasVendas As Decimal = 0.0
            Dim vDescAplicar As Decimal = 0.0
            Dim valLiquido As Decimal = 0.0
            Dim iPos As Integer = 0
            Dim vListaExcluir As ArrayList = New ArrayList 'SISADM-671
            ' In checkout mode, any client type other than tecnologiaVenda skips the sales query
            ' entirely and jumps straight to the title loading at Final.
            If Me.bCheckOut = True AndAlso TorneRia.publica.oCliDataRow("COD_TIPO_CLIENTE") <> Auxiliares.Auxiliar.tipoClienteEnum.tecnologiaVenda Then
                GoTo Final
            End If
            ' Each optional filter adds its SQL fragment and its parameter under the same
            ' condition, so the command text and the parameter list stay in step.
            sCmdTxt = ComandoTxt.Venda_Titulo("B")
            If sLoja <> String.Empty Then sCmdTxt += " AND (V.COD_LOJA = @codLoja) "
            oCmd.Parameters.Clear()
            If sLoja <> String.Empty Then oCmd.Parameters.AddWithValue("@codLoja", sLoja)
            ' The dependent filter becomes one parenthesised OR group so it cannot break the
            ' surrounding ANDs; for dependent 12 with two linked rows it reads "(
            ' DV.Cod_CONSUMIDOR=@codConsumidor OR ...=@codConsumidor0 OR ...=@codConsumidor1 )".
            If codDependente.Trim <> String.Empty Then
                sCmdTxt += " AND ( DV.Cod_CONSUMIDOR=@codConsumidor"
                oCmd.Parameters.AddWithValue("@codConsumidor", codDependente)
                If TorneRia.publica.oDepDepDataTable IsNot Nothing Then
                    For iCont1 = 0 To TorneRia.publica.oDepDepDataTable.Rows.Count - 1
                        sCmdTxt += " OR DV.Cod_CONSUMIDOR= @codConsumidor" & iCont1.ToString() & " "
                        oCmd.Parameters.AddWithValue("@codConsumidor" & iCont1.ToString(), TorneRia.publica.oDepDepDataTable.Rows(iCont1).Item("COD_CONSUMIDOR").ToString())
                    Next
                End If
                sCmdTxt += " ) "
            End If

            ' A Date left as Nothing is 01/01/0001, so unset dates and anything up to 1900 add no
            ' filter; the start date is padded with 00:00:00 and the end date with 23:59:59 so the
            ' whole last day is included.
            If CDate(dateDe) <> CDate(Nothing) AndAlso CDate(dateDe) > CDate("1900/01/01") Then
                sCmdTxt += " And V.DTA_HRA_VENDA >= @dtaDe"
                sDtaBase = oData.DToS(dateDe)
                oCmd.Parameters.AddWithValue("@dtaDe", sDtaBase & " 00:00:00")
            End If
            If CDate(dateAte) <> CDate(Nothing) AndAlso CDate(dateAte) > CDate("1900/01/01") Then
                sCmdTxt += " AND V.DTA_HRA_VENDA < =@dtaAte"
                sDtaBase = oData.DToS(dateAte)
                oCmd.Parameters.AddWithValue("@dtaAte", sDtaBase & " 23:59:59")
            End If

            'SISADM-477
            sCmdTxt += " GROUP BY V.NRO_VENDA," & vbCrLf &
                " V.DTA_HRA_VENDA," & vbCrLf &
                " V.COD_LOJA, " & vbCrLf &
                " V.VLR_VENDA," & vbCrLf &
                " V.STS_VENDA," & vbCrLf &
                " V.COD_CAIXA," & vbCrLf &
                " DV.COD_CLIENTE, " & vbCrLf &
                " DV.COD_CONSUMIDOR," & vbCrLf &
                " P.IDE_SEQFIS, " & vbCrLf &
                " P.COD_MEIO_PAGAMENTO, " & vbCrLf &
                " ISNULL(P.VLR_PAGAMENTO,0), " & vbCrLf &
                " MP.FLAG_FATURAVEL" & vbCrLf &
                " ORDER BY V.NRO_VENDA, V.DTA_HRA_VENDA"
            ' All WHERE fragments must be appended before the GROUP BY/ORDER BY tail above; the
            ' ordering by sale number and then date keeps duplicates next to each other for the
            ' check below.
            oCmd.Connection = GenericCommand.GenericConnection
            oCmd.CommandText = sCmdTxt

            ' These fixed values, for the client, the billable flag and the two sale statuses,
            ' apply whatever optional filters were added.
            With oCmd.Parameters
                .AddWithValue("@codCliente", codCliente)
                .AddWithValue("@flagFaturavel", "S")
                .AddWithValue("@stsvenda", "A")
                .AddWithValue("@stsVenda2", "D")
            End With
            Try
                sDtaTimer = oData.DToST(Date.Now)
                If oADOSeven.GenericReadSql(oDtV, oCmd, "Venda") = True Then


                    sDtaTimer = sDtaTimer & " - " & oData.DToST(Date.Now)
                    ' One grid row is created per data row up front, so grid row N always mirrors
                    ' oDtV row N; vListaExcluir depends on this to remove the right grid rows
                    ' later.
                    Me.vendaDataGridView.Rows.Add(oDtV.Rows.Count)
                    oValores.dDevolucao = 0
                    Me.InformativoLabel.Text = "Venda(s): " & oDtV.Rows.Count


                    For iCont1 = 0 To oDtV.Rows.Count - 1
                        ' This block only runs when a following row exists, so the earliest-date
                        ' capture and the duplicate check both happen only when there are two or
                        ' more rows.
                        If iCont1 < oDtV.Rows.Count - 1 Then
                            If iCont1 = 0 Then
                                ' Sorting a copy by date gives the earliest sale date without
                                ' disturbing the row order the grid relies on.
                                drTemp = oDtV.Select("", "DTA_HRA_VENDA")
                                Me._sDtFirst = oData.DToS(CDate(drTemp(0).Item("DTA_HRA_VENDA")))
                            End If
                            ' A duplicate is an adjacent row with the same sale number and store
                            ' and the same DToS date. The default button is No, so pressing Enter
                            ' keeps both rows.
                            If oDtV.Rows(iCont1)("NRO_VENDA") = oDtV.Rows(iCont1 + 1)("NRO_VENDA") AndAlso oDtV.Rows(iCont1)("COD_LOJA") = oDtV.Rows(iCont1 + 1)("COD_LOJA") AndAlso oData.DToS(oDtV.Rows(iCont1)("DTA_HRA_VENDA")) = oData.DToS(oDtV.Rows(iCont1 + 1)("DTA_HRA_VENDA")) Then
                                If MessageBox.Show("Existem vendas duplicadas. Venda " & oDtV.Rows(iCont1)("NRO_VENDA") & " - " & oData.DToC(oDtV.Rows(iCont1)("DTA_HRA_VENDA")) & vbCrLf & objSTR.PadC("Deseja eliminar uma delas?", 54, " "), "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
                                    Dim dtDuplicada As New DataTable
                                    oBrown = New browseForm
                                    Dim bDelete As Integer = -1
                                    dtDuplicada.Columns.Add("NRO_VENDA")
                                    dtDuplicada.Columns.Add("DTA_HRA_VENDA")
                                    dtDuplicada.Columns.Add("VLR_VENDA")
                                    dtDuplicada.Columns.Add("VLR_PAGO")
                                    dtDuplicada.Columns.Add("COD_LOJA")
                                    dtDuplicada.Columns.Add("COD_CLIENTE")
                                    ' Exactly two candidates go into dtDuplicada, the current row
                                    ' and the next one, so the returned index is relative to
                                    ' iCont1.
                                    For iCont2 = 0 To 1
                                        dtDuplicada.Rows.Add(oDtV.Rows(iCont1 + iCont2)("NRO_VENDA"), oDtV.Rows(iCont1 + iCont2)("DTA_HRA_VENDA"), oDtV.Rows(iCont1 + iCont2)("VLR_VENDA"), oDtV.Rows(iCont1 + iCont2)("VLR_PAGAMENTO"), oDtV.Rows(iCont1 + iCont2)("COD_LOJA"), oDtV.Rows(iCont1 + iCont2)("COD_CLIENTE"))
                                    Next
                                    bDelete = oBrown.BrowseTable(Nothing, dtDuplicada, "Venda", "V")
                                    ' A negative result from BrowseTable means no row was chosen
                                    ' and nothing is deleted. If rows 4 and 5 are duplicates and
                                    ' the user picks the second, bDelete is 1 and row 5 is
                                    ' deleted.
                                    If bDelete >= 0 Then
                                        If Me.DeletaVenda(oDtV.Rows(iCont1 + bDelete)("NRO_VENDA"), oDtV.Rows(iCont1 + bDelete)("COD_LOJA"), oData.DToST(CDate(oDtV.Rows(iCont1 + bDelete)("DTA_HRA_VENDA")), False), oDtV.Rows(iCont1 + bDelete)("COD_CLIENTE"), oDtV.Rows(iCont1 + bDelete)("COD_CONSUMIDOR").ToString) Then
                                            ' The grid row is only queued for removal when
                                            ' DeletaVenda reports success, so a failed delete
                                            ' leaves the sale visible.
                                            vListaExcluir.Add(iCont1 + bDelete)
                                        End If
                                    End If

                                End If
                            End If
                        End If
                        valTotDasVendas = CDec(TorneRia.Publicas.GetValueDBNull(oDtV.Rows(iCont1)("VLR_VENDA"), 0))
                        ' DESCONTO is a percentage of VLR_VENDA. For a sale of 100 with DESCONTO
                        ' 10, the amount is 10.00. If LIQUIDO equals the sale value, the rate is
                        ' measured against value plus discount, 10*100/110 = 9.09. Otherwise it is
                        ' measured against the value, 10.00. A zero sale value leaves the rate at
                        ' 0 and avoids dividing by zero.
                        valDescTDasVendas = Auxiliares.Publicas.objAUX.FormatDec((oDtV.Rows(iCont1)("DESCONTO") * valTotDasVendas) / 100, 2)
                        valLiquido = CDec(oDtV.Rows(iCont1)("LIQUIDO"))
                        vDescAplicar = 0
                        If valTotDasVendas <> 0 Then
                            If valTotDasVendas = valLiquido Then
                                vDescAplicar = Math.Round((valDescTDasVendas * 100) / (valTotDasVendas + valDescTDasVendas), 2)
                            Else
                                vDescAplicar = Math.Round((valDescTDasVendas * 100) / valTotDasVendas, 2)
                            End If

                        End If
                        ' coluna1 to coluna4 hold the number, the amount paid, the discount rate
                        ' and the date. Status A is shown as TIPO V, and an empty FLAG marks the
                        ' row as a sale rather than a title.
                        Me.vendaDataGridView.Rows(iCont1).Cells("coluna1").Value = Convert.ToString(oDtV.Rows(iCont1)("NRO_VENDA"))
                        Me.vendaDataGridView.Rows(iCont1).Cells("coluna2").Value = Convert.ToDecimal(Auxiliares.Publicas.objAUX.FormatDec(oDtV.Rows(iCont1)("VLR_PAGAMENTO"), Almevik.ProPublicas.iCasasVlr, True))
                        Me.vendaDataGridView.Rows(iCont1).Cells("coluna3").Value = Convert.ToDecimal(Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(Str(vDescAplicar), 2, True), 5, CChar(" ")))
                        Me.vendaDataGridView.Rows(iCont1).Cells("coluna4").Value = oData.DToDT(oDtV.Rows(iCont1)("DTA_HRA_VENDA"))
                        Me.vendaDataGridView.Rows(iCont1).Cells("MARCAR").Value = True
                        Me.vendaDataGridView.Rows(iCont1).Cells("TIPO").Value = IIf(oDtV.Rows(iCont1)("STS_VENDA") = "A", "V", oDtV.Rows(iCont1)("STS_VENDA"))
                        Me.vendaDataGridView.Rows(iCont1).Cells("COD_CONSUMIDOR").Value = oDtV.Rows(iCont1)("COD_CONSUMIDOR").ToString
                        Me.vendaDataGridView.Rows(iCont1).Cells("COD_CLIENTE").Value = oDtV.Rows(iCont1)("COD_CLIENTE")
                        Me.vendaDataGridView.Rows(iCont1).Cells("COD_LOJA").Value = Trim(oDtV.Rows(iCont1)("COD_LOJA"))
                        Me.vendaDataGridView.Rows(iCont1).Cells("DESCONTO").Value = valDescTDasVendas
                        Me.vendaDataGridView.Rows(iCont1).Cells("FLAG").Value = String.Empty
                        Me.vendaDataGridView.Rows(iCont1).Cells("USER").Value = Trim(oDtV.Rows(iCont1)("COD_CAIXA").ToString)

                    Next 'Laco para processar as Vendas

                    'SISADM-671 INICIO inicia a exclusao das vendas nao localizadas
                    If vListaExcluir.Count > 0 Then
                        ' Removal goes from the highest index down. With queued indices 3 and 7,
                        ' removing 3 first would shift the old row 7 to index 6 and delete the
                        ' wrong sale.
                        For iCont1 = vListaExcluir.Count - 1 To 0 Step -1
                            Me.vendaDataGridView.Rows.RemoveAt(vListaExcluir.Item(iCont1))
                        Next
                    End If
                    'Pegando os Itens
                    Try
                        sDtaTimer = oData.DToST(Date.Now)
                        Me._dtItens = New DataTable
                        ' The item query is built from the grid after removals and reuses oCmd
                        ' with the sales parameters still attached; if it fails, only the items
                        ' are lost and the sales stay loaded.
                        oCmd.CommandText = ComandoTxt.Venda_Produto("C", Me.vendaDataGridView)
                        oADOSeven.GenericReadSql(Me._dtItens, oCmd, "Itens")
                        sDtaTimer = sDtaTimer & " - " & oData.DToST(Date.Now)
                    Catch ex As Exception
                        MessageBox.Show(Me, ex.Message, "Erro PegaItens", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try

                End If
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message, "Erro PegaVenda", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Try
' Both the normal path and the checkout jump arrive here. The parameters are cleared so no sales
' parameter remains on the title query.
Final:
            oCmd.Parameters.Clear()
            sCmdTxt = ComandoTxt.Venda_Titulo("E")
            ' The title start date is compared as a plain date. The end date is moved one day
            ' forward and compared with a strict <, so an end date of 10/03 becomes < 11/03 and
            ' still includes all of 10/03.
            If CDate(dateDe) <> CDate(Nothing) AndAlso CDate(dateDe) > CDate("1900/01/01") Then
                sCmdTxt += " And DTA_TITULO_FINANCEIRO >= @dtaDe"
                sDtaBase = oData.DToS(dateDe)
                oCmd.Parameters.AddWithValue("@dtaDe", sDtaBase)
            End If
            If CDate(dateAte) <> CDate(Nothing) AndAlso CDate(dateAte) > CDate("1900/01/01") Then
                sCmdTxt += " And DTA_TITULO_FINANCEIRO < @dtaAte"
                sDtaBase = oData.DToS(dateAte.AddDays(1))
                oCmd.Parameters.AddWithValue("@dtaAte", sDtaBase)
            End If
            oCmd.Connection = GenericCommand.GenericConnection
            oCmd.CommandText = sCmdTxt
            ' These values select the titles of the related client that have status A and estado
            ' T, S or E.
            With oCmd.Parameters
                .AddWithValue("@CODRELACIONADO", codCliente)
                .AddWithValue("@STSTITULOFINANCEIRO", "A")
                .AddWithValue("@codEstadoTitulo", "T")
                .AddWithValue("@codEstadoTitulo1", "S")
                .AddWithValue("@codEStadoTitulo2", "E")
            End With
            oDtT.Clear()
            Try
                If oADOSeven.GenericReadSql(oDtT, oCmd, "Titulo") = True Then
                    ' Titles are appended from the current row count, which already reflects any
                    ' removed duplicate sales, so sale and title rows never overlap.
                    iPos = vendaDataGridView.Rows.Count
                    Me.vendaDataGridView.Rows.Add(oDtT.Rows.Count)
                    Me.InformativoLabel.Text &= " Titulo(s): " & oDtT.Rows.Count
                    Dim dtaTitulo As Date

                    For iCont1 = 0 To oDtT.Rows.Count - 1
                        ' On the first title, _sDtFirst keeps the earlier of the earliest sale
                        ' date and the earliest title date; if no sale date was captured, the
                        ' title date is used directly.
                        If iCont1 = 0 Then
                            drTemp = oDtT.Select("", "DTA_TITULO_FINANCEIRO")
                            If _sDtFirst <> String.Empty Then
                                If oData.SToD(_sDtFirst) > drTemp(0).Item("DTA_TITULO_FINANCEIRO") Then
                                    _sDtFirst = oData.DToS(CDate(drTemp(0).Item("DTA_TITULO_FINANCEIRO")))
                                End If
                            Else
                                _sDtFirst = oData.DToS(CDate(drTemp(0).Item("DTA_TITULO_FINANCEIRO")))
                            End If
                        End If
                        ' A Try around each title means one bad row shows an error while the rest
                        ' of the titles still load.
                        Try
                            valTotDosTitulos = CDec(TorneRia.Publicas.GetValueDBNull(oDtT.Rows(iCont1)("VLR_TITULO"), 0))
                            ' The variables are reused with title meanings here:
                            ' valDescTDosTitulos holds the addition, valDescTDasVendas the
                            ' discount and valLiquido the interest.
                            valDescTDosTitulos = CDec(TorneRia.Publicas.GetValueDBNull(oDtT.Rows(iCont1)("VLR_ACRESCIMO"), 0))
                            valDescTDasVendas = CDec(TorneRia.Publicas.GetValueDBNull(oDtT.Rows(iCont1)("VLR_DESCONTO"), 0))
                            valLiquido = CDec(TorneRia.Publicas.GetValueDBNull(oDtT.Rows(iCont1)("VLR_JUROS"), 0))
                            vDescAplicar = 0
                            ' The discount rate is measured against value plus addition plus
                            ' interest. For a value of 200, interest of 50 and a discount of 25,
                            ' the rate is 25*100/250 = 10.00. A zero base leaves it at 0.
                            If (valTotDosTitulos + valDescTDosTitulos + valLiquido) <> 0 Then
                                vDescAplicar = Math.Round((valDescTDasVendas * 100) / (valTotDosTitulos + valDescTDosTitulos + valLiquido), 2)
                            End If
                            Me.vendaDataGridView.Rows(iPos).Cells("coluna1").Value = Convert.ToString(oDtT.Rows(iCont1)("NRO_TITULO_FINANCEIRO"))
                            Me.vendaDataGridView.Rows(iPos).Cells("coluna2").Value = Convert.ToDecimal(Auxiliares.Publicas.objAUX.FormatDec(valTotDosTitulos, Almevik.ProPublicas.iCasasVlr, True))
                            ' Unlike sale rows, coluna3 here keeps the padded text rather than
                            ' converting it to Decimal.
                            Me.vendaDataGridView.Rows(iPos).Cells("coluna3").Value = Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(Str(vDescAplicar), 2, True), 5, CChar(" "))
                            dtaTitulo = CDate(oDtT.Rows(iCont1)("DTA_VENCIMENTO"))
                            Me.vendaDataGridView.Rows(iPos).Cells("coluna4").Value = oData.DToDT(oDtT.Rows(iCont1)("DTA_VENCIMENTO"))
                            oData.SToDT(dtaTitulo.ToString)
                            Me.vendaDataGridView.Rows(iPos).Cells("MARCAR").Value = True
                            ' TIPO takes the title's state code directly, FLAG "N" separates
                            ' titles from sales, and USER is derived from the title's observation
                            ' text through RetornaUser.
                            Me.vendaDataGridView.Rows(iPos).Cells("TIPO").Value = oDtT.Rows(iCont1)("COD_ESTADO_TITULO")
                            Me.vendaDataGridView.Rows(iPos).Cells("COD_CLIENTE").Value = oDtT.Rows(iCont1)("COD_RELACIONADO")
                            Me.vendaDataGridView.Rows(iPos).Cells("FLAG").Value = "N"
                            Me.vendaDataGridView.Rows(iPos).Cells("COD_LOJA").Value = oDtT.Rows(iCont1)("COD_LOJA")
                            Me.vendaDataGridView.Rows(iPos).Cells("USER").Value = oFuncao.RetornaUser(oDtT.Rows(iCont1)("DSC_OBSERVACAO").ToString)
                            iPos += 1
                        Catch ex As Exception
                            MessageBox.Show(Me, ex.Message, "Erro PegaTitulo", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try
                    Next iCont1

                End If
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message, "Erro PegaVendaTitulo", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            ' Because the grid was filled in code, the selection handler is raised by hand and the
            ' totals are recalculated once everything is in place; the Finally block closes the
            ' alert again even after an error.
            oMsg.Dispose()
            Me.bDspMsgPrd = True
            Me.vendaDataGridView_SelectionChanged(Me.vendaDataGridView, New System.EventArgs)
            Me.AtualizaValores(False)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PegaVendaTitulo-Geral", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliares.Auxiliar.FechaShow(oMsg)
        End Try
    End Function


    ''' <summary>
    ''' Type "C" fills the client header and type "D" fills the dependent label; any other type
    ''' fills nothing. Nothing is filled when the row is Nothing, but bChamada can still start the
    ''' load.
    ''' </summary>
    Public Sub PreencheForm(oDataRow As DataRow, cTipo As Char, Optional bChamada As Boolean = False, Optional sCodDependente As String = "")
        Try
            If Not oDataRow Is Nothing Then
                Select Case cTipo
                    Case "C"
                        Me.clienteLabel.Text = oDataRow("COD_CLIENTE") & " - " & oDataRow("NOME_FANTASIA")
                        Me.perctFaturaLabel.Text = TorneRia.Publicas.GetValueDBNull(oDataRow("PERCT_FATURA"), "0,00") & "%"
                        ' For a null due date the text box is blanked and dtaVencimento keeps its
                        ' previous value.
                        If oDataRow("DTA_VENCIMENTO") Is DBNull.Value Then
                            dtaPgtTextBox.Text = TorneRia.Publicas.GetValueDBNull(oDataRow("DTA_VENCIMENTO"), "")
                        Else
                            Me.dtaPgtTextBox.Text = TorneRia.Publicas.GetValueDBNull(oData.DToC(oDataRow("DTA_VENCIMENTO")), "")
                            Me.dtaVencimento = TorneRia.Publicas.GetValueDBNull(oData.DToC(oDataRow("DTA_VENCIMENTO")), "")
                        End If
                        Me.diasCarencias = TorneRia.Publicas.GetValueDBNull(oDataRow("DIAS_CARENCIA"), 0)
                        Me.jurosDiaLabel.Text = TorneRia.Publicas.GetValueDBNull(oDataRow("JUROS_DIA"), "")
                        Me.jurosDiaLabel.Text = TorneRia.Publicas.GetValueDBNull(oDataRow("JUROS_DIA"), "")
                        ' The period labels stay blank when the shared dates are left at the
                        ' default Date value, which matches how PegaVendaTitulo skips its date
                        ' filters.
                        If CDate(TorneRia.publica.dateDe) <> CDate(Nothing) Then
                            Me.dePeriodoLabel.Text = oData.DToC(TorneRia.publica.dateDe)
                        Else
                            Me.dePeriodoLabel.Text = String.Empty
                        End If
                        If CDate(TorneRia.publica.dateAte) <> CDate(Nothing) Then
                            Me.atePeriodoLabel.Text = oData.DToC(TorneRia.publica.dateAte)
                        Else
                            Me.atePeriodoLabel.Text = String.Empty
                        End If

                    Case "D"
                        Me.DepLabel.Text = oDataRow("COD_DEPENDENTE") & " - " & oDataRow("NOME_CONSUMIDOR")

                End Select
            End If
            If bChamada Then
                ' The client code always comes from the shared client row, not from oDataRow, so a
                ' "D" call uses the dependent row only for the label and the load is narrowed by
                ' sCodDependente.
                Me.PegaVendaTitulo(TorneRia.publica.oCliDataRow("COD_CLIENTE"), sCodDependente, TorneRia.publica.dateDe, TorneRia.publica.dateAte)
            End If
        Catch ex As Exception
            ' Callers receive a new exception whose message is prefixed with the method name, not
            ' the original exception type.
            Throw New Exception("Erro PreencheForm - " & vbCrLf & ex.Message)
        End Try
    End Sub

End Class
