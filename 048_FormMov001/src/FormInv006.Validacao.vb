' Validation handlers for a stock-movement screen, driven by the occurrence row held in _drOcor.
' Its FLAG_OPERACAO and TIP_OCORRENCIA_ESTOQUE values, along with the permission flags in
' _strPermis and the store row _drLoja, decide where focus may go next and which grid column holds
' the editable quantity. Most focus checks are skipped while F9Button holds the focus. When a
' check fails, focus goes back through BeginInvoke, so the move happens only after the current
' focus change ends. The grid handlers reformat the edited quantity with
' Auxiliares.FormatVal.Valor, cap it against a reference column, recompute a value column and then
' call VerificaOperacao.
Imports Almevik
Imports Auxiliares.Publicas

Partial Public Class FormInv006
    Inherits System.Windows.Forms.Form

    Private Sub QtdeTextBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles QtdeTextBox.KeyPress
        Try
            ' The key event is passed with False, so the helper acts on each keystroke as it is
            ' typed, using ProPublicas.iCasasQtd decimals. The Validated handler Valida later
            ' reformats the whole text with True.
            Auxiliares.FormatVal.Valor(e, QtdeTextBox, False, ProPublicas.iCasasQtd)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro QtdeTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' Mono raises Validated before the control taking the focus holds it (F9Button, clicked or through its key): the check
    ' runs once that move is over, while the screen is still shown, as it does on Windows.
    Private Sub CodigoTextBox_Deixado(ByVal sender As Object, ByVal e As System.EventArgs) Handles CodigoTextBox.Validated
        ' The Visible test drops the queued check if the form was hidden or closed between the
        ' Validated event and the moment the queued call runs.
        BeginInvoke(New MethodInvoker(Sub() If Visible Then CodigoTextBox_Validated(sender, e)))
    End Sub

    ''' <summary>
    ''' This method has no Handles clause, so it is reached only through the deferred call above. It
    ''' enforces a single rule: when the occurrence flag is "T" and no store row is set in _drLoja,
    ''' the user is warned and sent back to the code box.
    ''' </summary>
    Private Sub CodigoTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If F9Button.Focused = False Then
                If Not _drOcor Is Nothing Then
                    If _drOcor.Item("FLAG_OPERACAO").ToString = "T" Then
                        If _drLoja Is Nothing Then
                            MessageBox.Show(Me, "Por favor Selecione Uma Loja.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Both branches queue the return of focus. The non-empty branch also
                            ' highlights the text, so the next keystroke replaces the rejected
                            ' code instead of adding to it.
                            If CodigoTextBox.Text.Trim = String.Empty Then
                                BeginInvoke(New MethodInvoker(AddressOf CodigoTextBox.Select))
                            Else
                                BeginInvoke(New MethodInvoker(AddressOf CodigoTextBox.Select))
                                CodigoTextBox.SelectAll()
                            End If
                            Exit Sub
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CodigoTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' This handler runs in two stages. First it insists that an occurrence is chosen, unless the
    ''' user is on F9Button. Then, for a non-blank history, it decides the next field from the
    ''' occurrence flag.
    ''' </summary>
    Private Sub HistoricoTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles HistoricoTextBox.Validated
        Try
            If F9Button.Focused = False AndAlso OcorrenciaComboBox.Text = String.Empty Then
                MessageBox.Show(Me, "Por Favor Selecione Uma Ocorrência.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Focus is moved back through the message queue so that it happens after the focus
                ' change that raised this event has finished.
                BeginInvoke(New MethodInvoker(AddressOf OcorrenciaComboBox.Select))
                Exit Sub
            End If

            ' A blank or all-space history ends the handler here, so no field is enabled and the
            ' screen is not initialised.
            If Trim(HistoricoTextBox.Text) = String.Empty Then
                Exit Sub
            End If

            If Not _drOcor Is Nothing Then
                ' Only the flags "T", "D", "C" and "I" can lead to the code box. Any other flag,
                ' or no occurrence row at all, goes straight to the description path below.
                If _drOcor.Item("FLAG_OPERACAO").ToString = "T" OrElse _drOcor.Item("FLAG_OPERACAO").ToString = "D" OrElse _drOcor.Item("FLAG_OPERACAO").ToString = "C" OrElse _drOcor.Item("FLAG_OPERACAO").ToString = "I" Then

                    ' For "D", "C" and "I", the code box is enabled and focused only while it is
                    ' disabled. If it is already enabled, nothing happens and focus moves on
                    ' normally.
                    If Not CodigoTextBox.Enabled = True AndAlso _drOcor.Item("FLAG_OPERACAO").ToString <> "T" Then
                        CodigoTextBox.Enabled = True
                        CodigoTextBox.Select()
                    ElseIf _drOcor.Item("FLAG_OPERACAO").ToString = "T" Then
                        If _drLoja Is Nothing Then
                            CodigoTextBox.Enabled = True
                            CodigoTextBox.Select()
                        Else
                            _bPrimeiro = False
                            Habilita()
                            InicializaTela()
                            DescricaoTextBox.Select()
                        End If

                    End If
                Else
                    ' This sequence appears three times. It clears _bPrimeiro, calls Habilita and
                    ' InicializaTela in that order, and then puts the cursor on the description.
                    _bPrimeiro = False
                    Habilita()
                    InicializaTela()
                    DescricaoTextBox.Select()
                End If
            Else
                _bPrimeiro = False
                Habilita()
                InicializaTela()
                DescricaoTextBox.Select()
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The occurrence is checked against the user's permissions. A refusal returns focus to the
    ''' combo box so that another occurrence can be picked.
    ''' </summary>
    Private Sub OcorrenciaComboBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles OcorrenciaComboBox.Validated
        Try
            If F9Button.Focused = False Then

                ' VerificaOcorrencia is called first, so every test below reads the occurrence row
                ' it leaves in _drOcor.
                VerificaOcorrencia()

                If Not _drOcor Is Nothing Then
                    ' When the stock type is DBNull, all permission checks are skipped.
                    If Not _drOcor.Item("TIP_OCORRENCIA_ESTOQUE") Is DBNull.Value Then
                        ' Flag "T" needs only bTransferencia and ignores the stock type. Any other
                        ' flag is checked by stock type in the Select below.
                        If Not _drOcor.Item("FLAG_OPERACAO") Is DBNull.Value AndAlso _drOcor.Item("FLAG_OPERACAO") = "T" Then
                            If Not _strPermis.bTransferencia Then
                                MessageBox.Show(Me, "Usuário Não Tem Permissão Para Fazer Transferência.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                BeginInvoke(New MethodInvoker(AddressOf OcorrenciaComboBox.Select))
                                Exit Sub
                            End If
                        Else
                            ' "E" needs bEntrada and "S" needs bSaida. "A" is refused only when
                            ' bMovimentacao, bSaida and bEntrada are all false. Any other type
                            ' passes with no check.
                            Select Case _drOcor.Item("TIP_OCORRENCIA_ESTOQUE").ToString.ToUpper
                                Case "E"
                                    If Not _strPermis.bEntrada Then
                                        MessageBox.Show(Me, "Usuário Não Tem Permissão Para Fazer Entrada De Mercadoria.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        BeginInvoke(New MethodInvoker(AddressOf OcorrenciaComboBox.Select))
                                        Exit Sub
                                    End If
                                Case "S"
                                    If Not _strPermis.bSaida Then
                                        MessageBox.Show(Me, "Usuário Não Tem Permissão Para Fazer Saida De Mercadoria.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        BeginInvoke(New MethodInvoker(AddressOf OcorrenciaComboBox.Select))
                                        Exit Sub
                                    End If
                                Case "A"
                                    If Not _strPermis.bMovimentacao AndAlso Not _strPermis.bSaida AndAlso Not _strPermis.bEntrada Then
                                        MessageBox.Show(Me, "Usuário Não Tem Permissão Para Fazer Acerto De Mercadoria.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        BeginInvoke(New MethodInvoker(AddressOf OcorrenciaComboBox.Select))
                                        Exit Sub
                                    End If
                            End Select
                        End If
                    End If

                    ' When the combo text and the row description still differ after trimming, the
                    ' lookup runs again. For example, " X " and "X" count as equal, so
                    ' VerificaOcorrencia is not called a second time.
                    If Trim(OcorrenciaComboBox.Text) <> Trim(_drOcor("DSC_OCORRENCIA_ESTOQUE")) OrElse _drOcor Is Nothing Then
                        VerificaOcorrencia()
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro OcorrenciaComboBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Only the cell that CurrentCell points to is handled, not the indexes in e. The cell is
    ''' handled only if it is the editable quantity column for the current flag. Otherwise the
    ''' handler leaves without changes.
    ''' </summary>
    Private Sub ProdMovDataGridView_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ProdMovDataGridView.CellLeave
        Dim iColumnIndex As Integer
        Dim iRowIndex As Integer
        Dim localTextBox As New TextBox

        Try
            If ProdMovDataGridView.RowCount > 0 Then

                If _drOcor Is Nothing Then
                    Exit Sub
                End If

                iRowIndex = ProdMovDataGridView.CurrentCell.RowIndex
                iColumnIndex = ProdMovDataGridView.CurrentCell.ColumnIndex
                ' _iPosicao is reset only after the grid has rows and an occurrence is set. The
                ' column test below does not change this.
                _iPosicao = 0

                ' The editable column is 3 for "D" and 2 for "N". For "T" it depends on the stock
                ' type: 4 for "E", 2 for "P" and 3 for the rest. Every other flag, including "C",
                ' expects column 21 here.
                Select Case _drOcor.Item("FLAG_OPERACAO").ToString
                    Case "D"
                        If CBool(iColumnIndex <> 3) Then
                            Exit Sub
                        End If
                    Case "N"
                        If CBool(iColumnIndex <> 2) Then
                            Exit Sub
                        End If
                    Case "T"
                        If _drOcor.Item("TIP_OCORRENCIA_ESTOQUE").ToUpper = "E" Then
                            If CBool(iColumnIndex <> 4) Then
                                Exit Sub
                            End If
                        ElseIf _drOcor.Item("TIP_OCORRENCIA_ESTOQUE").ToUpper = "P" Then
                            If CBool(iColumnIndex <> 2) Then
                                Exit Sub
                            End If
                        Else
                            If CBool(iColumnIndex <> 3) Then
                                Exit Sub
                            End If
                        End If

                    Case Else
                        If Not CBool(iColumnIndex = 21) Then
                            Exit Sub
                        End If
                End Select

                ' A throwaway TextBox carries the cell value, because FormatVal.Valor works on a
                ' text box. An empty cell becomes "0", so that Convert.ToDecimal receives a
                ' number.
                localTextBox.Text = CStr(ProdMovDataGridView.Rows(iRowIndex).Cells(iColumnIndex).Value)

                If localTextBox.Text = String.Empty Then
                    localTextBox.Text = "0"
                End If

                Auxiliares.FormatVal.Valor(Nothing, localTextBox, True, ProPublicas.iCasasQtd)

                ProdMovDataGridView.Rows(iRowIndex).Cells(iColumnIndex).Value = Convert.ToDecimal(localTextBox.Text)

                ' The quantity is capped against a reference column, and only when that reference
                ' is above zero: column 2 for "D", column 3 for "T"/"E" and column 2 for "T"/"S".
                ' For example, with a reference of 5, an entry of 7 is warned about and reset to a
                ' formatted zero, while 5 is kept.
                If _drOcor.Item("FLAG_OPERACAO").ToString = "D" Then
                    If ProdMovDataGridView.Rows(iRowIndex).Cells(2).Value > 0 Then
                        If ProdMovDataGridView.Rows(iRowIndex).Cells(2).Value < ProdMovDataGridView.Rows(iRowIndex).Cells(iColumnIndex).Value Then
                            MessageBox.Show(Me, "Quantidade Devolvida Maior Que a Recebida!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            localTextBox.Text = "0"
                            Auxiliares.FormatVal.Valor(Nothing, localTextBox, True, ProPublicas.iCasasQtd)

                            ProdMovDataGridView.Rows(iRowIndex).Cells(iColumnIndex).Value = Convert.ToDecimal(localTextBox.Text)
                        End If
                    End If
                ElseIf _drOcor.Item("FLAG_OPERACAO").ToString = "T" Then
                    If _drOcor.Item("TIP_OCORRENCIA_ESTOQUE").ToUpper = "E" Then
                        If ProdMovDataGridView.Rows(iRowIndex).Cells(3).Value > 0 Then
                            If ProdMovDataGridView.Rows(iRowIndex).Cells(3).Value < ProdMovDataGridView.Rows(iRowIndex).Cells(iColumnIndex).Value Then
                                MessageBox.Show(Me, "Quantidade de Entrada Maior Que a Atendida!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                localTextBox.Text = "0"
                                Auxiliares.FormatVal.Valor(Nothing, localTextBox, True, ProPublicas.iCasasQtd)
                                ProdMovDataGridView.Rows(iRowIndex).Cells(iColumnIndex).Value = Convert.ToDecimal(localTextBox.Text)
                            End If
                        End If
                    ElseIf _drOcor.Item("TIP_OCORRENCIA_ESTOQUE").ToUpper = "S" Then
                        If ProdMovDataGridView.Rows(iRowIndex).Cells(2).Value > 0 Then
                            If ProdMovDataGridView.Rows(iRowIndex).Cells(2).Value < ProdMovDataGridView.Rows(iRowIndex).Cells(iColumnIndex).Value Then
                                MessageBox.Show(Me, "Quantidade de Saida Maior Que a Pedida!!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                localTextBox.Text = "0"
                                Auxiliares.FormatVal.Valor(Nothing, localTextBox, True, ProPublicas.iCasasQtd)
                                ProdMovDataGridView.Rows(iRowIndex).Cells(iColumnIndex).Value = Convert.ToDecimal(localTextBox.Text)
                            End If
                        End If
                    End If


                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdMovDataGridView_CellLeave", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The editable column is chosen as in CellLeave, except that "C" uses column 2 here. The row
    ''' comes from CurrentRow, and an empty cell is not replaced with "0" before formatting.
    ''' </summary>
    Private Sub ProdMovDataGridView_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ProdMovDataGridView.CellValidated
        Dim iColumnIndex As Integer
        Dim iRowIndex As Integer
        Dim localTextBox As New TextBox
        Dim Quantidade As Decimal
        Dim ColVlrTotal As Integer
        Dim ColVlrUnit As Integer
        Dim ColVlr As Integer
        Try
            If ProdMovDataGridView.RowCount > 0 Then

                If _drOcor Is Nothing Then
                    Exit Sub
                End If

                ' A ColVlr of -1 means no value recompute. Only the Case Else branch sets the
                ' three value columns.
                ColVlr = -1

                iRowIndex = Me.ProdMovDataGridView.CurrentRow.Index
                iColumnIndex = ProdMovDataGridView.CurrentCell.ColumnIndex

                Select Case _drOcor.Item("FLAG_OPERACAO").ToString
                    Case "C"
                        If CBool(iColumnIndex <> 2) Then
                            Exit Sub
                        End If
                    Case "D"
                        If CBool(iColumnIndex <> 3) Then
                            Exit Sub
                        End If
                    Case "N"
                        If CBool(iColumnIndex <> 2) Then
                            Exit Sub
                        End If
                    Case "T"
                        If _drOcor.Item("TIP_OCORRENCIA_ESTOQUE").ToUpper = "E" Then
                            If CBool(iColumnIndex <> 4) Then
                                Exit Sub
                            End If
                        ElseIf _drOcor.Item("TIP_OCORRENCIA_ESTOQUE").ToUpper = "P" Then
                            If CBool(iColumnIndex <> 2) Then
                                Exit Sub
                            End If
                        Else
                            If CBool(iColumnIndex <> 3) Then
                                Exit Sub
                            End If
                        End If
                    Case Else
                        If Not CBool(iColumnIndex = 21) Then
                            Exit Sub
                        End If
                        ' In this branch the quantity column is 21, and the value is derived from
                        ' columns 7 and 8 into column 18.
                        ColVlr = 18
                        ColVlrTotal = 7
                        ColVlrUnit = 8
                End Select

                localTextBox.Text = CStr(ProdMovDataGridView.Rows(iRowIndex).Cells(iColumnIndex).Value)

                Auxiliares.FormatVal.Valor(Nothing, localTextBox, True, ProPublicas.iCasasQtd)

                ProdMovDataGridView.Rows(iRowIndex).Cells(iColumnIndex).Value = Convert.ToDecimal(localTextBox.Text)

                If ColVlr >= 0 Then
                    ' A unit figure is taken as column 7 divided by column 8, rounded to iCasasVlr
                    ' places. It is then multiplied by the new quantity and rounded again. For
                    ' example, 100 / 4 = 25, and with a quantity of 3 column 18 becomes 75.
                    Quantidade = CDec(ProdMovDataGridView.Rows(iRowIndex).Cells(ColVlrTotal).Value)
                    Quantidade = CDec(objAUX.FormatDec(CStr(Quantidade / ProdMovDataGridView.Rows(iRowIndex).Cells(ColVlrUnit).Value), ProPublicas.iCasasVlr, True))
                    ProdMovDataGridView.Rows(iRowIndex).Cells(ColVlr).Value = Convert.ToDecimal(objAUX.FormatDec(CStr(Quantidade * ProdMovDataGridView.Rows(iRowIndex).Cells(iColumnIndex).Value), ProPublicas.iCasasVlr, True))
                End If

                ' VerificaOperacao runs after every accepted edit of the editable column, whether
                ' or not a value was recomputed.
                VerificaOperacao()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdMovDataGridView_CellValidated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Only an empty box is filled. "0,000" is then reformatted to iCasasQtd places, so the shown
    ''' zero always matches the configured precision. Any existing text is left as it is.
    ''' </summary>
    Private Sub QtdeTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles QtdeTextBox.GotFocus
        Try
            If QtdeTextBox.Text.Trim = String.Empty Then
                QtdeTextBox.Text = "0,000"
                Auxiliares.FormatVal.Valor(Nothing, QtdeTextBox, True, ProPublicas.iCasasQtd)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' One handler serves six boxes, and the number of decimals is chosen from the sender's Name.
    ''' </summary>
    Private Sub Valida(ByVal sender As System.Object, e As EventArgs) Handles QtdeTextBox.Validated, AliquotaTextBox.Validated, DescontoTextBox.Validated, PrecoTextBox.Validated, DespesasTextBox.Validated, BaseSTTextBox.Validated
        Dim iCasas As Integer
        Try

            ' The Name is read through late binding. A box whose name matches no Case keeps iCasas
            ' at 0, so renaming one of these controls changes its formatting.
            Select Case sender.NAME
                Case "AliquotaTextBox"
                    iCasas = 2
                Case "DescontoTextBox"
                    iCasas = 2
                Case "DespesasTextBox", "BaseSTTextBox"
                    iCasas = ProPublicas.iCasasVlr
                Case "PrecoTextBox"
                    iCasas = ProPublicas.iCasasVlr
                Case "QtdeTextBox"
                    iCasas = ProPublicas.iCasasQtd
            End Select

            ' True asks the helper to reformat the complete text to iCasas places, unlike the
            ' per-keystroke call in QtdeTextBox_KeyPress.
            Auxiliares.FormatVal.Valor(Nothing, sender, True, iCasas)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Valida", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
