' Lists sales and titles in vendaDataGridView, shows the details of the selected row, edits the
' surcharge, discount and payment fields, and undoes a title. A selection change either loads the
' row at once through VendaSelecionada or restarts TimerProd, whose Tick then runs the load, so
' loads for title rows are deferred. VendaSelecionada fills the product grid, the labels and the
' overdue notice from the selected row and from TorneRia.publica.oCliDataRow. The key handlers
' filter typed text through Valor, store percentages in the shared oValores and recompute totals
' through AtualizaValores. VoltaTitulo gathers SQL text from several lookups, runs it as one
' batch, then reloads the grid through PegaVendaTitulo.
Imports System.Data.SqlClient
Imports Auxiliares.FormatVal
Imports Conexao.ADOSeven
Imports Microsoft.Reporting.WinForms

Partial Public Class FormQui001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The timer is switched off before the load, so each restart gives exactly one load. If the
    ''' load throws, the timer is turned back on and the next tick tries again.
    ''' </summary>
    Private Sub TimerProd_Tick(sender As Object, e As EventArgs) Handles TimerProd.Tick
        Try
            TimerProd.Enabled = False
            VendaSelecionada()
        Catch ex As Exception
            TimerProd.Enabled = True
        End Try
    End Sub
    ''' <summary>
    ''' Keeps the grid in oFocused when it loses focus, so other code can tell which control was
    ''' last active.
    ''' </summary>
    Private Sub vendaDataGridView_LostFocus(sender As Object, e As EventArgs) Handles vendaDataGridView.LostFocus
        oFocused = sender
    End Sub

    ''' <summary>
    ''' Decides whether the selected row loads now or after TimerProd's interval. Nothing happens
    ''' while no row is selected.
    ''' </summary>
    Private Sub vendaDataGridView_SelectionChanged(sender As Object, e As EventArgs) Handles vendaDataGridView.SelectionChanged
        Dim index As Integer = 0
        Try
            If vendaDataGridView.SelectedRows.Count > 0 Then
                index = vendaDataGridView.CurrentRow.Index

                ' For a title row, switching the timer off and on restarts its interval. A quick
                ' run of selection changes therefore ends in a single load, after the last change.
                If vendaDataGridView.Rows.Item(index).Cells("TIPO").Value = "T" Then
                    TimerProd.Enabled = False
                    TimerProd.Enabled = True
                ElseIf _dtItens.Rows.Count > 0 Then
                    TimerProd.Enabled = False
                    VendaSelecionada()
                Else
                    ' With no items loaded yet, the load is deferred to the timer, the same way as
                    ' for title rows.
                    TimerProd.Enabled = False
                    TimerProd.Enabled = True
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro vendaDataGridView_SelectionChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes every detail control for the first selected grid row. The row's TIPO decides which
    ''' labels are filled, and the customer row decides the overdue notice.
    ''' </summary>
    Private Sub VendaSelecionada()
        Dim sConfidencialOk As String = String.Empty.ToCharArray
        Dim odtVendas As New DataTable
        Dim odtCred As New DataTable
        Dim sCliDep As String = String.Empty.ToCharArray

        Try
            DepLabel.Text = String.Empty
            ' The grid is disabled while loading so selection cannot change mid-load. It is
            ' re-enabled when the load finishes, exits early or fails.
            vendaDataGridView.Enabled = False
            If vendaDataGridView.Rows.Count = 0 Then
                Exit Sub
            End If


            ' The store code and the user of the row are shown as "store / user", with an empty
            ' string passed as the fallback for each cell.
            codLojaLabel.Text = TorneRia.Publicas.GetValueNothing(vendaDataGridView.SelectedRows(0).Cells("COD_LOJA").Value, "").ToString + " / " + TorneRia.Publicas.GetValueNothing(vendaDataGridView.SelectedRows(0).Cells("USER").Value, "").ToString()

            ' The product grid is filled for the row's type before the labels below are set. The
            ' product selection handler at the end relies on that grid.
            PreencheProdutoDataGrid(vendaDataGridView.SelectedRows(0).Cells("TIPO").Value, False, Nothing)
            ' For "V" and "D" rows, the dependent label is filled from sCliDep only when
            ' ClassFuncao.AtualizaDepLabel returns True. DoEvents lets the label paint before the
            ' rest of the load runs.
            If vendaDataGridView.SelectedRows(0).Cells("TIPO").Value = "V" Or vendaDataGridView.SelectedRows(0).Cells("TIPO").Value = "D" Then

                flagLabel.Text = String.Empty
                If ClassFuncao.AtualizaDepLabel(sCliDep, vendaDataGridView.SelectedRows(0).Cells("COD_CLIENTE").Value, vendaDataGridView.SelectedRows(0).Cells("COD_CONSUMIDOR").Value.ToString()) Then
                    DepLabel.Text = sCliDep
                    Application.DoEvents()
                End If
            ElseIf vendaDataGridView.SelectedRows(0).Cells("TIPO").Value = "T" Then
                ' For a title row, FLAG "S" shows "Sim" and "N" shows "Não". Any other value
                ' leaves flagLabel with its previous text.
                If vendaDataGridView.SelectedRows(0).Cells("FLAG").Value = "S" Then
                    flagLabel.Text = "Sim"
                ElseIf vendaDataGridView.SelectedRows(0).Cells("FLAG").Value = "N" Then
                    flagLabel.Text = "Não"
                End If
            Else
                DepLabel.Text = String.Empty
            End If
            ' Calls the product grid's selection handler directly, so its dependent controls match
            ' the grid that was just refilled.
            produtoDataGridView_SelectionChanged(produtoDataGridView, New EventArgs)
            ' When the customer has no due date but has a grace period and a daily interest rate,
            ' the days are counted from the row's coluna4 date to the company's billing date. If
            ' DifData gives 40 and dias_carencia is 30, the label reads "Atrasado : 10 dias". At
            ' 30 or less, the label is hidden.
            If TorneRia.publica.oCliDataRow.Item("dta_vencimento") Is DBNull.Value AndAlso TorneRia.publica.oCliDataRow.Item("dias_carencia") IsNot DBNull.Value AndAlso TorneRia.publica.oCliDataRow.Item("juros_dia") IsNot DBNull.Value Then
                Dim iDias As Integer = oData.DifData(oData.CToDT(vendaDataGridView.SelectedRows(0).Cells("coluna4").Value), Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO"))
                If iDias > TorneRia.publica.oCliDataRow.Item("dias_carencia") Then
                    atrasadoLabel.Text = "Atrasado : " & (iDias - TorneRia.publica.oCliDataRow.Item("dias_carencia")) & " dias"
                    atrasadoLabel.Visible = True
                Else
                    atrasadoLabel.Visible = False
                End If
            ElseIf TorneRia.publica.oCliDataRow.Item("dta_vencimento") IsNot DBNull.Value AndAlso TorneRia.publica.oCliDataRow.Item("dias_carencia") IsNot DBNull.Value AndAlso TorneRia.publica.oCliDataRow.Item("juros_dia") IsNot DBNull.Value Then
                Dim iDias As Integer = oData.DifData(TorneRia.publica.oCliDataRow.Item("dta_vencimento"), Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO"))
                If iDias > TorneRia.publica.oCliDataRow.Item("dias_carencia") Then
                    atrasadoLabel.Text = "Atrasado : " & (iDias - TorneRia.publica.oCliDataRow.Item("dias_carencia")) & " dias"
                    atrasadoLabel.Visible = True
                Else
                    atrasadoLabel.Visible = False
                End If
            Else
                ' A missing grace period or daily interest rate always hides the overdue label.
                atrasadoLabel.Visible = False
            End If
            ' The grid is re-enabled and refocused so the user can keep moving through rows.
            vendaDataGridView.Enabled = True
            vendaDataGridView.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro VendaSelecionada", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            vendaDataGridView.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' A surcharge percent is accepted only when it is above zero and the box is enabled. Otherwise
    ''' both oValores.dAcrescPc and the box are reset to 0, and the box is then formatted to two
    ''' decimals.
    ''' </summary>
    Private Sub VerificaAcrescimo()

        Try
            If Auxiliares.Publicas.objAUX.IXROVELStrToFloat(AcrescimoTextBox.Text) > 0 AndAlso AcrescimoTextBox.Enabled Then
                oValores.dAcrescPc = Auxiliares.Publicas.objAUX.IXROVELStrToFloat(AcrescimoTextBox.Text)
            Else
                oValores.dAcrescPc = 0
                AcrescimoTextBox.Text = "0"
            End If

            AcrescimoTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec(AcrescimoTextBox.Text, 2, True)

        Catch ex As Exception
            ' On a conversion error, the percent and the box are reset together, so they never
            ' disagree.
            oValores.dAcrescPc = 0
            AcrescimoTextBox.Text = "0"
            MessageBox.Show(ex.Message, "Erro VerificaAcrescimo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Undoes the title on the current grid row. The user must have _bTotal, the row must be a
    ''' title ("T") and the user must confirm. First, the sales linked to the title are checked;
    ''' then a batch is built that restores those sales, handles related financial titles and
    ''' removes the title itself.
    ''' </summary>
    Private Function VoltaTitulo() As Boolean
        Dim sSQLVolta As String = String.Empty.ToCharArray
        Dim sERROS As String = String.Empty.ToCharArray
        Dim sTITULO As String = String.Empty.ToCharArray
        Dim sDTAVENCIMENTO As String = String.Empty.ToCharArray
        Dim sVendas As String = String.Empty.ToCharArray


        Dim sqlComm As New Conexao.GenericCommand
        Dim oSql As New GenericSql
        Dim oTab As New DataTable
        Dim odtst As New DataSet
        Dim iRow As Integer = -1

        Dim bVolta As Boolean = True

        Try

            VoltaTitulo = False
            bVolta = True

            If _bTotal Then

                iRow = vendaDataGridView.CurrentRow.Index

                If iRow >= 0 AndAlso vendaDataGridView.Rows(iRow).Cells("TIPO").Value = "T" Then
                    sqlComm.Connection = Conexao.GenericCommand.GenericConnection
                    sTITULO = vendaDataGridView.Rows(iRow).Cells("coluna1").Value
                    sDTAVENCIMENTO = oData.CToST(vendaDataGridView.Rows(iRow).Cells("coluna4").Value)
                    If MessageBox.Show("Desfaz o Título  " & sTITULO & " ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                        Return False
                    End If
                    ' Lists the sales tied to this title, looked up by client, title number and
                    ' due date.
                    sqlComm.CommandText = TorneRia.ComandoTxt.Titulo_Venda("B")
                    sqlComm.Parameters.Clear()
                    sqlComm.Parameters.AddWithValue("@codcliente", TorneRia.publica.oCliDataRow.Item("cod_cliente"))
                    sqlComm.Parameters.AddWithValue("@nrotitulo", sTITULO)
                    sqlComm.Parameters.AddWithValue("@DTAVENCIMENTO", sDTAVENCIMENTO)
                    If oSql.GenericReadSql(oTab, sqlComm, "Vendas", Nothing, True) AndAlso oTab.Rows.Count > 0 Then
                        For Each odr As DataRow In oTab.Rows
                            ' Here sERROS accumulates one check statement per sale from
                            ' ClassFuncao.VerificaVenda. All of them run together at once, and
                            ' each result set becomes a table in odtst.
                            sERROS += ClassFuncao.VerificaVenda(odr.Item("NRO_VENDA"), odr.Item("COD_LOJA"), oData.DToST(odr.Item("DTA_HRA_VENDA"), False))
                        Next
                        sqlComm.CommandText = sERROS
                        If oSql.GenericReadSql(odtst, sqlComm, "Vendas", Nothing, True) AndAlso odtst.Tables.Count > 0 Then
                            For iIndex As Integer = 0 To odtst.Tables.Count - 1
                                ' The first table whose first row carries a sale number blocks the
                                ' undo. That sale is recorded in sVendas for the message, and the
                                ' loop stops.
                                If Not odtst.Tables(iIndex).Rows(0).Item("NRO_VENDA").ToString = String.Empty Then
                                    sVendas += " VENDA: " & odtst.Tables.Item(iIndex).Rows(0).Item("NRO_VENDA").ToString() & " LOJA: " & odtst.Tables.Item(iIndex).Rows(0).Item("COD_LOJA").ToString() & " DATA: " & oData.SToC(odtst.Tables.Item(iIndex).Rows(0).Item("DTA_HRA_VENDA").ToString()) & vbNewLine
                                    bVolta = False
                                    Exit For
                                End If
                            Next
                        End If

                        ' sERROS is cleared and reused to collect the per-sale restore statements
                        ' (Volta_Titulo "A"), and only when no check blocked the undo.
                        sERROS = String.Empty
                        If bVolta Then
                            For Each odr As DataRow In oTab.Rows
                                sERROS += TorneRia.ComandoTxt.Volta_Titulo("A", odr.Item("COD_CLIENTE"), odr.Item("NRO_VENDA"), oData.DToST(odr.Item("DTA_HRA_VENDA"), False), odr.Item("COD_CONSUMIDOR").ToString(), odr.Item("COD_LOJA"), sTITULO, oData.DToST(odr.Item("DTA_GERACAO_TITULO"), False), sDTAVENCIMENTO)
                            Next
                        End If
                    End If

                    ' bVolta stays True also when the title has no linked sales. In that case the
                    ' batch holds only the related-title and title statements.
                    If bVolta Then
                        oTab = New DataTable
                        ' Lists the financial titles related to this client, store and title
                        ' number.
                        sqlComm.CommandText = TorneRia.ComandoTxt.Volta_Titulo("B", TorneRia.publica.oCliDataRow.Item("cod_cliente"), "", "", "", vendaDataGridView.Rows(iRow).Cells("COD_LOJA").Value, sTITULO, "", "")
                        If oSql.GenericReadSql(oTab, sqlComm, "Vendas", Nothing, True) AndAlso oTab.Rows.Count > 0 Then
                            For Each odr As DataRow In oTab.Rows
                                ' A related title with estado "S" and status "A" gets statement
                                ' "D", keyed by its due date. Every other related title gets "C",
                                ' keyed by its store and title date.
                                If odr.Item("COD_ESTADO_TITULO").ToString.ToUpper = "S" AndAlso odr.Item("STS_TITULO_FINANCEIRO").ToString = "A" Then
                                    sERROS += TorneRia.ComandoTxt.Volta_Titulo("D", odr.Item("COD_RELACIONADO"), "", "", "", "", odr.Item("NRO_TITULO_FINANCEIRO"), "", oData.DToST(odr.Item("DTA_VENCIMENTO"), False))
                                Else
                                    sERROS += TorneRia.ComandoTxt.Volta_Titulo("C", odr.Item("COD_RELACIONADO"), "", "", "", odr.Item("COD_LOJA"), odr.Item("NRO_TITULO_FINANCEIRO"), oData.DToST(odr.Item("DTA_TITULO_FINANCEIRO"), False), "")
                                End If
                            Next
                        End If
                        ' The statement for the title itself is appended last, after the
                        ' statements for its sales and related titles.
                        sERROS += TorneRia.ComandoTxt.Volta_Titulo("D", TorneRia.publica.oCliDataRow.Item("cod_cliente"), "", "", "", "", sTITULO, "", sDTAVENCIMENTO)

                        sqlComm.CommandText = sERROS
                        ' The whole batch runs in one non-query call. On success, the grid is
                        ' reloaded with the dependent's code when oDepDataRow is set, using the
                        ' dateDe–dateAte range. An occurrence is then logged with the title number
                        ' and the executed SQL.
                        If oSql.GenericExecSqlNonQuery(sqlComm, True, False, False, False) Then


                            If Not TorneRia.publica.oDepDataRow Is Nothing Then
                                PegaVendaTitulo(TorneRia.publica.oCliDataRow.Item("COD_CLIENTE"), TorneRia.publica.oDepDataRow.Item("COD_CONSUMIDOR").ToString(), TorneRia.publica.dateDe, TorneRia.publica.dateAte)
                            Else
                                PegaVendaTitulo(TorneRia.publica.oCliDataRow.Item("COD_CLIENTE"), "", TorneRia.publica.dateDe, TorneRia.publica.dateAte)
                            End If
                            Me.Refresh()
                            vendaDataGridView.Refresh()
                            Conexao.Util.Registra_Ocor("Voltou o Titulo " & sTITULO & vbNewLine & sERROS, oData.DToS(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO")), Auxiliares.Publicas.drEmpresa("COD_LOJA"), "A", "", Almevik.ProPublicas.sUser, Nothing)
                        Else
                            MessageBox.Show("Não Foi Possível Voltar Titulo !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                    ElseIf sVendas <> String.Empty Then
                        MessageBox.Show(Me, "Não Foi Possível Estornar Titulo! Venda Não Encontrada: " & vbNewLine & sVendas, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        MessageBox.Show(Me, "Não Foi Possível Voltar Titulo !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                End If
            Else
                MessageBox.Show(Me, "Usuário Não Autorizado!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch exSql As SqlException
            MessageBox.Show("Menssagem: " & exSql.Message & vbNewLine &
                        "Número Da Linha: " & exSql.LineNumber & vbNewLine &
                        "Código Erro: " & exSql.ErrorCode & vbNewLine &
                        "Número: " & exSql.Number & vbNewLine &
                        "Status: " & exSql.State & vbNewLine, "Erro VoltaTitulo",
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro VoltaTitulo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Resets shared state according to cTipo: "C" zeroes the amounts in oValores, "T" clears
    ''' TorneRia.Publicas.oTitulo, "V" clears TorneRia.publica.oVenda, and "A" does all three. Any
    ''' other character changes nothing.
    ''' </summary>
    Private Sub IniStruct(ByVal cTipo As Char)
        Select Case cTipo
            Case "C"
                oValores.dCompra = 0
                oValores.dSaldo = 0
                oValores.dAcresc = 0
                oValores.dDesc = 0
                oValores.dAcrescPc = 0
                oValores.dDescPc = 0
                oValores.dPagamento = 0


            Case "T"
                With TorneRia.Publicas.oTitulo
                    .codCliente = Nothing
                    .codEstTit = Nothing
                    .dtaGeracao = Nothing
                    .dtaPgt = Nothing
                    .flagAtualizado = Nothing
                    .nroTitulo = Nothing
                    .observacao = Nothing
                    .ValorAcrescimo = Nothing
                    .ValorDesconto = Nothing
                    .valorEncargo = Nothing
                    .valorPgt = Nothing
                    .valorTotal = Nothing
                End With

            Case "V"
                With TorneRia.publica.oVenda
                    .codCliente = Nothing
                    .codConsumidor = Nothing
                    .codLoja = Nothing
                    .dtaHraVenda = Nothing
                    .nroVenda = Nothing
                End With

            Case "A"
                With oValores
                    .dCompra = 0
                    .dSaldo = 0
                    .dAcresc = 0
                    .dDesc = 0
                    .dAcrescPc = 0
                    .dDescPc = 0
                    .dPagamento = 0
                End With
                ' Unlike "T", this branch also clears CodConsumidor and ValorJuros of the title.
                With TorneRia.Publicas.oTitulo
                    .codCliente = Nothing
                    .CodConsumidor = Nothing
                    .codEstTit = Nothing
                    .dtaGeracao = Nothing
                    .dtaPgt = Nothing
                    .flagAtualizado = Nothing
                    .nroTitulo = Nothing
                    .observacao = Nothing
                    .ValorAcrescimo = Nothing
                    .ValorDesconto = Nothing
                    .valorEncargo = Nothing
                    .valorPgt = Nothing
                    .valorTotal = Nothing
                    .ValorJuros = Nothing
                End With
                With TorneRia.publica.oVenda
                    .codCliente = Nothing
                    .codConsumidor = Nothing
                    .codLoja = Nothing
                    .dtaHraVenda = Nothing
                    .nroVenda = Nothing
                End With
        End Select
    End Sub

    ''' <summary>
    ''' Enter accepts the surcharge, recomputes the totals and moves to the next control.
    ''' SuppressKeyPress keeps the Enter from reaching KeyPress.
    ''' </summary>
    Private Sub AcrescimoTextBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles AcrescimoTextBox.KeyDown
        Select Case e.KeyValue
            Case Keys.Enter
                Try
                    VerificaAcrescimo()
                    AtualizaValores(False)
                    Auxiliares.Publicas.objAUX.EnterTAB(e)
                    e.SuppressKeyPress = True
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
        End Select
    End Sub

    Private Sub AcrescimoTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles AcrescimoTextBox.KeyPress
        ' Only digit keys pass through Valor, limited to 9 and 2. Separators, Backspace and other
        ' keys keep the text box's default handling. The caret is moved to the end so typing
        ' continues there.
        If Char.IsDigit(e.KeyChar) Then
            Valor(e, AcrescimoTextBox.Text, 9, 2)
            AcrescimoTextBox.SelectionStart = AcrescimoTextBox.Text.Length
            ' dAcrescPc is updated on every digit, so it follows the box before Enter is pressed.
            oValores.dAcrescPc = AcrescimoTextBox.Text
        End If
    End Sub

    ''' <summary>
    ''' A discount above zero needs AutorizarDesconto for the current user, the typed value and the
    ''' company's store. If it is refused, the box is restored to the last accepted percent, and
    ''' focus stays in the box. For example, with 5 accepted and 15 refused, the box goes back to 5
    ''' formatted to two decimals.
    ''' </summary>
    Private Sub DescontoTextBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles DescontoTextBox.KeyDown
        Dim sset As Boolean
        Select Case e.KeyValue
            Case Keys.Enter
                sset = False
                Try
                    If Auxiliares.Publicas.objAUX.IXROVELStrToFloat(DescontoTextBox.Text) > 0 Then
                        If TorneRia.Publicas.AutorizarDesconto(Almevik.ProPublicas.sUser, Me.DescontoTextBox.Text, Auxiliares.Publicas.drEmpresa.Item("COD_LOJA")) Then
                            oValores.dDescPc = Auxiliares.Publicas.objAUX.IXROVELStrToFloat(DescontoTextBox.Text)
                            sset = True
                        Else
                            DescontoTextBox.Text = oValores.dDescPc.ToString
                            DescontoTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec(DescontoTextBox.Text, 2, True)
                        End If
                    Else
                        ' A zero or negative discount needs no authorization and resets the
                        ' percent and the box to 0.
                        oValores.dDescPc = 0
                        DescontoTextBox.Text = "0"
                        sset = True
                    End If
                    ' Totals are recomputed and focus moves on only when the percent was accepted
                    ' or reset.
                    If sset Then
                        AtualizaValores(False)
                        DescontoTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec(DescontoTextBox.Text, 2, True)
                        Auxiliares.Publicas.objAUX.EnterTAB(e)
                        e.SuppressKeyPress = True
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
        End Select
    End Sub

    Private Sub DescontoTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles DescontoTextBox.KeyPress
        ' Unlike the surcharge box, every key here goes through Valor, limited to 9 and 2.
        Valor(e, DescontoTextBox.Text, 9, 2)
        DescontoTextBox.SelectionStart = DescontoTextBox.Text.Length
    End Sub

    ''' <summary>
    ''' Form-level shortcuts: each button gets focus before its click handler runs, as a mouse click
    ''' would give it. F1–F4 and F8 are matched but do nothing.
    ''' </summary>
    Private Sub FormQui001_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Try
            Select Case e.KeyData
                Case Keys.F5
                    F5Button.Focus()
                    ' After F5 and F6, the value boxes are refilled, because those handlers may
                    ' change the amounts shown. F7, F9 and F12 only run their handler.
                    F5Button_Click(F5Button, New EventArgs)
                    PreencheValoresTextBox()
                Case Keys.F6
                    F6Button.Focus()
                    F6Button_Click(F6Button, New EventArgs)
                    PreencheValoresTextBox()
                Case Keys.F7
                    F7Button.Focus()
                    F7Button_Click(F7Button, New EventArgs)
                Case Keys.F9
                    F9Button.Focus()
                    F9Button_Click(F9Button, New EventArgs)
                Case Keys.F12
                    f12Button.Focus()
                    f12Button_Click(f12Button, New EventArgs)
                Case Keys.F1
                Case Keys.F2
                Case Keys.F3
                Case Keys.F4
                Case Keys.F8
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormQui001_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub PagamentoTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles PagamentoTextBox.KeyPress
        ' Payment text goes through Valor with limits 9 and 2, and the caret is kept at the end.
        Valor(e, PagamentoTextBox.Text, 9, 2)
        PagamentoTextBox.SelectionStart = PagamentoTextBox.Text.Length
    End Sub

    Private Sub PagamentoTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles PagamentoTextBox.KeyDown
        Try
            ' Enter recomputes the totals with True and moves focus to f12Button. The key is not
            ' suppressed here.
            If e.KeyValue = Keys.Enter Then
                AtualizaValores(True)
                f12Button.Focus()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PagamentoTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
