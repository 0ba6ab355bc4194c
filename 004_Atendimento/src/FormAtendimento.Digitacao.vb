' Filters keystrokes for the attendance form's entry fields and product grid, and guards edits to
' items entered by another seller. The numeric text boxes pass each key to FormatVal.Valor with a
' number of decimal places. The form-level KeyPress handler acts when the grid is enabled, has
' rows and _bF6 is set. A digit or control key on a row entered by another seller then needs a Yes
' answer and a login through FormLogSql. The authorization is logged, and _bAltProdVen is set so
' later keys skip the prompt. The grid's KeyDown handler moves between columns 14 and 20 and
' recalculates the order when leaving column 20.
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares
Imports Almevik
Imports Almevik.ClassEstrutura
Imports PBM.ClassPBM
Partial Public Class FormAtendimento
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Both discount percentage boxes share this handler and allow 2 decimal places. The check of
    ''' each key is left to FormatVal.Valor.
    ''' </summary>
    Private Sub PerDescTextBox_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles PerDescTextBox.KeyPress, PerDescTotTextBox.KeyPress
        Try
            Dim oTxtBox = DirectCast(sender, TextBox)
            FormatVal.Valor(e, oTxtBox, False, 2)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PerDescTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub FormAtend_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try

            ' While the grid is neither enabled nor focused, an apostrophe typed anywhere on the
            ' form is discarded.
            If Not ProdutoDataGridView.Enabled AndAlso Not ProdutoDataGridView.Focused Then
                If e.KeyChar = "'" Then
                    e.Handled = True
                    Exit Sub
                End If
            ElseIf ProdutoDataGridView.Enabled Then
                If ProdutoDataGridView.RowCount > 0 AndAlso _bF6 Then
                    If Char.IsNumber(e.KeyChar) OrElse Char.IsControl(e.KeyChar) Then
                        ' Rows whose column 7 holds "T" skip the seller check. So do rows whose
                        ' column 31 matches the current seller, and every row once _bAltProdVen is
                        ' True.
                        If ProdutoDataGridView.CurrentRow.Cells(7).Value <> "T" Then
                            'Verifica se é do mesmo vendedor
                            If _drVendedor("COD_USUARIO_SISTEMA").ToString <> ProdutoDataGridView.CurrentRow.Cells(31).Value AndAlso Not _bAltProdVen Then

                                Dim dr As DataRow()
                                Dim bUser As Boolean
                                ' The user table is loaded from the database only the first time
                                ' it is needed and reused on later keys.
                                If _dtUsuario.Rows.Count = 0 Then
                                    _oComandoLocal.CommandText = ComandoClass.SelectUsuarios()
                                    _oAdo.GenericReadSql(_dtUsuario, _oComandoLocal, "USUARIO", Nothing, True)
                                End If
                                If _dtUsuario.Rows.Count > 0 Then
                                    ' The row's seller code from column 31 is looked up. If the
                                    ' table is still empty, dr stays Nothing, which the next check
                                    ' treats the same as no match.
                                    dr = _dtUsuario.Select("COD_USUARIO_SISTEMA = '" & ProdutoDataGridView.CurrentRow.Cells(31).Value & "'")
                                End If

                                ' Without a matching user the prompt cannot name the seller. In
                                ' both prompts the default button is No, so pressing Enter
                                ' declines.
                                If dr Is Nothing OrElse dr.Count = 0 Then
                                    bUser = (MessageBox.Show(Me, "Produto Inserido Por Outro Vendedor! Autoriza?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = DialogResult.Yes)
                                Else
                                    bUser = (MessageBox.Show(Me, "Produto Inserido Por Outro Vendedor!" & vbCrLf & dr(0).Item("COD_USUARIO_SISTEMA").ToString & "-" & _
                                                             dr(0).Item("DSC_USUARIO_SISTEMA").ToString & "! Autoriza?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = DialogResult.Yes)

                                End If
                                ' On Yes, a login dialog runs on the local connection, with
                                ' password checking off, to obtain an authorizing user.
                                If bUser Then
                                    _oLogin = New FormLogSql
                                    With _oLogin
                                        ._iModulo = ModuloVal.ModMovimentação
                                        ._bCaixa = False
                                        ._oConexao = _oComandoLocal.Connection
                                        ._sCodLoja = sCodLoja
                                        ._bVerSenha = False
                                        .ShowDialog(Me)
                                    End With
                                    ' When _bF9 is set after the dialog, the key is discarded
                                    ' without any message.
                                    If Not _oLogin._bF9 Then
                                        ' Access is granted by the access flag, the total flag, or
                                        ' the master flag together with a user row. The log
                                        ' records the authorizer's code, the order number and
                                        ' date, the product from column 2 and the quantity from
                                        ' column 14.
                                        If _oLogin._bAcesso OrElse _oLogin._bTotal OrElse (_oLogin._bMaster AndAlso _oLogin._drUsuario IsNot Nothing) Then
                                            Util.Registra_Ocor("Usuário " & sUser & " Autorizou alterar qtd de produto de outro usuario " & _
                                                       ProdutoDataGridView.CurrentRow.Cells(31).Value & " Orcamento: " & _strOrcamento.sNRO_ORCAMENTO & " Data: " & _
                                                       _strOrcamento.sDTA_ORCAMENTO & " Produto: " & ProdutoDataGridView.CurrentRow.Cells(2).Value & " qtd: " & _
                                                       ProdutoDataGridView.CurrentRow.Cells(14).Value & "!", _oData.DToS(Publicas.drEmpresa("DTA_FATURAMENTO")), sCodLoja, "Y", _
                                                       _strOrcamento.sNRO_ORCAMENTO, _oLogin._drUsuario("COD_USUARIO_SISTEMA"), _oComandoLocal.Connection)
                                            ' Once True, this flag lets later keys on any row pass
                                            ' without asking again, for as long as it stays set.
                                            _bAltProdVen = True
                                            bUser = True
                                        Else
                                            MessageBox.Show(Me, "Usuário Não Autorizado", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            e.Handled = True
                                            Exit Sub
                                        End If
                                    Else
                                        e.Handled = True
                                    End If
                                Else
                                    ' Declining the prompt discards the key, so the other seller's
                                    ' quantity is not edited.
                                    e.Handled = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormAtend_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Tab, Enter, Left and Right (key values 9, 13, 37 and 39) jump between columns 14 and 20 of
    ''' the current row. Setting e.Handled stops the grid's own navigation. For example, Enter in
    ''' column 14 goes to column 20, and Enter there returns to column 14 and recalculates.
    ''' </summary>
    Private Sub ProdutoDataGridView_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles ProdutoDataGridView.KeyDown
        Dim iCol As Integer = 0
        Dim iCol20 As Integer = 0
        Try
            If ProdutoDataGridView.Rows.Count > 0 Then
                ' Despite its name, iCol holds the current row index, while iCol20 holds the
                ' column index.
                iCol = ProdutoDataGridView.CurrentCell.RowIndex
                iCol20 = ProdutoDataGridView.CurrentCell.ColumnIndex
                If iCol20 = 14 Then
                    If e.KeyValue = 9 OrElse e.KeyValue = 13 OrElse e.KeyValue = 37 OrElse e.KeyValue = 39 Then
                        ProdutoDataGridView.CurrentCell = ProdutoDataGridView.Rows(iCol).Cells(20)
                        e.Handled = True
                    End If
                ElseIf iCol20 = 20 Then
                    If e.KeyValue = 9 OrElse e.KeyValue = 13 OrElse e.KeyValue = 37 OrElse e.KeyValue = 39 Then
                        ProdutoDataGridView.CurrentCell = ProdutoDataGridView.Rows(iCol).Cells(14)
                        ' After column 20 is edited, the order totals are recalculated for row
                        ' iCol before the next key is handled.
                        AtualizaOrcamento(ProdutoDataGridView, _strOrcamento, _strItensOrc, _strItensRec, _oComandoLocal, _strPbmAut, _strOrcPbm, iCol, _sComanda, "", True)
                        e.Handled = True
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Grid cells accept only digits and control keys, so letters and decimal separators are
    ''' dropped.
    ''' </summary>
    Private Sub ProdutoDataGridView_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ProdutoDataGridView.KeyPress
        Try
            If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoDataGridView", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' With the _sBarra setting "G" (any case), only digits and control keys may be typed. Any
    ''' other character shows a warning and is discarded, which blocks product search by
    ''' description.
    ''' </summary>
    Private Sub ProdutoTextBox_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ProdutoTextBox.KeyPress
        Try
            If _sBarra <> String.Empty AndAlso _sBarra.ToUpper = "G" Then
                If Not Char.IsNumber(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then
                    MessageBox.Show(Me, "Configuração Não Permite Pesquisa por Descrição !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Handled = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The quantity box allows up to iCasasQtd decimal places.
    ''' </summary>
    Private Sub QtdTextBox_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles QtdTextBox.KeyPress
        Try
            Dim oTxtBox = DirectCast(sender, TextBox)
            FormatVal.Valor(e, oTxtBox, False, iCasasQtd)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro QtdTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The value box allows up to iCasasVlr decimal places.
    ''' </summary>
    Private Sub ValorTextBox_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ValorTextBox.KeyPress
        Try
            Dim oTxtBox = DirectCast(sender, TextBox)
            FormatVal.Valor(e, oTxtBox, False, iCasasVlr)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ValorTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Class
