' Lists a product's lots for one store in a grid, lets the user retype lot numbers, and saves the
' renamed lots in one batch. On load, Desenhar builds the grid columns and Preenche fills the rows
' from a query filtered by sCodProd and sCodLoja. Each row keeps its original lot number in a
' hidden column. Grid keystrokes are applied to the cell value by hand, and selection is held to
' the first column, so only the lot number can be edited. _bLote records whether typing has
' already begun in the current cell. F12 compares each edited lot with its hidden original, builds
' update commands, runs them after confirmation and logs the result; F9 closes the form.
Imports Conexao
Imports Conexao.Util
Imports Conexao.ADOSeven
Imports Almevik.ProPublicas
Imports Auxiliares
Imports Auxiliares.Data
Imports System
Public Class FormLot001
    Enum Colunas
        lote = 0
        Vencimento = 1
        Fabricacao = 2
        status = 3
        cod_produto = 4
        nro_lote = 5
        cod_loja = 6
    End Enum

    Public sCodProd As String = String.Empty

    Dim _oComando As New GenericCommand
    Dim _oAdo As New GenericSql


    Dim _dtLote As New DataTable

    Dim _oData As New Auxiliares.Data

    ''' <summary>
    ''' False means the next keystroke in the lot cell first clears the cell, so typing overwrites
    ''' the value; after any keystroke it becomes True and later keys append. A change of selection,
    ''' or a key in another column, sets it back to False.
    ''' </summary>
    Dim _bLote As Boolean = False

    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles f9Button.Click
        Try
            If f9Button.Enabled Then
                f9Button.Select()
                f9Button.Enabled = True
                Sair()
                f9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F12Button.Click
        ' Starts empty, so the check after the loop can tell whether any row produced an update
        ' command.
        Dim vSql As New String(CType(String.Empty, Char()))
        Dim vHistorico As New String(CType(String.Empty, Char()))
        Dim vLote As New String(CType(String.Empty, Char()))

        Try
            If F12Button.Enabled Then
                F12Button.Select()
                F12Button.Enabled = False
                ' One timestamp string, formatted by DToST, is shared by the log entry for success
                ' and the one for failure.
                vHistorico = _oData.DToST(Util.PegaData, False)

                For n As Integer = 0 To LoteDataGridView.Rows.Count - 1
                    With LoteDataGridView.Rows(n)
                        ' Rows whose edited LOTE still equals the hidden NRO_LOTE are skipped, so
                        ' only renamed lots produce commands.
                        If .Cells("LOTE").Value <> .Cells("NRO_LOTE").Value Then
                            ' Cuts the new lot to 20 characters, the same limit as the column's
                            ' MaxInputLength; a 23-character entry keeps its first 20.
                            If Trim(.Cells("LOTE").Value).Length > 20 Then
                                vLote = Trim(.Cells("LOTE").Value).Substring(0, 20)
                            Else
                                vLote = Trim(.Cells("LOTE").Value)
                            End If
                            ' Commands are appended into one text and sent as a single batch; the
                            ' hidden product, store and original lot values select the row to
                            ' change.
                            vSql += CommandProduto.Update_Lote(vLote, .Cells("COD_PRODUTO").Value, Trim(.Cells("COD_LOJA").Value), Trim(.Cells("NRO_LOTE").Value))
                        End If
                    End With
                Next

                If vSql <> String.Empty Then
                    If MessageBox.Show("Confirma  Alterações ? ", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        _oComando.CommandText = vSql
                        ' On failure the user is warned and the failed SQL is logged; on success
                        ' the applied SQL is logged. Declining the confirmation runs and logs
                        ' nothing.
                        If Not _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                            MessageBox.Show("Não Foi Possivel Alterar Lote !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Registra_Ocor("Não Foi Possivel Alterar Lote : " & vbNewLine & vSql, vHistorico, sCodLoja, "P", Trim(sCodProd), Almevik.ProPublicas.sUser, Nothing)
                        Else
                            Registra_Ocor("Alterou Lote: " & vbNewLine & vSql, vHistorico, sCodLoja, "P", Trim(sCodProd), Almevik.ProPublicas.sUser, Nothing)
                        End If
                    End If
                End If
                F12Button.Enabled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Desenhar()

        Dim CLote As New DataGridViewTextBoxColumn

        Try
            With CLote
                .HeaderText = "Lote"
                .Name = "Lote"
                .Width = 70
                ' This limit applies to editing through the cell editor.
                .MaxInputLength = 20
            End With

            ' Preenche adds row values by position, so its argument order must match this column
            ' order. The KeyPress and SelectionChanged handlers also assume Lote is column 0.
            With LoteDataGridView
                .Rows.Clear()
                .Columns.Clear()
                '...Colunas .......
                .Columns.Add(CLote)

                .Columns.Add("Vencimento", "Venc.")
                .Columns("Vencimento").Width = 70

                .Columns.Add("Fabricacao", "Fab.")
                .Columns("Fabricacao").Width = 70

                .Columns.Add("Quantidade", "Qtd.")
                .Columns("Quantidade").Width = 70
                .Columns("Quantidade").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                .Columns.Add("status", "S")
                .Columns("status").Width = 30
                'colunas Ocultas..
                .Columns.Add("COD_PRODUTO", "PRODUTO")
                .Columns("COD_PRODUTO").Visible = False
                .Columns.Add("NRO_LOTE", "LOTE")
                .Columns("NRO_LOTE").Visible = False
                .Columns.Add("COD_LOJA", "LOJA")
                .Columns("COD_LOJA").Visible = False
            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub


    Private Sub FormLot001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The connection must be set before Preenche runs its query.
            _oComando.Connection = GenericCommand.GenericConnection

            Desenhar()
            Preenche()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormLot001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Preenche()

        Try
            ' A new table on each call keeps rows from an earlier read out of the result.
            _dtLote = New DataTable

            _oComando.CommandText = CommandProduto.Lote

            With _oComando.Parameters
                .Clear()
                .AddWithValue("@CODPRODUTO", sCodProd)
                .AddWithValue("@codloja", sCodLoja)
            End With

            If _oAdo.GenericReadSql(_dtLote, _oComando, "Lote") Then
                If _dtLote.Rows.Count > 0 Then
                    For n As Integer = 0 To _dtLote.Rows.Count - 1
                        With _dtLote.Rows(n)
                            ' The lot is written twice: once into the editable Lote column and
                            ' once into the hidden NRO_LOTE column. F12 uses the hidden copy to
                            ' detect and locate changes. Both dates are passed through CDate and
                            ' shown with DToC.
                            LoteDataGridView.Rows.Add(Trim(.Item("LOTE")), _oData.DToC(CDate(.Item("VENCIMENTO"))), _oData.DToC(CDate(.Item("FABRICACAO"))), .Item("QTD"), .Item("STATUS_LOTE"), sCodProd, Trim(.Item("LOTE")), sCodLoja)
                        End With
                    Next
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Preenche", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub FormLot001_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' F9 and F12 go through the button handlers, which act only while their button is
            ' enabled.
            Select Case e.KeyValue
                Case Windows.Forms.Keys.F9
                    F9Button_Click(sender, New EventArgs())
                Case Windows.Forms.Keys.F12
                    F12Button_Click(sender, New EventArgs())
            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormLot001_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub LoteDataGridView_KeyDown(sender As Object, e As KeyEventArgs) Handles LoteDataGridView.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Escape
                    ' The key is suppressed, so the grid never acts on Escape.
                    e.SuppressKeyPress = True
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Keys are applied straight to the cell value instead of going through the editor. For
    ''' example, a cell holds "ABC" and is then selected. Typing "9" clears the cell because _bLote
    ''' is False, then appends, giving "9". A Backspace then trims it to "". Keys pressed in any
    ''' column other than 0 are swallowed.
    ''' </summary>
    Private Sub LoteDataGridView_KeyPress(sender As Object, e As KeyPressEventArgs) Handles LoteDataGridView.KeyPress
        Try
            Dim iNroLote, iTamTexto As Integer
            iNroLote = -1
            Dim iLinha As Integer = -1

            iNroLote = LoteDataGridView.CurrentCell.ColumnIndex
            iLinha = LoteDataGridView.CurrentRow.Index
            '...nro lote = 0 ,,,
            If iNroLote <> 0 Then
                e.Handled = True
                _bLote = False
                Exit Sub
            End If

            If _bLote = False Then
                LoteDataGridView.Rows(iLinha).Cells(iNroLote).Value = String.Empty
            End If

            ' Backspace removes the last character, or is swallowed when the cell is already
            ' empty. Other control characters leave the value unchanged but still set _bLote.
            If Char.IsControl(e.KeyChar) Then
                iTamTexto = LoteDataGridView.Rows(iLinha).Cells(iNroLote).Value.ToString.Length
                Select Case e.KeyChar
                    Case Microsoft.VisualBasic.ChrW(Keys.Back)
                        If iTamTexto > 0 Then
                            iTamTexto -= 1
                            LoteDataGridView.Rows(iLinha).Cells(iNroLote).Value = LoteDataGridView.Rows(iLinha).Cells(iNroLote).Value.ToString.Substring(0, iTamTexto)
                        Else
                            e.Handled = True
                        End If
                End Select
            Else
                With LoteDataGridView.Rows(iLinha).Cells(iNroLote)
                    .Value &= e.KeyChar
                End With
            End If
            _bLote = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro LoteDataGridView_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the current cell back to column 0 of the same row whenever another column is chosen.
    ''' Setting CurrentCell raises this event again, but column 0 then fails the check, so it stops
    ''' there. Resetting _bLote makes the next keystroke overwrite the lot.
    ''' </summary>
    Private Sub LoteDataGridView_SelectionChanged(sender As Object, e As EventArgs) Handles LoteDataGridView.SelectionChanged
        Try
            '...Não permite mudar de columa............
            Dim iNroLote As Integer = -1
            Dim iLinha As Integer = -1

            If LoteDataGridView.Rows.Count > 0 Then
                iNroLote = LoteDataGridView.CurrentCell.ColumnIndex
                iLinha = LoteDataGridView.CurrentRow.Index
                If iNroLote <> 0 Then
                    LoteDataGridView.Rows(iLinha).Cells(iNroLote).Selected = False
                    LoteDataGridView.Rows(iLinha).Cells(0).Selected = True
                    LoteDataGridView.CurrentCell = LoteDataGridView.Rows(iLinha).Cells(0)
                End If
            End If
            _bLote = False
        Catch ex As Exception

        End Try
    End Sub

End Class
