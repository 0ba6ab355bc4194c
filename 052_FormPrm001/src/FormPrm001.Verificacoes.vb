' Validates the promotion price cells of the current grid row, recomputes them, and writes the
' grid to the database. Valida reads the pricing mode from the radio buttons: final price,
' discount percentage or buy-X-pay-Y quantity. It keeps Desconto, Final and Final_visual in line
' with the venda price, and when _bDescCusto is set it also raises the price to at least Custo.
' VerDados turns the grid into SQL through Linhas or Produtos, executes it and calls DeleteTabela
' on failure unless _bAddTab is set. The other routines build the grid columns, require both
' promotion dates and search the grid for an existing code.
Imports System.IO
Imports System.Text

Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.Util
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Almevik
Imports Almevik.ProPublicas
Imports clseCommerce

Partial Public Class FormPrm001
  Inherits System.Windows.Forms.Form



  ''' <summary>
  ''' Works only on ProdutoDataGridView.CurrentRow, so it must run while the edited row is still
  ''' current. The mode blocks run first and the cost check last, so the cost floor can override any
  ''' result the mode blocks produced.
  ''' </summary>
  Private Sub Valida()
    Dim deDesconto As Decimal = 0D
    Dim deCusto As Decimal = 0D
    Dim oLogSql As New FormLogSql
    Dim iSel As Integer = -1
    '-----------------------------------------------------------------
    Try
      ' Final-price and discount modes both treat Final and Final_visual as a unit price, unlike
      ' quantity mode.
      If Not QtdRadionButton.Checked Then

        If PrecoFinalRadioButton.Checked Then
          With ProdutoDataGridView.CurrentRow
            ' Recomputation happens only when the selected cell is Final_visual, meaning the user
            ' typed a final price.
            If .Cells(Colunas.Final_visual).Selected Then
              ' A final price above venda is rejected unless VerificarEcommerce is true. On
              ' rejection the row falls back to full price with a zero discount.
              If ProdutoDataGridView.Rows(.Index).Cells(Colunas.Final_visual).Value > ProdutoDataGridView.Rows(.Index).Cells(Colunas.venda).Value AndAlso
                    Not VerificarEcommerce() Then
                MessageBox.Show(Me, "Valor Final Maior que Valor de Venda !", "Atenção", MessageBoxButtons.OK,
                                MessageBoxIcon.Exclamation)
                .Cells(Colunas.Final_visual).Value = Convert.ToDecimal(objAUX.FormatDec(.Cells(Colunas.venda).Value, iCasasVlr, True))
                .Cells(Colunas.Final).Value = Convert.ToDecimal(objAUX.FormatDec(.Cells(Colunas.venda).Value, iCasasVlr, True))
                .Cells(Colunas.Desconto).Value = Convert.ToDecimal(objAUX.FormatDec("0", iCasasVlr, True))
              Else
                deDesconto = 100 * ProdutoDataGridView.Rows(.Index).Cells(Colunas.Final_visual).Value / ProdutoDataGridView.Rows(.Index).Cells(Colunas.venda).Value

                deDesconto = 100 - deDesconto + 0.004

                .Cells(Colunas.Final_visual).Value = Convert.ToDecimal(objAUX.FormatDec(.Cells(Colunas.Final_visual).Value, iCasasVlr, True))
                .Cells(Colunas.Final).Value = Convert.ToDecimal(objAUX.FormatDec(.Cells(Colunas.Final).Value, iCasasVlr, True))
                .Cells(Colunas.Desconto).Value = Convert.ToDecimal(objAUX.FormatDec(deDesconto, iCasasVlr, True))
              End If
            End If
          End With
        End If

        If DescontoRadioButton.Checked Then
          With ProdutoDataGridView.CurrentRow
            ' Clamps the typed discount to the range 0 to 100, so the computed final price can
            ' never be negative or above venda.
            If Convert.ToDecimal(.Cells(Colunas.Desconto).Value) > 100 Then
              .Cells(Colunas.Desconto).Value = Convert.ToDecimal("100")
            ElseIf Convert.ToDecimal(.Cells("Desconto").Value) < 0 Then
              .Cells(Colunas.Desconto).Value = Convert.ToDecimal("0")
            End If
            If .Cells(Colunas.Desconto).Value <= 100 Then

              ' Final price is venda reduced by the percentage. With venda 50 and 10% the result
              ' is 50 - 5 = 45, and both Final and Final_visual receive it.
              deDesconto = ProdutoDataGridView.Rows(ProdutoDataGridView.CurrentRow.Index).Cells(Colunas.venda).Value -
                           (ProdutoDataGridView.Rows(ProdutoDataGridView.CurrentRow.Index).Cells(Colunas.venda).Value *
                            ProdutoDataGridView.Rows(ProdutoDataGridView.CurrentRow.Index).Cells(Colunas.Desconto).Value) / 100
              .Cells(Colunas.Desconto).Value = Convert.ToDecimal(objAUX.FormatDec(.Cells(Colunas.Desconto).Value, iCasasVlr, True))
              .Cells(Colunas.Final_visual).Value = Convert.ToDecimal(objAUX.FormatDec(deDesconto, iCasasVlr, True))
              .Cells(Colunas.Final).Value = Convert.ToDecimal(objAUX.FormatDec(deDesconto, iCasasVlr, True))
            End If
          End With
        End If
      End If


      If QtdRadionButton.Checked Then
        With ProdutoDataGridView.CurrentRow
          ' In quantity mode the action depends on the column index of the edited cell: 10, 11, or
          ' 8 and 9.
          iSel = ProdutoDataGridView.CurrentCell.ColumnIndex
          If iSel = 10 Then
            deDesconto = .Cells(iSel).Value
          End If

          ' Column 10 is acted on only when its value is positive. Final holds the discounted unit
          ' price and Final_visual holds that price times Compre. With venda 10, 20% and Compre 3
          ' this gives Final 8 and Final_visual 24.
          If iSel = 10 AndAlso deDesconto > 0 Then
            deDesconto = .Cells(Colunas.venda).Value - (.Cells(Colunas.venda).Value * .Cells(Colunas.Desconto).Value / 100)
            deCusto = deDesconto * .Cells(Colunas.Compre).Value
            .Cells(Colunas.Desconto).Value = Convert.ToDecimal(objAUX.FormatDec(.Cells(Colunas.Desconto).Value, iCasasVlr, True))
            .Cells(Colunas.Final).Value = Convert.ToDecimal(objAUX.FormatDec(deDesconto, iCasasVlr, True))
            .Cells(Colunas.Final_visual).Value = Convert.ToDecimal(objAUX.FormatDec(deCusto, iCasasVlr, True))

            ' A total above venda times Compre is refused. The row resets to Compre = Pague = 1, a
            ' zero discount and a total of venda times the old Pague.
            If .Cells(Colunas.Final_visual).Value > .Cells(Colunas.venda).Value * .Cells(Colunas.Compre).Value Then
              MessageBox.Show(Me, "Valor Final Maior que Valor de Venda !", "Atenção", MessageBoxButtons.OK,
                              MessageBoxIcon.Exclamation)
              .Cells(Colunas.Final_visual).Value = Convert.ToDecimal(objAUX.FormatDec(.Cells(Colunas.venda).Value * .Cells(Colunas.Pague).Value, iCasasVlr, True))
              .Cells(Colunas.Final).Value = Convert.ToDecimal(objAUX.FormatDec(.Cells(Colunas.venda).Value, iCasasVlr, True))
              .Cells(Colunas.Desconto).Value = Convert.ToDecimal(objAUX.FormatDec("0", iCasasVlr, True))
              .Cells(Colunas.Compre).Value = "1"
              .Cells(Colunas.Pague).Value = "1"
            End If

          ElseIf iSel = 11 Then
            ' Column 11 is acted on as an edited total. It goes through the same total ceiling as
            ' column 10, and otherwise the discount is derived back from the total.
            deDesconto = .Cells(iSel).Value

            If .Cells(Colunas.Final_visual).Value > .Cells(Colunas.venda).Value * .Cells(Colunas.Compre).Value Then
              MessageBox.Show(Me, "Valor Final Maior que Valor de Venda !", "Atenção", MessageBoxButtons.OK,
                              MessageBoxIcon.Exclamation)
              .Cells(Colunas.Final_visual).Value = Convert.ToDecimal(objAUX.FormatDec(.Cells(Colunas.venda).Value * .Cells(Colunas.Pague).Value, iCasasVlr, True))
              .Cells(Colunas.Final).Value = Convert.ToDecimal(objAUX.FormatDec(.Cells(Colunas.venda).Value, iCasasVlr, True))
              .Cells(Colunas.Desconto).Value = Convert.ToDecimal(objAUX.FormatDec("0", iCasasVlr, True))
              .Cells(Colunas.Compre).Value = "1"
              .Cells(Colunas.Pague).Value = "1"
            Else
              ' Unit price is the total divided by Compre. With venda 10, Compre 3 and total 24
              ' the unit is 8, so the discount is 100 - 80 + 0.004 = 20.004 and Final becomes 8.
              deDesconto = (100 * (.Cells(Colunas.Final_visual).Value / .Cells(Colunas.Compre).Value)) / ProdutoDataGridView.Rows(.Index).Cells(Colunas.venda).Value
              deDesconto = 100 - deDesconto + 0.004
              .Cells(Colunas.Final_visual).Value = Convert.ToDecimal(objAUX.FormatDec(.Cells(Colunas.Final_visual).Value, iCasasVlr, True))
              .Cells(Colunas.Final).Value = Convert.ToDecimal(objAUX.FormatDec(.Cells(Colunas.Final_visual).Value / .Cells(Colunas.Compre).Value, iCasasVlr, True))
              .Cells("Desconto").Value = Convert.ToDecimal(objAUX.FormatDec(deDesconto, iCasasVlr, True))
            End If
          ElseIf iSel = 9 OrElse iSel = 8 Then
            ' When Compre or Pague is edited and Pague exceeds Compre, the user is only informed
            ' and no cell changes. A Pague below 1 is also left without recalculation.
            If .Cells(Colunas.Pague).Value > .Cells(Colunas.Compre).Value Then
              MessageBox.Show(Me, "Valor Compre Menor que Valor Pague Verifique !", "Informação", MessageBoxButtons.OK,
                              MessageBoxIcon.Information)
            ElseIf .Cells(Colunas.Pague).Value >= 1 Then
              ' Discount is the share of units given free. With Compre 3 and Pague 2 it is (1 -
              ' 2/3) * 100 ≈ 33.33, and with venda 9 the unit price becomes 6 and the total 18.
              deDesconto =
                (1 - ProdutoDataGridView.Rows(ProdutoDataGridView.CurrentRow.Index).Cells("Pague").Value /
                 ProdutoDataGridView.Rows(ProdutoDataGridView.CurrentRow.Index).Cells("Compre").Value) * 100
              deCusto =
                ProdutoDataGridView.Rows(ProdutoDataGridView.CurrentRow.Index).Cells(Colunas.venda).Value -
                ProdutoDataGridView.Rows(ProdutoDataGridView.CurrentRow.Index).Cells(Colunas.venda).Value * (deDesconto / 100)
              .Cells(Colunas.Desconto).Value = Convert.ToDecimal(objAUX.FormatDec(deDesconto, iCasasVlr, True))
              .Cells(Colunas.Final).Value = Convert.ToDecimal(objAUX.FormatDec(deCusto, iCasasVlr, True))
              .Cells(Colunas.Final_visual).Value = Convert.ToDecimal(objAUX.FormatDec(deCusto * .Cells(Colunas.Compre).Value, iCasasVlr, True))
            End If
          End If
        End With
      End If

      ' Optional floor at cost. Custo is rounded to 2 places for the comparison, while the
      ' replacement values use iCasasVlr places.
      If _bDescCusto Then
        With ProdutoDataGridView.Rows(ProdutoDataGridView.CurrentRow.Index)
          If Not QtdRadionButton.Checked Then
            ' Outside quantity mode Final_visual is a unit price, so it is compared with Custo
            ' directly.
            If Convert.ToDecimal(.Cells(Colunas.Final_visual).Value) < Convert.ToDecimal(objAUX.FormatDec(.Cells(Colunas.Custo).Value, 2, True)) Then
              MessageBox.Show(Me,
                              "Valor Final R$ " & .Cells(Colunas.Final_visual).Value & " do Produto Menor que Valor de Custo R$ " &
                              objAUX.FormatDec(.Cells(Colunas.Custo).Value, 2, True) & "!", "Atenção", MessageBoxButtons.OK,
                              MessageBoxIcon.Exclamation)
              deDesconto = (100 * Convert.ToDecimal(objAUX.FormatDec(.Cells(Colunas.Custo).Value, 2, True))) /
                           ProdutoDataGridView.Rows(.Index).Cells(Colunas.venda).Value
              deDesconto = 100 - deDesconto + 0.004
              .Cells(Colunas.Final_visual).Value = Convert.ToDecimal(objAUX.FormatDec(.Cells(Colunas.Custo).Value, iCasasVlr, True))
              .Cells(Colunas.Final).Value = Convert.ToDecimal(objAUX.FormatDec(.Cells(Colunas.Custo).Value, iCasasVlr, True))
              .Cells(Colunas.Desconto).Value = Convert.ToDecimal(objAUX.FormatDec(deDesconto, iCasasVlr, True))
            End If
          Else
            ' In quantity mode Final_visual is a total, so it is divided by Compre to get the unit
            ' price before the comparison.
            If Convert.ToDecimal(.Cells(Colunas.Final_visual).Value / .Cells(Colunas.Compre).Value) < Convert.ToDecimal(objAUX.FormatDec(.Cells(Colunas.Custo).Value, 2, True)) Then
              MessageBox.Show(Me,
                              "Valor Final R$ " &
                              objAUX.FormatDec(.Cells(Colunas.Final_visual).Value / .Cells(Colunas.Compre).Value, 2, True) &
                              " do Produto Menor que Valor de Custo R$ " &
                              objAUX.FormatDec(.Cells(Colunas.Custo).Value, 2, True) & "!", "Atenção", MessageBoxButtons.OK,
                              MessageBoxIcon.Exclamation)
              deDesconto = (100 * Convert.ToDecimal(objAUX.FormatDec(.Cells(Colunas.Custo).Value, 2, True))) /
                           ProdutoDataGridView.Rows(.Index).Cells(Colunas.venda).Value
              deDesconto = 100 - deDesconto + 0.004
              ' When the cost floor applies in quantity mode, the total becomes Custo times Pague
              ' and Final becomes Custo.
              .Cells(Colunas.Final_visual).Value = Convert.ToDecimal(objAUX.FormatDec(Convert.ToDecimal(objAUX.FormatDec(.Cells(Colunas.Custo).Value, 2, False)) * .Cells(Colunas.Pague).Value,
                                                       iCasasVlr, True))
              .Cells(Colunas.Final).Value = Convert.ToDecimal(objAUX.FormatDec(Convert.ToDecimal(objAUX.FormatDec(.Cells(Colunas.Custo).Value, 2, False)), iCasasVlr, True))
              .Cells(Colunas.Desconto).Value = Convert.ToDecimal(objAUX.FormatDec(deDesconto, iCasasVlr, True))
            End If
          End If
        End With
      End If
    Catch ex As Exception
      ' Any failure, such as a non-numeric cell or a zero venda or Compre in a division, is only
      ' shown to the user. Cells already written before the failure keep their new values.
      MessageBox.Show(ex.Message, "Erro Valida", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
    End Try
  End Sub

  ''' <summary>
  ''' Returns True only when every execution of sbComando succeeds. The results of Linhas and
  ''' Produtos are overwritten by the result of the execution that follows them.
  ''' </summary>
  Private Function VerDados(ByRef sbComando As StringBuilder) As Boolean
    Dim sdelet As String = New String(String.Empty)
    Dim sExcluir As String = New String(String.Empty)

    Try
      VerDados = False
      ' Closes any previous alert before opening a new one, so only one progress window uses _oMsg
      ' at a time.
      Call FechaShowAndNull(_oMsg)
      _oMsg = New FrmShowAlert
      _oMsg.lblMSG.Text = "Verificando !"
      _oMsg.Show(Me)
      _oMsg.lblMSG.Text = "Aguarde..."
      _oMsg.lblMSG.Refresh()
      _oMsg.Refresh()
      ' In line mode Linhas builds the whole command and it is executed once. On failure the table
      ' is deleted unless _bAddTab is set.
      If LinhaRadioButton.Checked Then
        VerDados = Linhas(sbComando)
        _oComando.CommandText = (sbComando.ToString)
        VerDados = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
        If Not VerDados Then
          FechaShowAndNull(_oMsg)
          If Not _bAddTab Then
            DeleteTabela()
          End If
          Exit Function
        End If

      Else
        sExcluir = ""
        sdelet = "N"
        ' Reads the "Perguntar Excluir Produto" key of online.ini in the current directory, with
        ' "N" as the value passed in. After trimming and uppercasing, "E" maps to "E", "S" maps to
        ' an empty sExcluir, and anything else maps to "S".
        objINI.VarInis("Tabela Promocao", "Perguntar Excluir Produto", sdelet, Path.Combine(CurDir, "online.ini"), "RW")
        sdelet = Trim(sdelet).ToUpper
        If sdelet = "E" Then
          sExcluir = "E"
        ElseIf sdelet <> "S" Then
          sExcluir = "S"
        End If

        ' sdelet is emptied here and passed to Produtos for each row. If it is not empty after the
        ' loop, its text is logged as the deleted products.
        sdelet = ""
        For iLin As Integer = 0 To ProdutoDataGridView.RowCount - 1
          VerDados = Produtos(sbComando, iLin, sdelet, sExcluir)
          ' Flushes accumulated SQL at every row index that is a multiple of 50. Index 0 is
          ' skipped, so the first batch covers rows 0 to 50 (51 rows) and later batches cover 50
          ' rows each.
          If iLin > 0 Then
            If iLin Mod 50 = 0 Then
              If sbComando.ToString <> String.Empty Then
                _oComando.CommandText = (sbComando.ToString)
                _oMsg.lblMSG.Text = "Gravando Produtos " & iLin
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                VerDados = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                If Not VerDados Then
                  FechaShowAndNull(_oMsg)
                  If Not _bAddTab Then
                    DeleteTabela()
                  End If
                  Exit Function
                End If
                ' Clearing the builder after a successful batch keeps each command executed only
                ' once.
                sbComando.Clear()
              End If
            End If
          End If
        Next
        ' Sends whatever rows remain after the last multiple of 50. An empty builder is skipped.
        If sbComando.ToString <> String.Empty Then
          _oComando.CommandText = (sbComando.ToString)
          VerDados = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
          If Not VerDados Then
            FechaShowAndNull(_oMsg)
            If Not _bAddTab Then
              DeleteTabela()
            End If
            Exit Function
          End If
        End If
        ' Reaching this point means every batch succeeded, so _bAddTab is cleared and a later
        ' failure will delete the table.
        If _bAddTab Then
          _bAddTab = False
        End If

        ' The deleted-products record uses the company's DTA_FATURAMENTO date, the store code, the
        ' promotion number in Tabela1TextBox and the current user.
        If sdelet <> String.Empty Then
          Registra_Ocor("Os Produtos Deletado da Promoção " & Tabela1TextBox.Text & " São : " & sdelet,
                        objDATA.DToST(CDate(drEmpresa("DTA_FATURAMENTO")), False), sCodLoja, "M",
                        Tabela1TextBox.Text, Almevik.ProPublicas.sUser, Nothing)
        End If
      End If
    Catch ex As Exception
      ' Errors are rethrown with the routine name prefixed, so the caller must handle them. The
      ' Finally block still closes the alert.
      Throw New Exception("Erro VerDados" & vbNewLine & ex.Message)
    Finally
      Call FechaShowAndNull(_oMsg)
    End Try
  End Function

  ''' <summary>
  ''' Builds the grid columns only while the grid has none, so calling it again after setup does
  ''' nothing.
  ''' </summary>
  Private Sub VerificaCampo()
    Try
      If ProdutoDataGridView.ColumnCount = 0 Then
        If LinhaRadioButton.Checked Then
          DesenharLinha()
        Else
          If ProdutoDataGridView.RowCount <= 0 Then
            DesenharProduto()
          End If
          ' In product mode, final-price and index modes are disabled when Compra is checked.
          ' PercTextBox is usable only when index mode is both enabled and checked.
          PrecoFinalRadioButton.Enabled = Not CompraRadioButton.Checked
          IndiceRadioButton.Enabled = Not CompraRadioButton.Checked
          PercTextBox.Enabled = (IndiceRadioButton.Enabled AndAlso IndiceRadioButton.Checked)
        End If
        HabilitaLinha(LinhaRadioButton.Checked, True)
      End If

    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro VerificaCampo", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
  End Sub

  ''' <summary>
  ''' Returns True when both dates are filled. A missing date focuses and selects that field and
  ''' returns False.
  ''' </summary>
  Private Function VerificaCmpDt() As Boolean
    Try
      VerificaCmpDt = True
      ' "  /  /" is the text of the empty date mask, so this tests for a date the user never
      ' typed.
      If InicioMaskedTextBox.Text = "  /  /" Then
        MessageBox.Show(Me, "Verifique a Data Inicial da Promoção !", "Atenção", MessageBoxButtons.OK,
                        MessageBoxIcon.Information)
        InicioMaskedTextBox.Select()
        InicioMaskedTextBox.SelectAll()
        Return False
      ElseIf FinalMaskedTextBox.Text = "  /  /" Then
        MessageBox.Show(Me, "Verifique a Data Final da Promoção !", "Atenção", MessageBoxButtons.OK,
                        MessageBoxIcon.Information)
        FinalMaskedTextBox.Select()
        FinalMaskedTextBox.SelectAll()
        Return False
      Else
        ' In quantity mode the Sim option is switched to Nao before validation passes.
        If QtdRadionButton.Checked AndAlso SimRadioButton.Checked Then
          SimRadioButton.Checked = False
          NaoRadioButton.Checked = True
        End If
      End If
    Catch ex As Exception
      ' Any error is shown and treated as a failed check.
      MessageBox.Show(Me, ex.Message, "Erro VerificaCampos", MessageBoxButtons.OK, MessageBoxIcon.Error)
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Linear search of the grid for sCodLinha in the ColunasLinha.Codigo column. It returns True at
  ''' the first match, and an empty grid gives False.
  ''' </summary>
  Private Function VerificaLinha(sCodLinha As String) As Boolean
    Try
      VerificaLinha = False

      For iLin As Integer = 0 To ProdutoDataGridView.RowCount - 1
        If ProdutoDataGridView.Rows(iLin).Cells(ColunasLinha.Codigo).Value = sCodLinha Then
          VerificaLinha = True
          Exit For
        End If
      Next
    Catch ex As Exception
      Throw New Exception("Erro VerificaLinha" & vbNewLine & ex.Message)
    End Try
  End Function

  Private Function VerificaProd(sCodProd As String) As Boolean
    VerificaProd = False
    Try
      ' Both the argument and each cell are trimmed, so codes that differ only by surrounding
      ' spaces count as duplicates. A row with no code value fails in ToString, and the exception
      ' is rethrown with this routine's name.
      sCodProd = Trim(sCodProd)

      For Each oLinha As DataGridViewRow In ProdutoDataGridView.Rows
        If oLinha.Cells(Colunas.Codigo).Value.ToString.Trim = sCodProd Then
          VerificaProd = True
          Exit For
        End If
      Next
    Catch ex As Exception
      Throw New Exception("Erro VerificaProd" & vbNewLine & ex.Message)
    End Try
  End Function

  ''' <summary>
  ''' True only in product mode (neither line nor quantity), with final price checked and a
  ''' ComboBoxeCommerce index above 1. Valida then accepts a final price above venda.
  ''' </summary>
  Private Function VerificarEcommerce() As Boolean
    Return Not LinhaRadioButton.Checked AndAlso Not QtdRadionButton.Checked AndAlso PrecoFinalRadioButton.Checked AndAlso
           ComboBoxeCommerce.SelectedIndex > 1
  End Function

End Class
