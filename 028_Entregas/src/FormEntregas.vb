' Lists the store's deliveries of a period, shows the payments of the selected one, and lets the
' user release, receive or reopen it. Load sets the shared command's connection and the period,
' and Shown runs the first Pesquisa. Pesquisa fills _dsEntregas, and Desenhar and MostraPagamentos
' read it. Every button and F-key goes through Botoes_Click, which disables the button while it
' runs and searches again after a successful Liberar, Receber or Estornar. All reads and writes
' share _oComando, so its Parameters are cleared before each new text.
Imports Almevik
Imports Almevik.ClassEstrutura
Imports Auxiliares
Imports Conexao

''' <summary>
''' Deliveries of the store's sales (TB_ENTREGAS) in a period: F5 lists them, F6 hands the selected
''' one to a deliverer (released), F7 closes it when the deliverer comes back (received), F8 reopens
''' a closed one (only with _bAutori), F3 shows its products. Opened from the menu and from the
''' checkout; at the checkout (_bCaixa) the release also takes each payment of the sale out of the
''' cashier's register as a "SANGRIA ENTREGA".
''' </summary>
Public Class FormEntregas

    ''' <summary>Set by the callers before ShowDialog.</summary>
    Public _bAutori As Boolean = False
    ''' <summary>
    ''' When True, Liberar adds Sangria's register commands to the same batch as the release, so
    ''' they are executed together. When False, no register movement is written.
    ''' </summary>
    Public _bCaixa As Boolean = False
    Public _bOnline As Boolean = False
    ''' <summary>
    ''' Shown in the label, written as the releasing user in Liberar and as the receiving user in
    ''' Receber, and used as the register and user of the withdrawals.
    ''' </summary>
    Public _sCodCaixa As String = String.Empty
    Public _sDscCaixa As String = String.Empty

    Private _oComando As New GenericCommand
    Private _oAdo As New ADOSeven.GenericSql
    Private _oData As New Auxiliares.Data
    ''' <summary>
    ''' Replaced by each Pesquisa. Table 0 feeds the grid, table 1 the payments and table 2 the
    ''' sales with controlled items, and the code checks Tables.Count before using 1 or 2.
    ''' </summary>
    Private _dsEntregas As New DataSet

    Private Sub FormEntregas_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Must be set before Shown's first Pesquisa, since every command runs on this
            ' connection and Produtos hands it to FormInfo.
            _oComando.Connection = GenericCommand.GenericConnection
            CaixaLabel.Text = _sCodCaixa & " - " & _sDscCaixa
            ' Both ends start on the company's billing date, so the first list covers that one
            ' day.
            InicioMaskedTextBox.Text = _oData.DToC(Publicas.drEmpresa("DTA_FATURAMENTO"))
            FinalMaskedTextBox.Text = InicioMaskedTextBox.Text
            ' Botoes_Click's Finally applies the same rule each time.
            F8Button.Enabled = _bAutori
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormEntregas_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormEntregas_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Try
            ' A failed first search is shown here and the form stays open.
            Pesquisa()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormEntregas_Shown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>Reads the deliveries, their payments and the sales with controlled items (ClassComando.Entregas).</summary>
    Private Sub Pesquisa()
        Try
            ' Checked before the command is built, so an invalid date never reaches
            ' ClassComando.Entregas.
            If Not _oData.ValidaData(InicioMaskedTextBox.Text) OrElse Not _oData.ValidaData(FinalMaskedTextBox.Text) Then
                MessageBox.Show(Me, "Data Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                InicioMaskedTextBox.Select()
                Exit Sub
            End If

            _oComando.Parameters.Clear()
            ' The ends cover whole days: with both fields on the same date the range runs from
            ' 00:00:00 to 23:59:59 of that date.
            _oComando.CommandText = ClassComando.Entregas(ProPublicas.sCodLoja,
                                                          _oData.CToS(InicioMaskedTextBox.Text) & " 00:00:00",
                                                          _oData.CToS(FinalMaskedTextBox.Text) & " 23:59:59",
                                                          If(AbertasCheckBox.Checked, "A", "T"))
            ' A new DataSet on each search, so tables from the last search never mix with these.
            _dsEntregas = New DataSet
            _oAdo.GenericReadSql(_dsEntregas, _oComando, "Entregas", Nothing, True)

            ' With no table read the grid is emptied instead of keeping the old rows.
            EntregasDataGridView.DataSource = If(_dsEntregas.Tables.Count > 0, _dsEntregas.Tables(0), Nothing)
            ' Desenhar needs the grid already bound, and MostraPagamentos reads its current row.
            Desenhar()
            MostraPagamentos()
        Catch ex As Exception
            ' Rethrown with the method's name; the caller shows the message.
            Throw New Exception("Erro Pesquisa" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>Shows the list's columns and marks in green the sales that hold controlled items.</summary>
    Private Sub Desenhar()
        ' Pairs of column name and header; a pair's index becomes its display order.
        Dim aColunas(,) As String = {{"NRO_VENDA", "Venda"}, {"DTA_HRA_VENDA", "Data"}, {"NOME_FANTASIA", "Cliente"},
                                     {"DSC_ENDERECO", "Endereço"}, {"NRO_FONE_ENTREGA", "Telefone"}, {"VLR_VENDA", "Valor"},
                                     {"VLR_TROCO", "Troco"}, {"DSC_ENTREGADOR", "Entregador"}, {"DTA_LIBERADO", "Liberado"},
                                     {"DTA_RECEBIDO", "Recebido"}}
        Try
            ' All columns are hidden first, so only the listed ones show; a listed column missing
            ' from the result is skipped.
            For Each oColuna As DataGridViewColumn In EntregasDataGridView.Columns
                oColuna.Visible = False
            Next
            For i As Integer = 0 To aColunas.GetUpperBound(0)
                If EntregasDataGridView.Columns.Contains(aColunas(i, 0)) Then
                    With EntregasDataGridView.Columns(aColunas(i, 0))
                        .Visible = True
                        .HeaderText = aColunas(i, 1)
                        .DisplayIndex = i
                    End With
                End If
            Next

            If _dsEntregas.Tables.Count > 2 Then
                For Each oLinha As DataGridViewRow In EntregasDataGridView.Rows
                    Dim dr As DataRowView = CType(oLinha.DataBoundItem, DataRowView)
                    For Each drControle As DataRow In _dsEntregas.Tables(2).Rows
                        ' Sale number and the DTA_MOVIMENTACAO2 and DTA_HRA_VENDA2 texts must both
                        ' match, so the query must format the two dates alike. Every grid row is
                        ' compared with every controlled row.
                        If drControle("NRO_MOVIMENTACAO").ToString = dr("NRO_VENDA").ToString AndAlso
                           drControle("DTA_MOVIMENTACAO2").ToString = dr("DTA_HRA_VENDA2").ToString Then
                            oLinha.DefaultCellStyle.BackColor = Color.LightGreen
                        End If
                    Next
                Next
            End If
        Catch ex As Exception
            Throw New Exception("Erro Desenhar" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>The payments of the selected delivery, from the list's second result.</summary>
    Private Sub MostraPagamentos()
        Dim dr As DataRow = Selecionada()
        Try
            ' Emptied when no delivery is selected or no payments table came back.
            If dr Is Nothing OrElse _dsEntregas.Tables.Count < 2 Then
                PagamentosDataGridView.DataSource = Nothing
            Else
                Dim dv As New DataView(_dsEntregas.Tables(1))
                ' The sale number has its quotes doubled for the filter. For sale 1234 the filter
                ' reads NRO_PAGAMENTO = '1234' AND DTA_PAGAMENTO = plus that sale's DTA_HRA_VENDA2
                ' text.
                dv.RowFilter = "NRO_PAGAMENTO = '" & dr("NRO_VENDA").ToString.Replace("'", "''") & "' AND DTA_PAGAMENTO = '" & dr("DTA_HRA_VENDA2").ToString & "'"
                PagamentosDataGridView.DataSource = dv
            End If
        Catch ex As Exception
            Throw New Exception("Erro MostraPagamentos" & vbNewLine & ex.Message)
        End Try
    End Sub

    Private Function Selecionada() As DataRow
        ' Nothing when the grid has no current row or that row has no bound item; every caller
        ' stops on Nothing.
        If EntregasDataGridView.CurrentRow Is Nothing OrElse EntregasDataGridView.CurrentRow.DataBoundItem Is Nothing Then Return Nothing
        Return CType(EntregasDataGridView.CurrentRow.DataBoundItem, DataRowView).Row
    End Function

    Private Function DataVenda(ByVal dr As DataRow) As String
        ' The sale's date-time as DToST gives it with the True flag; every command here uses this
        ' same text to name the sale.
        Return _oData.DToST(CDate(dr("DTA_HRA_VENDA")), True)
    End Function

    Private Function Texto(ByVal oValor As Object) As String
        ' DBNull becomes empty and a date goes through the same DToST format as DataVenda. Receber
        ' and Estornar use this to send the stored release fields back unchanged.
        If oValor Is DBNull.Value Then Return String.Empty
        If TypeOf oValor Is Date Then Return _oData.DToST(CDate(oValor), True)
        Return oValor.ToString
    End Function

    ''' <summary>Hands the selected delivery to the deliverer typed in; at the checkout, with the register's withdrawal.</summary>
    Private Function Liberar() As Boolean
        Dim dr As DataRow = Selecionada()
        Dim dtEntregador As New DataTable
        Dim sbComando As New Text.StringBuilder
        Try
            Liberar = False
            If dr Is Nothing Then Exit Function
            ' A released delivery is never released again.
            If dr("DTA_LIBERADO") IsNot DBNull.Value Then
                MessageBox.Show(Me, "Entrega Já Liberada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function
            End If

            _oComando.CommandText = ClassComando.Entregador()
            _oComando.Parameters.Clear()
            _oComando.Parameters.AddWithValue("@CODENTREGADOR", EntregadorTextBox.Text.Trim)
            ' Fails both when the read fails and when the typed code matches no deliverer.
            If Not _oAdo.GenericReadSql(dtEntregador, _oComando, "Entregador", Nothing, True) OrElse dtEntregador.Rows.Count = 0 Then
                MessageBox.Show(Me, "Entregador Não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EntregadorTextBox.Select()
                Exit Function
            End If
            ' Cleared before Sangria reuses the command for its payment read and before the final
            ' batch, neither of which uses @CODENTREGADOR.
            _oComando.Parameters.Clear()

            sbComando.AppendLine(ClassComando.AtualizaEntrega(dr("NRO_VENDA").ToString, DataVenda(dr), dr("COD_LOJA").ToString,
                                                              dtEntregador.Rows(0)("COD_USUARIO_SISTEMA").ToString, _sCodCaixa,
                                                              _oData.DToST(Date.Now), String.Empty, String.Empty))
            ' If a withdrawal cannot be built the function returns before executing, so neither
            ' the release nor any withdrawal is written.
            If _bCaixa AndAlso Not Sangria(dr, sbComando) Then Exit Function

            _oComando.CommandText = sbComando.ToString
            ' The release and every withdrawal go out as one command text in a single execution.
            Liberar = _oAdo.GenericExecSqlNonQuery(_oComando, True, True, True, True)
        Catch ex As Exception
            Throw New Exception("Erro Liberar" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Adds to sbComando, for each payment of the sale, its withdrawal from the cashier's register:
    ''' the movement (written once per sale and payment method) and the register's totals.
    ''' </summary>
    Private Function Sangria(ByVal dr As DataRow, ByVal sbComando As Text.StringBuilder) As Boolean
        Dim dtPagamento As New DataTable
        Dim sMovimento As String
        Try
            ' Replaces _oComando's text; Liberar sets the batch text again afterwards, so this
            ' read must happen before that.
            _oComando.CommandText = ClassComando.Pagamento(dr("NRO_VENDA").ToString, dr("COD_LOJA").ToString, DataVenda(dr))
            _oAdo.GenericReadSql(dtPagamento, _oComando, "Pagamento", Nothing, True)

            ' A sale with no payments adds no lines and still returns True.
            For Each drPagamento As DataRow In dtPagamento.Rows
                Dim dValor As Decimal = Convert.ToDecimal(drPagamento("VLR_PAGAMENTO"))
                Dim strCaixa As New TB_CAIXA
                With strCaixa
                    .sCOD_LOJA = dr("COD_LOJA").ToString
                    .sCOD_CAIXA = _sCodCaixa
                    .sCOD_MEIO_PAGAMENTO = drPagamento("COD_MEIO_PAGAMENTO").ToString
                    .sFLG_RELACIONADO = drPagamento("COD_WEB").ToString
                    .sCOD_RELACIONADO = String.Empty
                    .sDSC_MOVCAIXA = "SANGRIA ENTREGA"
                    .sDTA_HRA_MOVCAIXA = _oData.DToST(Date.Now)
                    .sDTA_HRA_VENDA = DataVenda(dr)
                    .sNRO_MOVCAIXA = dr("NRO_VENDA").ToString
                    .sTIPO_MOVCAIXA = "S"
                    .dVLR_MOVCAIXA = dValor
                End With
                sMovimento = ClassComando.InsertMovimentacaoCaixa(strCaixa)
                ' An empty statement aborts the whole release, including the withdrawals already
                ' appended.
                If sMovimento = String.Empty Then
                    MessageBox.Show(Me, "Não Foi Possível Gerar a Sangria da Venda " & dr("NRO_VENDA").ToString & " !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
                sbComando.AppendLine(sMovimento)

                Dim strDados As New TB_DADOS_CAIXA
                With strDados
                    .sCOD_LOJA = dr("COD_LOJA").ToString
                    .sCOD_USUARIO_SISTEMA = _sCodCaixa
                    .dVLR_SALDO = dValor
                    ' For a payment of 50.00 with COD_WEB "CA", dVLR_CARTAO_SAIDA and dVLR_SALDO
                    ' both become 50.00. CH and CT both count as cheque, and any code not listed
                    ' goes to dVLR_OUTROS_SAIDA.
                    Select Case drPagamento("COD_WEB").ToString
                        Case "DN" : .dVLR_DINHEIRO_SAIDA = dValor
                        Case "CH", "CT" : .dVLR_CHEQUE_SAIDA = dValor
                        Case "CA" : .dVLR_CARTAO_SAIDA = dValor
                        Case "CR" : .dVLR_CARTAOON_SAIDA = dValor
                        Case "CN" : .dVLR_CONVENIO_SAIDA = dValor
                        Case "RE" : .dVLR_CLIENTE_SAIDA = dValor
                        Case "CC" : .dVLR_CORRENTE_SAIDA = dValor
                        Case Else : .dVLR_OUTROS_SAIDA = dValor
                    End Select
                End With
                ' One totals update per payment, so two payments by the same method give two
                ' updates.
                sbComando.AppendLine(ClassComando.UpdateVlrCaixa(strDados, "S"))
            Next
            Return True
        Catch ex As Exception
            Throw New Exception("Erro Sangria" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>Closes the selected released delivery: received now by the cashier, and delivered on TB_ENTREGAS.</summary>
    Private Function Receber() As Boolean
        Dim dr As DataRow = Selecionada()
        Try
            Receber = False
            If dr Is Nothing Then Exit Function
            ' Only a released delivery that has not been received can be closed.
            If dr("DTA_LIBERADO") Is DBNull.Value Then
                MessageBox.Show(Me, "Entrega Não Liberada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function
            End If
            If dr("DTA_RECEBIDO") IsNot DBNull.Value Then
                MessageBox.Show(Me, "Entrega Já Recebida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function
            End If

            _oComando.Parameters.Clear()
            ' The deliverer and release are sent back as stored, with the cashier and now as the
            ' receipt. UpdateEntrega, joined by a line break, runs in the same execution.
            _oComando.CommandText = ClassComando.AtualizaEntrega(dr("NRO_VENDA").ToString, DataVenda(dr), dr("COD_LOJA").ToString,
                                                                 Texto(dr("COD_ENTREGADOR")), Texto(dr("COD_USUARIO_LIBERADO")), Texto(dr("DTA_LIBERADO")),
                                                                 _sCodCaixa, _oData.DToST(Date.Now)) & vbCrLf &
                                    ClassComando.UpdateEntrega(dr("NRO_ORCAMENTO").ToString, Texto(dr("DTA_ORCAMENTO")), dr("COD_LOJA").ToString, _oData.DToST(Date.Now))
            Receber = _oAdo.GenericExecSqlNonQuery(_oComando, True, True, True, True)
        Catch ex As Exception
            Throw New Exception("Erro Receber" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>Reopens the selected closed delivery, keeping its deliverer and release.</summary>
    Private Function Estornar() As Boolean
        Dim dr As DataRow = Selecionada()
        Try
            Estornar = False
            ' Checked here as well, so no reopening happens without _bAutori, however Estornar is
            ' reached.
            If dr Is Nothing OrElse Not _bAutori Then Exit Function
            If dr("DTA_RECEBIDO") Is DBNull.Value Then
                MessageBox.Show(Me, "Entrega Não Recebida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function
            End If
            ' No is the default button, so pressing Enter does not reopen the delivery.
            If MessageBox.Show(Me, "Confirma Estorno do Recebimento da Venda " & dr("NRO_VENDA").ToString & " ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then Exit Function

            _oComando.Parameters.Clear()
            ' Rewrites the delivery with the receipt fields empty while the deliverer and release
            ' are kept.
            _oComando.CommandText = ClassComando.AtualizaEntrega(dr("NRO_VENDA").ToString, DataVenda(dr), dr("COD_LOJA").ToString,
                                                                 Texto(dr("COD_ENTREGADOR")), Texto(dr("COD_USUARIO_LIBERADO")), Texto(dr("DTA_LIBERADO")),
                                                                 String.Empty, String.Empty)
            Estornar = _oAdo.GenericExecSqlNonQuery(_oComando, True, True, True, True)
        Catch ex As Exception
            Throw New Exception("Erro Estornar" & vbNewLine & ex.Message)
        End Try
    End Function

    Private Sub Produtos()
        Dim dr As DataRow = Selecionada()
        Dim oInfo As New FormInfo
        Try
            If dr Is Nothing Then Exit Sub
            oInfo._sNroVda = dr("NRO_VENDA").ToString
            oInfo._sDtaVda = DataVenda(dr)
            oInfo._sLoja = dr("COD_LOJA").ToString
            ' FormInfo reads through this same connection.
            oInfo._oConexao = _oComando.Connection
            oInfo.ShowDialog(Me)
        Catch ex As Exception
            Throw New Exception("Erro Produtos" & vbNewLine & ex.Message)
        End Try
    End Sub

    Private Sub Botoes_Click(sender As Object, e As EventArgs) Handles F3Button.Click, F5Button.Click, F6Button.Click, F7Button.Click, F8Button.Click, F9Button.Click
        Dim oBotao As Button = CType(sender, Button)
        Try
            ' Key presses are routed here with the button itself, so a button disabled by a
            ' running action, or F8 without _bAutori, ignores both clicks and keys.
            If Not oBotao.Enabled Then Exit Sub
            oBotao.Enabled = False
            Select Case oBotao.Name
                Case "F3Button" : Produtos()
                Case "F5Button" : Pesquisa()
                ' The list is refreshed only after a successful write.
                Case "F6Button" : If Liberar() Then Pesquisa()
                Case "F7Button" : If Receber() Then Pesquisa()
                Case "F8Button" : If Estornar() Then Pesquisa()
                Case "F9Button" : Close()
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro " & oBotao.Name & "_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Every button is re-enabled except F8, which follows _bAutori; with _bAutori False F8
            ' stays disabled after any click.
            oBotao.Enabled = oBotao IsNot F8Button OrElse _bAutori
        End Try
    End Sub

    Private Sub FormEntregas_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.F3 : Botoes_Click(F3Button, EventArgs.Empty)
                Case Keys.F5 : Botoes_Click(F5Button, EventArgs.Empty)
                Case Keys.F6 : Botoes_Click(F6Button, EventArgs.Empty)
                Case Keys.F7 : Botoes_Click(F7Button, EventArgs.Empty)
                Case Keys.F8 : Botoes_Click(F8Button, EventArgs.Empty)
                ' Escape closes the form like F9.
                Case Keys.F9, Keys.Escape : Botoes_Click(F9Button, EventArgs.Empty)
            End Select
        Catch ex As Exception
        End Try
    End Sub

    Private Sub EntregasDataGridView_SelectionChanged(sender As Object, e As EventArgs) Handles EntregasDataGridView.SelectionChanged
        Try
            ' The payments grid follows the selected delivery.
            MostraPagamentos()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro EntregasDataGridView_SelectionChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
