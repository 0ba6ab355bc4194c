' Handles quantity entry in a product grid and a text search that jumps to a matching product row.
' Each keystroke in the quantity column goes through the helper text box _txAux and
' FormatVal.Valor, and the result is written back to the cell. Validation runs the helper once
' more on the stored text. Selection and value changes set the SEL column to match whether the
' quantity is above zero. The handlers share _iSel, _iPos and _bTrocou: every selection change
' sets _bTrocou, so the next keypress starts from a reset position with all text selected.
Imports Auxiliares

Partial Public Class FormEtq001
   Inherits System.Windows.Forms.Form

   Public Enum Etiqueta
      ETQ001 = 1
      ETQ002 = 2
      ETQ003 = 3
      ETQ004 = 4
   End Enum
   Public Enum TipoImpressao
      Windows = 0
      PPLA = 1
      PPLB = 2
   End Enum
   ''' <summary>
   ''' These values are used directly as cell and column indexes, so they must follow the grid's
   ''' column order; qtd (4) is the column every handler here checks.
   ''' </summary>
   Public Enum colunas
      codigo = 0
      descricao = 1
      venda = 2
      qtaestoque = 3
      qtd = 4
   End Enum

#Region "ProdutoDataGridView"


   Private Sub ProdutoDataGridView_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ProdutoDataGridView.KeyPress
      Try


         If ProdutoDataGridView.RowCount > 0 Then

            _iSel = -1
            ' If there is no current row, this throws, and the catch below shows the error in a
            ' message box.
            _iSel = ProdutoDataGridView.CurrentRow.Index

            If ProdutoDataGridView.CurrentCell.ColumnIndex = colunas.qtd Then
               _txAux.Text = ProdutoDataGridView.Rows(_iSel).Cells(colunas.qtd).Value
               ' On the first key after a selection change, the position is reset and all text is
               ' selected. Each later key in the same cell only advances _iPos.
               If _bTrocou Then
                  _iPos = 0
                  _txAux.SelectAll()
                  _bTrocou = False
               Else
                  _iPos += 1
               End If
               _txAux.SelectionStart = 0

               ' The helper gets the key event. Its result is then copied back into the cell, so
               ' the grid shows the edited value while typing.
               FormatVal.Valor(e, _txAux, False, 0)
               ProdutoDataGridView.Rows(_iSel).Cells(colunas.qtd).Value = _txAux.Text
            End If

         End If

      Catch ex As Exception
         MessageBox.Show(ex.Message, "Erro ProdutoDataGridView_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
      End Try
   End Sub
   Private Sub ProdutoDataGridView_CellValidated(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ProdutoDataGridView.CellValidated
      Try
         _iSel = -1
         _iSel = ProdutoDataGridView.CurrentRow.Index

         If ProdutoDataGridView.CurrentCell.ColumnIndex = colunas.qtd Then
            _txAux.Text = ProdutoDataGridView.Rows(_iSel).Cells(colunas.qtd).Value

            ' Runs the same helper without a key event, and with True instead of False, on the
            ' value left in the cell once validation has finished.
            FormatVal.Valor(Nothing, _txAux, True, 0)
            ProdutoDataGridView.Rows(_iSel).Cells(colunas.qtd).Value = _txAux.Text
         End If
      Catch ex As Exception
         MessageBox.Show(ex.Message, "Erro ProdutoDataGridView_CellValidated", MessageBoxButtons.OK, MessageBoxIcon.Error)
      End Try

   End Sub
   Private Sub ProdutoDataGridView_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProdutoDataGridView.SelectionChanged
      Try

         _iSel = -1
         ' The flag is set on every selection change, even when the grid is empty or disabled.
         _bTrocou = True
         If ProdutoDataGridView.Rows.Count > 0 AndAlso ProdutoDataGridView.Enabled Then
            _iSel = ProdutoDataGridView.CurrentRow.Index

            If _iSel >= 0 AndAlso ProdutoDataGridView.CurrentCell.ColumnIndex = colunas.qtd Then
               ' Example: a quantity of "3" ticks SEL and "0" clears it.
               If Convert.ToInt32(ProdutoDataGridView.Rows(_iSel).Cells(colunas.qtd).Value) > 0 Then
                  ProdutoDataGridView.Rows(_iSel).Cells("SEL").Value = True
               Else
                  ProdutoDataGridView.Rows(_iSel).Cells("SEL").Value = False
               End If
            End If
         End If
      Catch ex As Exception
         MessageBox.Show(ex.Message, "Erro ProdutoDataGridView_SelectionChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
      End Try

   End Sub
   Private Sub ProdutoDataGridView_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ProdutoDataGridView.CellValueChanged
      Try
         ' Only the current cell's own change: Mono raises the event for SEL's value set here even
         ' when it is unchanged, which would run this again without end.
         If e.ColumnIndex = ProdutoDataGridView.CurrentCell.ColumnIndex AndAlso ProdutoDataGridView.CurrentCell.ColumnIndex = ProdutoDataGridView.Columns("QTD").Index AndAlso IsNumeric(ProdutoDataGridView.CurrentCell.Value) Then
            If ProdutoDataGridView.CurrentCell.Value > 0 Then
               ProdutoDataGridView.CurrentRow.Cells("SEL").Value = True
            Else
               ProdutoDataGridView.CurrentRow.Cells("SEL").Value = False
            End If
         End If

      Catch ex As Exception
         MessageBox.Show(ex.Message, "Erro ProdutoDataGridView_CellValueChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
      End Try
   End Sub

#End Region

#Region "Pesquisa"

   Private Sub TextBoxPesquisar_TextChanged(sender As Object, e As EventArgs) Handles TextBoxPesquisar.TextChanged
      Try
         Dim linha As DataGridViewRow
         ' Contains is case-sensitive. Empty search text matches the first row, so clearing the
         ' box moves the focus back to the top.
         linha = Me.ProdutoDataGridView.Rows.
        Cast(Of DataGridViewRow).
         Where(Function(Rows) Rows.IsNewRow = False AndAlso Rows.Cells("descricao").Value.ToString.Contains(Me.TextBoxPesquisar.Text)).
         FirstOrDefault

         If linha Is Nothing Then
            ' Product codes are searched only when no description contains the text.
            linha = Me.ProdutoDataGridView.Rows.
           Cast(Of DataGridViewRow).
           Where(Function(Rows) Rows.IsNewRow = False AndAlso Rows.Cells("codigo").Value.ToString.Contains(Me.TextBoxPesquisar.Text)).
            FirstOrDefault
         End If

         If Not linha Is Nothing Then
            Me.ProdutoDataGridView.CurrentCell = Me.ProdutoDataGridView(colunas.qtd, linha.Index)
         End If
      Catch ex As Exception
         ' Any error during the search, such as an empty description cell, moves the focus to the
         ' quantity cell of the first row.
         Me.ProdutoDataGridView.CurrentCell = Me.ProdutoDataGridView(colunas.qtd, 0)
      End Try
   End Sub

#End Region

End Class
