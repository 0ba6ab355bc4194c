' Shows a lookup window that lists rows of a DataTable in a grid and hands back the one the user
' picks. The integer iTipo chooses the column layout (Desenhar), how many table columns are copied
' into the grid (AlimentaGrid) and which key column identifies the chosen row (the grid KeyDown
' handler). On load, the shared connection is attached; for iTipo 10 the table is first filled
' from the database using sPesquisa and sStatus; then columns are created and rows added, in that
' order. Enter or a click on a cell stores the matching source row in drPesquisa and closes the
' form; Escape or F9 closes it without changing drPesquisa.
Imports Conexao

Public Class FormBrowser

    ''' <summary>
    ''' Source rows for the grid. It is public, so it can be filled before the form loads; for iTipo
    ''' 10, DetalheProduto replaces it with a new table of query results.
    ''' </summary>
    Public DataTable As New DataTable
    ''' <summary>
    ''' Index into DataTable of the row matched on the last Enter, or -1 when nothing matched. It
    ''' decides whether drPesquisa is set and whether the form closes.
    ''' </summary>
    Public iTabela As Integer = -1
    ''' <summary>
    ''' Search text, used only by DetalheProduto: a numeric value is searched as a code, anything
    ''' else first as a description.
    ''' </summary>
    Public sPesquisa As String = String.Empty
    Public sStatus As String = String.Empty
    ''' <summary>
    ''' Selects the grid layout, the number of copied columns and the key column. A value missing
    ''' from a Select Case gets no columns, no rows or no match there.
    ''' </summary>
    Public iTipo As Integer
    ''' <summary>
    ''' Selected row from DataTable after Enter or a click, or Nothing when the pressed row matched
    ''' nothing. Escape and F9 leave it as it was, so it stays Nothing unless a row was chosen.
    ''' </summary>
    Public drPesquisa As DataRow
    ''' <summary>
    ''' One command object reused for every query in DetalheProduto; its parameters are cleared
    ''' before each use so names are not added twice.
    ''' </summary>
    Dim oCommand As New GenericCommand

    ''' <summary>
    ''' Copies the first two, three or four columns of each DataTable row into the grid as strings,
    ''' in table order. The grid therefore holds text, which matters when the KeyDown handler
    ''' compares cells back to the table.
    ''' </summary>
    Private Sub AlimentaGrid()
        Try

            ' Each Case list here must agree with the column count Desenhar creates for the same
            ' iTipo, since Rows.Add places the values into the existing columns by position.
            Select Case iTipo
                Case 4, 5, 7, 10, 11, 12, 14, 15, 16, 24, 25, 28, 29, 30, 31, 32, 33, 34, 35, 36, 37, 38, 39
                    ' Zero rows makes the loop run no times, leaving an empty grid.
                    For iIndice As Integer = 0 To DataTable.Rows.Count - 1 Step 1
                        BrowserDataGridView.Rows.Add(DataTable.Rows(iIndice).Item(0).ToString(),
                                                     DataTable.Rows(iIndice).Item(1).ToString())
                    Next
                Case 2, 3, 9, 13, 19, 23, 27, 41, 42
                    For iIndice As Integer = 0 To DataTable.Rows.Count - 1 Step 1
                        BrowserDataGridView.Rows.Add(DataTable.Rows(iIndice).Item(0).ToString(),
                                                     DataTable.Rows(iIndice).Item(1).ToString(),
                                                     DataTable.Rows(iIndice).Item(2).ToString())
                    Next
                Case 1, 8, 17, 18, 20, 21, 22, 26, 40
                    For iIndice As Integer = 0 To DataTable.Rows.Count - 1 Step 1
                        BrowserDataGridView.Rows.Add(DataTable.Rows(iIndice).Item(0).ToString(),
                                                     DataTable.Rows(iIndice).Item(1).ToString(),
                                                     DataTable.Rows(iIndice).Item(2).ToString(),
                                                     DataTable.Rows(iIndice).Item(3).ToString())
                    Next
            End Select

        Catch ex As Exception
            ' Errors are shown here rather than rethrown, so the form still opens with whatever
            ' rows were added before the failure.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills DataTable for iTipo 10. A numeric search runs the code query only. Other text runs the
    ''' description query, and if that returns nothing, retries the same text with the code query.
    ''' If all tries return no rows, the user is told and the form is closed.
    ''' </summary>
    Private Sub DetalheProduto()
        Dim oGenericSql As New Conexao.ADOSeven.GenericSql
        Try
            ' A fresh table is created so results from the caller or an earlier search are never
            ' mixed into these results.
            DataTable = New DataTable

            ' IsNumeric decides the search path, so "123" goes straight to the code query while
            ' "ABC" goes to the description query first.
            If IsNumeric(sPesquisa) Then
                With oCommand.Parameters
                    ' Clear is needed because oCommand is reused; leftover parameters from an
                    ' earlier query would otherwise remain alongside the new ones.
                    .Clear()
                    .AddWithValue("@CODDETALHE", sPesquisa)
                    .AddWithValue("@STATUSDETALHE", sStatus)
                End With
                oCommand.CommandText = Comando.PesqCODDetalheProd()
                oGenericSql.GenericReadSql(DataTable, oCommand, "PreencheDetalhe", Nothing, True)
            Else
                With oCommand.Parameters
                    .Clear()
                    .AddWithValue("@DSCDETALHE", sPesquisa)
                    .AddWithValue("@STATUSDETALHE", sStatus)
                End With
                oCommand.CommandText = Comando.PesqDSCDetalheProd()
                ' The rows returned by this call are checked next to decide whether the code
                ' fallback runs.
                oGenericSql.GenericReadSql(DataTable, oCommand, "PreencheDetalhe", Nothing, True)

                ' Fallback: the description search found nothing, so the text is tried as a code.
                ' The same DataTable is passed, and it is still empty at this point.
                If DataTable.Rows.Count <= 0 Then
                    With oCommand.Parameters
                        .Clear()
                        .AddWithValue("@CODDETALHE", sPesquisa)
                        .AddWithValue("@STATUSDETALHE", sStatus)
                    End With
                    oCommand.CommandText = Comando.PesqCODDetalheProd()
                    oGenericSql.GenericReadSql(DataTable, oCommand, "PreencheDetalhe", Nothing, True)
                End If
            End If

            ' Checked after every path, so any search that ends with zero rows shows the alert.
            If DataTable.Rows.Count <= 0 Then
                MsgBox("Detalhe de Produto Não Cadastrado !", MsgBoxStyle.Information, "Alerta")
                Sair()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DetalheProduto", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the grid columns for the current iTipo. Each column gets a name used by the KeyDown
    ''' handler ("Codigo", "Descricao", "Complemento") and a pixel width. The two- and three-column
    ''' layouts both total 490 pixels (150+340 and 150+200+140). The four- and five-column layouts
    ''' both total 980 pixels (150+340+150+340 and 150+340+150+170+170).
    ''' </summary>
    Private Sub Desenhar()
        Try
            Select Case iTipo

                Case 4, 5, 10, 11, 12, 14, 15, 16, 24, 25, 29, 30, 31, 32, 33, 34, 35, 36, 37, 38, 39
                    With BrowserDataGridView
                        .Columns.Add("Codigo", "Código")
                        .Columns("Codigo").Width = 150
                        .Columns.Add("Descricao", "Descrição")
                        .Columns("Descricao").Width = 340
                    End With
                Case 2, 3, 7, 9, 19, 23, 27, 42
                    With BrowserDataGridView
                        .Columns.Add("Codigo", "Código")
                        .Columns("Codigo").Width = 150
                        .Columns.Add("Descricao", "Descrição")
                        .Columns("Descricao").Width = 200
                        ' Three-column layout: the description column shrinks from 340 to 200
                        ' pixels to make room for Complemento, keeping the 490 total.
                        .Columns.Add("Complemento", "Complemento")
                        .Columns("Complemento").Width = 140
                    End With
                Case 1, 8, 13, 20, 21, 22, 26, 28, 40, 41
                    With BrowserDataGridView
                        .Columns.Add("Codigo", "Código")
                        .Columns("Codigo").Width = 150
                        .Columns.Add("Descricao", "Descrição")
                        .Columns("Descricao").Width = 340
                        .Columns.Add("Complemento", "Complemento")
                        .Columns("Complemento").Width = 150
                        .Columns.Add("Auxiliar", "Auxiliar")
                        .Columns("Auxiliar").Width = 340
                    End With
                ' Only iTipo 17 and 18 get the fifth "Tipo" column.
                Case 17, 18
                    With BrowserDataGridView
                        .Columns.Add("Codigo", "Código")
                        .Columns("Codigo").Width = 150
                        .Columns.Add("Descricao", "Descrição")
                        .Columns("Descricao").Width = 340
                        .Columns.Add("Complemento", "Complemento")
                        .Columns("Complemento").Width = 150
                        .Columns.Add("Auxiliar", "Auxiliar")
                        .Columns("Auxiliar").Width = 170
                        .Columns.Add("Tipo", "Tipo")
                        .Columns("Tipo").Width = 170
                    End With
            End Select

        Catch ex As Exception
            ' Unlike the other methods, errors are wrapped and rethrown, so FormBrowser_Load
            ' reports them and skips AlimentaGrid.
            Throw New Exception("Erro Desenhar" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Central close path used by the key handlers, DetalheProduto and the Enter selection.
    ''' </summary>
    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The order matters. The connection must be set before DetalheProduto queries. DataTable must
    ''' be filled before AlimentaGrid reads it. Columns must exist before AlimentaGrid adds rows
    ''' with values.
    ''' </summary>
    Private Sub FormBrowser_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' Attaches the shared connection from GenericCommand to this form's reusable command.
            Me.oCommand.Connection = GenericCommand.GenericConnection

            ' Only iTipo 10 loads its own data; every other type shows the DataTable supplied
            ' before the form is shown.
            If iTipo = 10 Then
                DetalheProduto()
            End If

            Desenhar()
            AlimentaGrid()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormBrowser_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' On Enter, finds the DataTable row whose key column equals the current grid row's "codigo"
    ''' cell. It stores that row in drPesquisa and closes the form when a match exists. Both sides
    ''' of each comparison are Object, so the comparison is late-bound and converts between the
    ''' column's type and the string the grid cell holds.
    ''' </summary>
    Private Sub BrowserDataGridView_KeyDown(sender As Object, e As KeyEventArgs) Handles BrowserDataGridView.KeyDown
        Dim index As Integer = -1
        Dim Valor As String = String.Empty

        Try
            ' Reset on every key so a previous match cannot close the form; for keys other than
            ' Enter it stays -1 and Finally does nothing.
            iTabela = -1
            Select Case e.KeyValue
                Case Keys.Enter
                    If BrowserDataGridView.Rows.Count > 0 Then
                        ' The selected row is the grid's current row, which is the row clicked
                        ' just before a MouseClick reaches this handler.
                        index = BrowserDataGridView.CurrentRow.Index
                    End If

                    Select Case iTipo

                        ' Cases ending with Exit For stop at the first match. The other cases scan
                        ' the whole table, so if a code occurs more than once, the last matching
                        ' row is the one kept.
                        Case 4
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                ' Cell names are matched case-insensitively by the grid, so
                                ' "codigo" finds the column Desenhar named "Codigo".
                                If DataTable.Rows(iIndice).Item("COD_ATRIBUTO_1") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                    Exit For
                                End If
                            Next
                        Case 5
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_ATRIBUTO_2") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                    Exit For
                                End If
                            Next
                        Case 7
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_CLASSIFICACAO") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                        Case 8
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_CFOP") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                        Case 42
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_ECOMMERCE") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                        Case 11
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_ENDERECO_PRODUTO") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                        Case 14
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_GRUPO") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                        Case 15
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_GRUPO_PRODUTO") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                        Case 17, 18
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_INTER_ESTADUAL") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                        ' Rows here have no single code, so a match needs all three shown values.
                        ' For a row with PER_ORIGEM 12.5, PER_DESTINO 7 and UF "SP", the grid
                        ' holds the strings of the two numbers in the current culture and "SP".
                        ' Convert.ToDecimal turns the strings back into 12.5 and 7 using the same
                        ' culture, and all three must be equal.
                        Case 19
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("PER_ORIGEM") = Convert.ToDecimal(BrowserDataGridView.Rows(index).Cells("CODIGO").Value) AndAlso
                                    DataTable.Rows(iIndice).Item("PER_DESTINO") = Convert.ToDecimal(BrowserDataGridView.Rows(index).Cells("DESCRICAO").Value) AndAlso
                                    DataTable.Rows(iIndice).Item("UF").ToString = BrowserDataGridView.Rows(index).Cells("COMPLEMENTO").Value.ToString Then
                                    iTabela = iIndice
                                End If
                            Next
                        Case 22
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_LINHA_PRODUTO") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                        Case 26
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_OCORRENCIA_ESTOQUE") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                        Case 28
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_SETOR") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                        Case 29
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_SITUACAO") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                        Case 30
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_TIPO_DOCUMENTO") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                        Case 33
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_TIPO_PRODUTO") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                        Case 34
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_TIPO_CLIENTE") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                        Case 35
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_TIPO_FABRICANTE") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                        Case 36
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_TRIBUTACAO") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                        Case 37
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_UNIDADE") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                        ' Here the key column is the UF text itself, compared with the string in
                        ' the "codigo" cell.
                        Case 38
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("UF") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                        Case 1
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_ACOMP_PRODUTO") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                    Exit For
                                End If
                            Next
                        Case 2
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_APRESENTACAO") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                    Exit For
                                End If
                            Next
                        Case 3
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_ARQUIVO_MAGNETICO") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                    Exit For
                                End If
                            Next
                        Case 40
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_BALANCA") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                    Exit For
                                End If
                            Next
                        Case 9
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_CONSULTA_CHEQUE") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                        Case 10
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_DETALHE") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                        Case 12
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_GAVETAS") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                        Case 41
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_NFE") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                        Case 13
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_TEF") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                        Case 16
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_GRUPO_COMISSAO") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                        Case 20
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_IMPRESSORAS_CHEQUE") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                        Case 21
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_IMPRESSORAS_FISCAL") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                        Case 23
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_MILHAGEM_PREMIO") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                        Case 27
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_PBM") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                        Case 31
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_TIPO_LIVRO") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                        Case 39
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_TB_VIA_APLICACAO") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                        Case 24
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_MOTIVO_ESTORNO") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                        Case 32
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_RECEITUARIO") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                        Case 25
                            For iIndice As Integer = 0 To DataTable.Rows.Count - 1
                                If DataTable.Rows(iIndice).Item("COD_MVA") = BrowserDataGridView.Rows(index).Cells("codigo").Value Then
                                    iTabela = iIndice
                                End If
                            Next
                    End Select

                    ' drPesquisa is set from the index found above, or cleared when the pressed
                    ' row matched nothing.
                    If iTabela >= 0 Then
                        drPesquisa = DataTable.Rows.Item(iTabela)
                    Else
                        drPesquisa = Nothing
                    End If

            End Select

        Catch ex As Exception
            ' A failed comparison or lookup lands here. iTabela may still be -1, and the form then
            ' stays open.
            MessageBox.Show(ex.Message, "Erro BrowserDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

            ' Closing happens in Finally, so a match found before an exception still closes the
            ' form.
            If iTabela >= 0 Then
                Sair()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Escape and F9 close the form through Sair without touching drPesquisa, so no new selection
    ''' is returned.
    ''' </summary>
    Private Sub FormBrowser_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Escape, Keys.F9
                    Me.Sair()
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormBrowser_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormBrowser_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Replaces each character this handler receives with its uppercase form, using
            ' Char.ToUpper's current-culture rules; "a" becomes "A".
            e.KeyChar = Char.ToUpper(e.KeyChar)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormBrowser_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Gives a mouse click the same effect as Enter, but only when the grid has rows and the click
    ''' lands on a cell, not on a header or empty area.
    ''' </summary>
    Private Sub BrowserDataGridView_MouseClick(sender As Object, e As MouseEventArgs) Handles BrowserDataGridView.MouseClick
        Try
            If BrowserDataGridView.RowCount > 0 AndAlso BrowserDataGridView.HitTest(e.X, e.Y).Type = DataGridViewHitTestType.Cell Then
                ' A new KeyEventArgs for Keys.Enter has KeyValue equal to Enter, so the selection
                ' branch of the KeyDown handler runs, including its closing logic.
                BrowserDataGridView_KeyDown(sender, New KeyEventArgs(Keys.Enter))
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro BrowserDataGridView_MouseClick", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
