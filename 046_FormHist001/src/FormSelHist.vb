' Builds a per-product, per-day stock history report as a fixed-width text file from a two-row
' menu grid. Choosing the second row runs a product selection and a date-range dialog, then loads
' movement rows into dtProd. Imprimir walks those rows in groups of equal date and product code:
' CalcValores and CalcQtdDia add up running totals, and CalcAcerto folds in stock-adjustment rows
' found by VerAcerto. PreencheLinha writes one body line per group, and MontaCabecalho puts header
' lines before the body in sLinha, which is then saved and sent to print. The totals and the
' current group keys are form fields shared by these methods and cleared by IniVariaveis.
Imports System.IO
Imports Conexao.ADOSeven
Imports Auxiliares
Imports Almevik

Public Class FormSelHist


    Public strSelecao As New ProPublicas.PadraoSelecao
    ''' <summary>
    ''' Index of the grid row chosen on Enter: 0 opens the product history form, 1 runs the daily
    ''' selection report.
    ''' </summary>
    Private _iSel As Integer = -1
    Private ProHist As New FormHist001
    Private oAdo As New GenericSql
    Private oCmd As New Conexao.GenericCommand
    ''' <summary>
    ''' Movement rows for the chosen products and date range; Imprimir needs them to arrive grouped
    ''' by date and product, because it only compares each row with the current group.
    ''' </summary>
    Private dtProd As DataTable
    ''' <summary>
    ''' Stock-adjustment rows for the same store and date range, filled by VerAcerto and read by
    ''' CalcAcerto.
    ''' </summary>
    Private dtAcerto As DataTable


    Private dData As New FormDat002
    Private oData As New Data
    ''' <summary>
    ''' Report body built up by PreencheLinha, one text line per date/product group.
    ''' </summary>
    Private sAux As String = New String(String.Empty)
    ''' <summary>
    ''' Product code of the group being added up; it is empty between groups, and the next row fills
    ''' it in.
    ''' </summary>
    Private sCodProd As String = New String(String.Empty)
    Private sData As String = New String(String.Empty)
    Private sPath As String = New String(String.Empty)
    ''' <summary>
    ''' Full output text, header lines followed by sAux, built by MontaCabecalho and written to the
    ''' file.
    ''' </summary>
    Private sLinha As String = New String(String.Empty)
    Private sImp As String = New String(String.Empty)
    Private oGrava As New SFiles
    Private oMsg As New FrmShowAlert
    Private dSaida As Decimal
    ''' <summary>
    ''' Net quantity for the day: entries add to it and outputs subtract from it, across both
    ''' movement rows and adjustments.
    ''' </summary>
    Private dQtdDia As Decimal
    Private dEntrada As Decimal
    Private dVenda As Decimal
    Private dAux As Decimal
    ''' <summary>
    ''' True only when VerAcerto read at least one adjustment row; CalcAcerto does nothing
    ''' otherwise.
    ''' </summary>
    Private bAcerto As Boolean = False
    Private Property drEmpbas As Object

    ''' <summary>
    ''' Adds the adjustment rows that match the current group's date and product to the group
    ''' totals.
    ''' </summary>
    Private Sub CalcAcerto()
        Try
            If bAcerto Then
                For a = 0 To dtAcerto.Rows.Count - 1
                    With dtAcerto.Rows(a)
                        If oData.DToS(CDate(.Item("DTA_MOVIMENTACAO"))) = sData AndAlso _
                                       sCodProd = .Item("COd_PRODUTO").ToString.Trim Then
                            ' A negative difference means stock went up (e.g. previous 10, new 15
                            ' gives -5), so QTD_PEDIDO counts as an entry and raises dQtdDia. A
                            ' zero or positive difference counts as an output and lowers it.
                            dAux = Convert.ToDecimal(.Item("QTD_ESTOQUE_ANTERIOR").ToString) - Convert.ToDecimal(.Item("QTD_ESTOQUE").ToString)
                            If dAux < 0 Then
                                dEntrada += .Item("QTD_PEDIDO")
                                dQtdDia += .Item("QTD_PEDIDO")
                            Else
                                dSaida += .Item("QTD_PEDIDO")
                                dQtdDia -= .Item("QTD_PEDIDO")
                            End If
                        End If
                    End With
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CalcAcerto", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the daily net by the row's quantity: flag "E" adds and "S" subtracts, and any other
    ''' flag leaves it unchanged. An exception here is swallowed, so a bad quantity leaves dQtdDia
    ''' as it was.
    ''' </summary>
    Private Sub CalcQtdDia(ByVal drAux As DataRow)
        Try
            If drAux.Item("FLG_OPERACAO").ToString = "E" Then
                dQtdDia += drAux.Item("QTD_PEDIDO")
            ElseIf drAux.Item("FLG_OPERACAO").ToString = "S" Then
                dQtdDia -= drAux.Item("QTD_PEDIDO")
            End If
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sorts one movement row into the group totals after updating the daily net. Example: movement
    ''' "V", operation "S", quantity 3 gives dVenda +3 and dQtdDia -3, with dSaida unchanged.
    ''' </summary>
    Private Sub CalcValores(ByVal drAux As DataRow)
        Try
            With drAux
                CalcQtdDia(drAux)
                ' Movement "R" always counts as an entry, whatever the operation flag is.
                If .Item("FLG_MOVIMENTACAO") = "R" Then
                    dEntrada += .Item("QTD_PEDIDO")
                ElseIf .Item("FLG_MOVIMENTACAO") = "V" Then
                    If .Item("FLG_OPERACAO").ToString = "S" Then
                        dVenda += .Item("QTD_PEDIDO")
                    End If
                    If .Item("FLG_OPERACAO").ToString = "E" Then
                        dEntrada += .Item("QTD_PEDIDO")
                    End If
                Else
                    ' Any movement other than "R" or "V" splits by operation into entries and
                    ' outputs.
                    If .Item("FLG_OPERACAO").ToString = "E" Then
                        dEntrada += .Item("QTD_PEDIDO")
                    ElseIf .Item("FLG_OPERACAO").ToString = "S" Then
                        dSaida += .Item("QTD_PEDIDO")
                    End If
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CalcValores", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the grid with a single column; it must run before Preenche adds rows.
    ''' </summary>
    Private Sub Desenhar()
        Try
            SelHistoricoDataGridView.Rows.Clear()
            SelHistoricoDataGridView.Columns.Clear()

            SelHistoricoDataGridView.Columns.Add("Relatorio", "Relatórios")
            SelHistoricoDataGridView.Columns("Relatorio").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
            SelHistoricoDataGridView.Columns("Relatorio").Width = 280

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormHist001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Desenhar()
            Preenche()
            ' Preenche has just added two rows, so row 0 exists to be selected.
            SelHistoricoDataGridView.Rows(0).Selected = True
            ' The command needs the shared connection before VerAcerto or the product query runs.
            oCmd.Connection = Conexao.GenericCommand.GenericConnection
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormHist001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Turns dtProd into report text and returns True only if no exception happened; the alert
    ''' window is closed in every case.
    ''' </summary>
    Private Function Imprimir() As Boolean
        Try
            Imprimir = False
            oMsg = New FrmShowAlert
            oMsg.lblMSG.Text = "Gerando Histórico"
            oMsg.Show(Me)

            oMsg.lblMSG.Refresh()
            oMsg.Refresh()
            sAux = String.Empty
            IniVariaveis()

            VerAcerto()
            For a = 0 To dtProd.Rows.Count - 1
                With dtProd.Rows(a)
                    ' The first row of each group fills the empty keys, so that row always joins
                    ' the group it starts.
                    If sData = String.Empty Then sData = Trim(.Item("DTA_MOVIMENTACAO").ToString)
                    If sCodProd = String.Empty Then sCodProd = Trim(.Item("COD_PRODUTO").ToString)
                    If sData = .Item("DTA_MOVIMENTACAO").ToString AndAlso _
                                   sCodProd = .Item("COD_PRODUTO").ToString Then
                        CalcValores(dtProd.Rows(a))
                    Else
                        CalcAcerto()
                        PreencheLinha(dtProd.Rows(a - 1))
                        IniVariaveis()
                        If sData = String.Empty Then sData = Trim(.Item("DTA_MOVIMENTACAO").ToString)
                        If sCodProd = String.Empty Then sCodProd = Trim(.Item("COD_PRODUTO").ToString)
                        CalcValores(dtProd.Rows(a))
                    End If
                    ' The last row has no following row to trigger its group, so it is written
                    ' here.
                    If a = dtProd.Rows.Count - 1 Then
                        CalcAcerto()
                        PreencheLinha(dtProd.Rows(a))
                    End If
                End With
            Next
            MontaCabecalho()
            Imprimir = True

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F7ImprimirButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Imprimir = False
        Finally
            Auxiliar.FechaShow(oMsg)
        End Try
    End Function

    ''' <summary>
    ''' Clears the group keys and all totals; PreencheLinha also calls it, which is why Imprimir
    ''' fills the keys in again after each line.
    ''' </summary>
    Private Sub IniVariaveis()
        Try
            sCodProd = String.Empty
            sData = String.Empty
            dSaida = 0
            dEntrada = 0
            dVenda = 0
            dAux = 0
            dQtdDia = 0
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro IniVariaveis", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub MontaCabecalho()
        Try
            ' Header and body are added only when at least one body line exists.
            If sAux.Length > 0 Then
                sAux &= objSTR.PadL("-", 100, "-"c) & vbNewLine
                IniVariaveis()
                sLinha &= "CAB=Sistema RalraRo" & objSTR.PadL("", 11, " "c) & "- GER703 -" & Space(3) & _
                            "Histórico por Produto" & Space(8) & _
                            "Geração em:" & oData.DToC(CDate(drEmpresa.Item("DTA_FATURAMENTO"))) & vbNewLine
                ' The product name in the header comes from the first row of dtProd, while the
                ' period comes from the dates chosen in dData.
                sLinha &= "CAB=Produto - " & objSTR.PadR(dtProd.Rows(0).Item("DSC_PRODUTO").ToString.Trim, 45, " "c) & _
                          "Posição de " & oData.SToC(dData.sDtInicio) & " até " & oData.SToC(dData.sDtFinal) & vbNewLine

                sLinha &= "CAB=" & objSTR.PadL("_", 100, "_"c) & vbNewLine
                ' Header column widths match the body widths in PreencheLinha (10, 16, 12+3, 10+3,
                ' then 10 each), so the values line up under their titles.
                sLinha &= "CAB=" & objSTR.PadR("Data", 10, " "c) & objSTR.PadL("Código", 16, " "c)
                sLinha &= objSTR.PadL("Produto", 12, " "c) & Space(3) & _
                    objSTR.PadL("Fabricante", 10, " "c) & Space(3) & _
                    objSTR.PadL("Entradas", 10, " "c) & _
                    objSTR.PadL("Saídas", 10, " "c) & _
                    objSTR.PadL("Est/Dia", 10, " "c) & _
                    objSTR.PadL("Vendas", 10, " "c) & _
                    objSTR.PadL("Est/Atual", 10, " "c) & vbNewLine
                sLinha &= sAux
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub Preenche()
        Try
            With SelHistoricoDataGridView.Rows
                .Add("Por Produto")
                .Add("Seleção de Produtos - Diário")
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Preenche", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one body line for the current group. Date and code come from the group keys,
    ''' description, manufacturer and current stock come from the row passed in, and the movement
    ''' figures come from the totals.
    ''' </summary>
    Private Sub PreencheLinha(ByVal drAux As DataRow)
        Try
            With drAux
                sAux &= objSTR.PadR(oData.SToC(sData), 10, " "c) & objSTR.PadL(objAUX.FormatDec(sCodProd, ProPublicas.iCasasQtd, True), 16, " "c) & _
                        objSTR.PadL(.Item("DSC_PRODUTO").ToString.Trim, 12, " "c) & Space(3) & _
                        objSTR.PadL(.Item("DSC_FANTASIA").ToString.Trim, 10, " "c) & Space(3) & _
                        objSTR.PadL(objAUX.FormatDec(dEntrada, ProPublicas.iCasasQtd, True), 10, " "c) & _
                        objSTR.PadL(objAUX.FormatDec(dSaida, ProPublicas.iCasasQtd, True), 10, " "c) & _
                        objSTR.PadL(objAUX.FormatDec(dQtdDia, ProPublicas.iCasasQtd, True), 10, " "c) & _
                        objSTR.PadL(objAUX.FormatDec(dVenda, ProPublicas.iCasasQtd, True), 10, " "c) & _
                        objSTR.PadL(objAUX.FormatDec(.Item("QTA_ESTOQUE").ToString.Trim, ProPublicas.iCasasQtd, True), 10, " "c) & vbNewLine
                ' Clears totals and keys after writing, so the next group starts from zero.
                IniVariaveis()
            End With
        Catch ex As Exception
            Throw
        End Try
    End Sub

    'Verifica se houve acerto de estoque
    Private Sub VerAcerto()
        Try
            ' Reset before the query so a failed or empty read leaves adjustments switched off.
            bAcerto = False
            dtAcerto = New DataTable
            oCmd.CommandText = CommandSQLHist.HistAcerto()("D")
            With oCmd.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                ' Uses the same store and date range as the product query, so adjustments are
                ' matched within the same period.
                .AddWithValue("@DTAINICIO", oData.SToDT(dData.sDtInicio))
                .AddWithValue("@DTAFINAL", oData.SToDT(dData.sDtFinal))
                If oAdo.GenericReadSql(dtAcerto, oCmd, "Produto", Nothing, True) Then
                    If dtAcerto.Rows.Count > 0 Then
                        bAcerto = True
                    End If
                End If
            End With
        Catch ex As Exception
            bAcerto = False
            MessageBox.Show(Me, ex.Message, "Erro VerAcerto", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormList_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            Select Case e.KeyValue
                ' Escape and F9 both close the form.
                Case Keys.Escape : Sair()
                Case Keys.F9 : Sair()
                ' F12 acts like pressing Enter on the grid's current row.
                Case Keys.F12 : SelHistoricoDataGridView_KeyDown(New Object, New KeyEventArgs(Keys.Enter))
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormList_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub SelHistoricoDataGridView_KeyDown(sender As Object, e As KeyEventArgs) Handles SelHistoricoDataGridView.KeyDown
        ' The selection dialog is created for every key press but is shown only for row 1.
        Dim FrmSel001 As New Sel001.FrmSel001
        Dim oFile As FileStream = Nothing
        Try
            If e.KeyValue = Keys.Enter Then
                _iSel = SelHistoricoDataGridView.CurrentRow.Index
                Select Case _iSel
                    Case 0 'Por Produto
                        ' Opens the product history form modally, then closes this menu when it
                        ' returns.
                        ProHist = New FormHist001
                        ProHist.ShowDialog()
                        Me.Close()

                    Case 1 'Seleção de Produtos Diário

                        ' The menu is hidden while the selection and date dialogs are open.
                        Me.Hide()
                        FrmSel001.sTipo = "C"
                        FrmSel001.ShowDialog()
                        ' When the selection dialog is cancelled, the menu is closed instead.
                        If FrmSel001.Sair = False Then
                            strSelecao = FrmSel001.oSelecionado
                            StringConexao.SelectSelecao(oCmd.ToString, strSelecao, ProPublicas.sCodLoja, False, False, "", False, False, "", False)
                            dData = New FormDat002
                            dData.faturamentoLabel.Text = "Data de Faturamento"
                            dData.ShowDialog()
                            ' Nothing more happens unless both start and end dates were given.
                            If dData.sDtInicio = String.Empty OrElse dData.sDtFinal = String.Empty Then
                            Else
                                oCmd.CommandText = CommandSQLHist.SelectProdHistorico(strSelecao)
                                With oCmd.Parameters
                                    .Clear()
                                    .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                                    .AddWithValue("@DTAINICIO", oData.SToDT(dData.sDtInicio))
                                    .AddWithValue("@DTAFINAL", oData.SToDT(dData.sDtFinal))
                                End With
                                dtProd = New DataTable
                                If oAdo.GenericReadSql(dtProd, oCmd, "Produto", Nothing, True) Then
                                    If dtProd.Rows.Count > 0 Then
                                        ' The output file goes in the current directory, with the
                                        ' user code in its name.
                                        sPath = CurDir() & "\GER706" & ProPublicas.sUser & ".TXT"
                                        If Imprimir() Then
                                            ' The file is written only after Imprimir succeeds,
                                            ' and the stream is closed before it is sent to print.
                                            oGrava.CriarArquivo(sPath, oFile, 5000)
                                            oGrava.AddText(oFile, sLinha)
                                            If oFile IsNot Nothing Then
                                                oFile.Close()
                                            End If
                                            sImp = "CLI001"
                                            SReport.EnvImp("Relatório gerado com sucesso.", sImp, sPath, Me, "")
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            Sair()
                        End If

                    Case 2

                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ListaDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
