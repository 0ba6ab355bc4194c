' Builds an inventory evaluation report. The load handler reads a configuration value, asks for a
' date range and the stores, and fetches inventory movement rows through AlimentaInventario. It
' copies each row into the table created by DesenhaDataTable, and the Calcula functions fill the
' difference, percentage and value columns. The finished table is bound to the report viewer as
' the dsAvaInventario data source, together with two report parameters. The store code and date
' fields must be set by the load handler before AlimentaInventario runs, because the query is
' built from them.
Imports Conexao
Imports Almevik
Imports Microsoft.Reporting.WinForms
Imports Auxiliares
Public Class FormAva001
    Private _oAdo As New ADOSeven.GenericSql
    Private _oComando As New GenericCommand
    Private _dData As New FormDat002
    ''' <summary>
    ''' Holds either one store code or, in multi-store mode, a comma-separated list of quoted codes
    ''' built in the load handler; it is passed unchanged to the inventory query.
    ''' </summary>
    Private _sCodLoja As String
    ''' <summary>
    ''' Start and end of the period as text, with 00:00:00 and 23:59:59 appended so that both end
    ''' days are fully included.
    ''' </summary>
    Private _sDtaInicio As String
    Private _sDtaFim As String
    Public _arrCodLoja As New ArrayList
    Dim frmLoja As New FormLoja
    Dim _dtInv As New DataTable
    Dim _dtAux As New DataTable
    Dim drow As DataRow
    Dim rpds As New ReportDataSource
    ''' <summary>
    ''' Progress alert shown while the report rows are built; the load handler's Finally block hands
    ''' it to Auxiliar.FechaShow.
    ''' </summary>
    Dim _oMsg As New FrmShowAlert

    ''' <summary>
    ''' Runs the inventory movement query for the current store codes, period and quantity decimal
    ''' places. It returns the filled table only when the read succeeds and yields rows, and a new
    ''' empty table otherwise, so callers can test Rows.Count without a null check. Errors are
    ''' rethrown with the method name prefixed.
    ''' </summary>
    Protected Function AlimentaInventario() As DataTable
        Dim dt As New DataTable

        Try

            _oComando = New GenericCommand
            _oComando.Connection = GenericCommand.GenericConnection
            'CHAMADA DE COMANDO DE MOVIMENTO DE INVENTÁRIO
            _oComando.CommandText = ComandoAvaliacao.SelInventario(_sCodLoja, _sDtaInicio, _sDtaFim, ProPublicas.iCasasQtd)

            If _oAdo.GenericReadSql(dt, _oComando, "Inventario", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                Return dt
            Else
                Return New DataTable
            End If
        Catch ex As Exception
            Throw New Exception("AlimentaInventario -" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Percentage difference between the counted and stock quantities, rounded to a whole number
    ''' and capped to the range -999 to 999. When stock is zero the divisor becomes 1: counted 12
    ''' with stock 10 gives (2 / 10) * 100 = 20, while counted 15 with stock 0 gives 1500, which is
    ''' capped to 999.
    ''' </summary>
    Protected Function CalculaDiferenca(ByVal qtdInformado As Integer, ByVal qtdEstoque As Integer) As String
        Dim miVar As Decimal = 0
        Dim aux As Int32

        Try
            'MIVAR = (VQTD - VQTDE) / IIF(VQTDE=0, 1, VQTDE) * 100

            If (qtdEstoque = 0) Then
                aux = 1
            Else
                aux = qtdEstoque
            End If

            ' The / operator on integers yields a floating result in Visual Basic, so fractional
            ' percentages are kept until FormatNumber rounds them.
            miVar = ((qtdInformado - qtdEstoque) / aux) * 100

            If CDbl(miVar) > 999 Then
                miVar = 999
            ElseIf CDbl(miVar) < -999 Then
                miVar = -999
            End If

            CalculaDiferenca = FormatNumber(miVar, 0)

        Catch ex As Exception
            Throw New Exception("CalculaDiferenca -" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Plain quantity difference (counted minus stock), passed through objAUX.FormatDec with the
    ''' configured quantity decimals and converted to Integer on return; counted 8 with stock 10
    ''' gives -2.
    ''' </summary>
    Protected Function CalculaDifEstoque(ByVal qtdInformada As Integer, ByVal qtdEstoque As Integer) As Integer
        Try

            Return objAUX.FormatDec(qtdInformada - qtdEstoque, ProPublicas.iCasasQtd, True)

        Catch ex As Exception
            Throw New Exception("CalculaDifEstoque -" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Multiplies a quantity by a unit price and formats the product with two decimals; 4 units at
    ''' 2.50 give 10.00. The load handler uses it for stock, counted and sold values at sale or cost
    ''' price.
    ''' </summary>
    Protected Function CalculaQtdVlr(ByVal qtd As Integer, ByVal dVlrVenda As Decimal) As String
        Try

            Return FormatNumber(qtd * dVlrVenda, 2)

        Catch ex As Exception
            Throw New Exception("CalculaQtdVlr -" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Money value of the count difference, (counted - stock) * price with two decimals, so a
    ''' shortage comes out negative; counted 12 and stock 10 at 3.50 give 7.00.
    ''' </summary>
    Protected Function CalculaValor(ByVal qtdInformada As Integer, ByVal qtdEstoque As Integer, ByVal dVlrVenda As Decimal) As String
        Try

            Return FormatNumber((qtdInformada - qtdEstoque) * dVlrVenda, 2)

        Catch ex As Exception
            Throw New Exception("CalculaValor -" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Share of the period's sold quantity not covered by the counted quantity: (sold - counted) /
    ''' sold * 100. Zero sales returns 0 instead of dividing. Sold 40 with counted 10 gives 30 / 40
    ''' * 100 = 75. Results beyond 999.99 in either direction become 999 or -999 before being
    ''' formatted with the quantity decimals.
    ''' </summary>
    Protected Function CalculaVdaPer(ByVal qtdInformado As Integer, ByVal qtdVdaMes As Integer) As String
        Dim miVar As Decimal = 0

        Try

            If qtdVdaMes = 0 Then
                miVar = 0
            Else
                miVar = ((qtdVdaMes - qtdInformado) / qtdVdaMes) * 100

                If CDbl(miVar) > 999.99 Then
                    miVar = 999
                ElseIf CDbl(miVar) < -999.99 Then
                    miVar = -999
                End If
            End If

            Return objAUX.FormatDec(miVar, ProPublicas.iCasasQtd, True)
        Catch ex As Exception
            Throw New Exception("CalculaVdaPer -" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same difference as CalculaValor, but computed as counted value minus stock value and
    ''' formatted through objAUX.FormatDec with two decimals. VLR_INV uses the sale price and
    ''' VLR_INVC the cost price.
    ''' </summary>
    Protected Function CalculaVlrInv(ByVal qtdInformado As Integer, ByVal qtdEstoque As Integer, ByVal dVlrVenda As Decimal) As String
        Dim miVar As Decimal = 0

        Try

            miVar = (qtdInformado * dVlrVenda) - (qtdEstoque * dVlrVenda)

            Return objAUX.FormatDec(miVar, 2, True)

        Catch ex As Exception
            Throw New Exception("CalculaVdaMes -" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Creates the report table with untyped columns named exactly as the copy loop in the load
    ''' handler writes them; a column missing here makes that loop fail on assignment.
    ''' </summary>
    Protected Function DesenhaDataTable() As DataTable
        Dim dt As DataTable

        Try

            dt = New DataTable
            With dt
                .TableName = "Table1"
                .Columns.Add("COD_LOJA")
                .Columns.Add("DSC_LOJA")
                .Columns.Add("NRO_INVENTARIO")
                .Columns.Add("COD_PRODUTO")
                .Columns.Add("DSC_PRODUTO")
                .Columns.Add("COD_USUARIO")
                .Columns.Add("DSC_USUARIO_SISTEMA")
                .Columns.Add("DTA_ULT_ALTERACAO")
                .Columns.Add("QTD_ESTOQUE")
                .Columns.Add("QTD_ENTRADA")
                .Columns.Add("QTD_SAIDA")
                .Columns.Add("QTD_VDA")
                .Columns.Add("QTD_VDA_PER")
                .Columns.Add("QTD_INFORMADO")
                .Columns.Add("VALOR_VENDA")
                .Columns.Add("VALOR_COMPRA")
                .Columns.Add("VALOR_COMPRA1")
                .Columns.Add("DIF")
                .Columns.Add("DIF_QTD")
                .Columns.Add("VALOR")
                .Columns.Add("VALORC")
                .Columns.Add("VLR_EST")
                .Columns.Add("VLR_ESTC")
                .Columns.Add("VLR_INF")
                .Columns.Add("VLR_INFC")
                .Columns.Add("VLR_QTD_VDA")
                .Columns.Add("VLR_INV")
                .Columns.Add("VLR_INVC")
            End With

        Catch ex As Exception
            Throw New Exception("DesenhaDataTable -" & vbNewLine & ex.Message)
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Drives the whole report. A cancelled dialog, an empty store selection or an error closes the
    ''' form, and the viewer is bound only when the query returns rows.
    ''' </summary>
    Private Sub FormAva001_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim cParameter(1) As ReportParameter
        Dim sValor As New String(String.Empty)

        Try

            _oComando.Connection = GenericCommand.GenericConnection
            ProPublicas.Configuracao(Me, "Relatorio", "Avaliacao", sValor, ProPublicas.ConfiguracaoEnum.Indivudual, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Comercial, "R")

            ' sValor ends as V or C, and anything else, including an empty configuration, falls
            ' back to V. It is passed upper-cased to the report as the sValor parameter.
            If sValor = String.Empty Then sValor = "V"
            If sValor <> "V" And sValor <> "C" Then sValor = "V"

            'PEGA A DATA DO RELATÓRIO
            _dData.faturamentoLabel.Text = "Data De Faturamento"

            ' Modal date dialog; when its _bF9 flag is set, the form closes before any query runs.
            _dData.ShowDialog(Me)

            If _dData._bF9 Then
                Call Sair()
                Exit Sub
            End If

            If ProPublicas.bMultiloja Then
                _sCodLoja = String.Empty
                frmLoja.bUnico = True
                frmLoja.ShowDialog(Me)
                If Not frmLoja.bSair Then
                    If frmLoja.arrCodLojas.Count > 0 Then
                        _arrCodLoja = frmLoja.arrCodLojas
                    Else
                        Call Sair()
                        Exit Sub
                    End If
                Else
                    Call Sair()
                    Exit Sub
                End If
                ' Wraps each selected code in quotes and appends a comma, then the trailing comma
                ' is cut off: codes 01 and 02 become '01','02'.
                For i As Integer = 0 To _arrCodLoja.Count - 1
                    _sCodLoja += "'" & _arrCodLoja(i) & "',"
                Next
                _sCodLoja = _sCodLoja.Substring(0, _sCodLoja.Length - 1)
            Else
                _sCodLoja = ProPublicas.sCodLoja
            End If

            ' If either date is empty nothing is queried, and the form stays open with an empty
            ' viewer.
            If _dData.sDtInicio <> String.Empty And _dData.sDtFinal <> String.Empty Then
                _sDtaInicio = _dData.sDtInicio & " 00:00:00"
                _sDtaFim = _dData.sDtFinal & " 23:59:59"

                'ALIMENTA DATATABLE
                _dtAux = AlimentaInventario()

                If _dtAux.Rows.Count > 0 Then

                    ' Refreshing the label and the form makes the alert paint before the row loop
                    ' keeps the UI thread busy.
                    _oMsg = New FrmShowAlert
                    _oMsg.Show(Me)
                    _oMsg.lblMSG.Text = "Gerando Relatório..."
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()
                    'DESENHA DATATABLE
                    _dtInv = DesenhaDataTable()
                    'RECORRE NO DT
                    For i As Integer = 0 To _dtAux.Rows.Count - 1

                        ' One output row per query row. Stored columns are copied, and derived
                        ' columns are computed from QTD_INFORMADO, QTD_ESTOQUE and QTD_VDA with
                        ' the sale (VALOR_VENDA) or cost (VALOR_COMPRA1) price.
                        drow = _dtInv.NewRow

                        With _dtAux.Rows(i)
                            drow("COD_LOJA") = .Item("COD_LOJA")
                            drow("DSC_LOJA") = .Item("DSC_LOJA")
                            drow("NRO_INVENTARIO") = .Item("NRO_INVENTARIO")
                            drow("COD_PRODUTO") = .Item("COD_PRODUTO")
                            drow("DSC_PRODUTO") = .Item("DSC_PRODUTO")
                            drow("COD_USUARIO") = .Item("COD_USUARIO")
                            drow("DSC_USUARIO_SISTEMA") = .Item("DSC_USUARIO_SISTEMA")
                            drow("DTA_ULT_ALTERACAO") = .Item("DTA_ULT_ALTERACAO")
                            drow("QTD_ESTOQUE") = .Item("QTD_ESTOQUE")
                            drow("QTD_ENTRADA") = .Item("QTD_ENTRADA")
                            drow("QTD_SAIDA") = .Item("QTD_SAIDA")
                            drow("QTD_VDA") = .Item("QTD_VDA")
                            drow("QTD_VDA_PER") = CalculaVdaPer(.Item("QTD_INFORMADO"), .Item("QTD_VDA"))
                            drow("QTD_INFORMADO") = .Item("QTD_INFORMADO")
                            drow("VALOR_VENDA") = .Item("VALOR_VENDA")
                            drow("VALOR_COMPRA") = .Item("VALOR_COMPRA")
                            drow("VALOR_COMPRA1") = .Item("VALOR_COMPRA1")
                            drow("DIF") = CalculaDiferenca(.Item("QTD_INFORMADO"), .Item("QTD_ESTOQUE"))
                            drow("DIF_QTD") = CalculaDifEstoque(.Item("QTD_INFORMADO"), .Item("QTD_ESTOQUE"))
                            drow("VALOR") = CalculaValor(.Item("QTD_INFORMADO"), .Item("QTD_ESTOQUE"), .Item("VALOR_VENDA"))
                            drow("VALORC") = CalculaValor(.Item("QTD_INFORMADO"), .Item("QTD_ESTOQUE"), .Item("VALOR_COMPRA1"))
                            drow("VLR_EST") = CalculaQtdVlr(.Item("QTD_ESTOQUE"), .Item("VALOR_VENDA"))
                            drow("VLR_ESTC") = CalculaQtdVlr(.Item("QTD_ESTOQUE"), .Item("VALOR_COMPRA1"))
                            drow("VLR_INF") = CalculaQtdVlr(.Item("QTD_INFORMADO"), .Item("VALOR_VENDA"))
                            drow("VLR_INFC") = CalculaQtdVlr(.Item("QTD_INFORMADO"), .Item("VALOR_COMPRA1"))
                            drow("VLR_QTD_VDA") = CalculaQtdVlr(.Item("QTD_VDA"), .Item("VALOR_VENDA"))
                            drow("VLR_INV") = CalculaVlrInv(.Item("QTD_INFORMADO"), .Item("QTD_ESTOQUE"), .Item("VALOR_VENDA"))
                            drow("VLR_INVC") = CalculaVlrInv(.Item("QTD_INFORMADO"), .Item("QTD_ESTOQUE"), .Item("VALOR_COMPRA1"))
                        End With

                        _dtInv.Rows.Add(drow)

                    Next

                    'JOGA DATATABLE NO RPT
                    If _dtInv.Rows.Count > 0 Then

                        ' Data sources are cleared before the single dsAvaInventario source is
                        ' added, so the viewer holds only this table. pCasasQtd carries the
                        ' quantity decimals and sValor carries the configured V or C choice.
                        rpvAval001.LocalReport.DataSources.Clear()
                        rpvAval001.Visible = True
                        rpds.Name = "dsAvaInventario"
                        rpds.Value = _dtInv
                        cParameter(0) = New ReportParameter("pCasasQtd", ProPublicas.iCasasQtd, False)
                        cParameter(1) = New ReportParameter("sValor", sValor.ToUpper, False)
                        rpvAval001.LocalReport.DataSources.Clear()
                        rpvAval001.LocalReport.DataSources.Add(rpds)
                        rpvAval001.LocalReport.SetParameters(cParameter)
                        rpvAval001.RefreshReport()

                    End If

                Else
                    ' No rows for the chosen stores and period, so the user is warned and the form
                    ' closes.
                    MessageBox.Show(Me, "Não Há Dados Para Gerar Relatório !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Me.Close()
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormAva001_Load", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Call Sair()
        Finally
            ' Runs on every exit from the Try, including the early Exit Sub branches taken before
            ' the alert was created.
            Auxiliar.FechaShow(_oMsg)
        End Try

        ' Reached only when the Try block ends without Exit Sub, which includes the error path,
        ' the empty result and the empty date case.
        rpvAval001.RefreshReport()
    End Sub

    ''' <summary>
    ''' Shared exit for the cancel and error paths; a failure while closing is shown in a message
    ''' box instead of propagating.
    ''' </summary>
    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
End Class
