' Lets the user keep the list of suppliers tied to the current store (ProPublicas.sCodLoja):
' Preenche loads the saved ones into the grid, PesquisaFornecedor appends looked-up ones flagged
' as new, and F8 or F12 turn the grid state into one batch of SQL statements. Every database call
' goes through the single shared _oComando, so each routine overwrites its CommandText before use.
' The hidden NOVO column ("N" = loaded from the database, "S" = added in this session) and the CHK
' checkbox together decide what gets inserted or deleted. Sair compares a text snapshot of the
' grid against the one taken after the last load to detect unsaved changes.
Imports Conexao
Imports Conexao.ADOSeven
Imports Almevik


Public Class FormPre003

    ''' <summary>
    ''' Shared by every query and batch in the form; its Connection is set once in the Load handler,
    ''' so nothing may run a query before that.
    ''' </summary>
    Dim _oComando As New GenericCommand
    Dim _oAdo As New GenericSql
    ''' <summary>
    ''' Snapshot string built by LerTela right after each reload; Sair compares against it to know
    ''' whether the grid changed.
    ''' </summary>
    Dim _sTabela As New String(String.Empty)
    Dim _sTela As New String(String.Empty)
    Private Sub F4Button_Click(sender As Object, e As EventArgs) Handles F4Button.Click

        Try

            ' Unlocks the search box and disables F4 until PesquisaFornecedor re-enables it after
            ' a lookup ends.
            If F4Button.Enabled = True Then
                F4Button.Enabled = False
                FornecedorTextBox.Enabled = True
                FornecedorTextBox.Select()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F4Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub F8Button_Click(sender As Object, e As EventArgs) Handles F8Button.Click

        Try

            ' Disabling the button works as a re-entry guard (the F8 key and Sair also call this
            ' handler); the Finally block turns it back on whatever happens.
            If F8Button.Enabled = True Then
                F8Button.Enabled = False

                If FornecedorDataGridView.Rows.Count > 0 Then

                    ' CommandText is reset here so the loop can append one statement per affected
                    ' row into a single batch.
                    _oComando.CommandText = String.Empty

                    For n As Int32 = 0 To FornecedorDataGridView.Rows.Count - 1
                        With FornecedorDataGridView.Rows(n)

                            ' Decision per row: a checked saved row ("N") becomes a delete, and an
                            ' unchecked new row ("S") becomes an insert. A checked new row or an
                            ' unchecked saved row produces nothing. Example: rows (checked, N) and
                            ' (unchecked, S) give one delete followed by one insert.
                            If CBool(.Cells("CHK").Value) = True AndAlso .Cells("NOVO").Value = "N" Then

                                _oComando.CommandText += ClassParametros.Deleta_Fornecedor(ProPublicas.sCodLoja, .Cells("CODIGO").Value)

                            ElseIf Not .Cells("CHK").Value AndAlso .Cells("NOVO").Value = "S" Then

                                _oComando.CommandText += ClassParametros.Inserir_Fornecedor(ProPublicas.sCodLoja, .Cells("CODIGO").Value, ProPublicas.sUser)

                            End If

                        End With
                    Next

                    ' With no statements built, the grid is still reloaded, which drops checked
                    ' new rows and any check marks.
                    If _oComando.CommandText <> String.Empty Then

                        ' The grid is reloaded only when the batch reports success, so on failure
                        ' the user's pending rows stay visible.
                        If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                            Preenche()
                        End If

                    Else
                        Preenche()
                    End If

                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F8Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            F8Button.Enabled = True
        End Try

    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click

        Try

            Sair()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click

        Try

            ' Unlike F8, every row still flagged "S" is inserted whatever its checkbox state;
            ' saved rows are left alone.
            If FornecedorDataGridView.Rows.Count > 0 Then

                _oComando.CommandText = String.Empty

                For n As Int32 = 0 To FornecedorDataGridView.Rows.Count - 1
                    With FornecedorDataGridView.Rows(n)

                        If .Cells("NOVO").Value = "S" Then

                            _oComando.CommandText += ClassParametros.Inserir_Fornecedor(ProPublicas.sCodLoja, .Cells("CODIGO").Value, ProPublicas.sUser)

                        End If

                    End With
                Next

                If _oComando.CommandText <> String.Empty Then

                    If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                        Preenche()
                    End If

                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub FornecedorDataGridView_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles FornecedorDataGridView.CellContentClick

        Try

            ' A click on any cell content toggles the current row and moves the selection down,
            ' not just a click on the checkbox.
            Marcar(False)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FornecedorDataGridView_CellContentClick", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub Desenhar()

        Dim cchk As New DataGridViewCheckBoxColumn

        Try

            ' The columns are built only on the first call; later calls just empty the rows. The
            ' column order (CODIGO, Descricao, CHK, NOVO) matters because Rows.Add in Preenche and
            ' PesquisaFornecedor fills cells by position.
            If FornecedorDataGridView.Columns.Count = 0 Then
                With cchk
                    .Name = "CHK"
                    .HeaderText = String.Empty
                    .TrueValue = True
                    .FalseValue = False
                    .Width = 30
                End With

                With FornecedorDataGridView

                    .Columns.Add("CODIGO", "CODIGO")
                    .Columns("CODIGO").Visible = False

                    .Columns.Add("Descricao", "Descrição")
                    .Columns("Descricao").Width = 380

                    .Columns.Add(cchk)

                    .Columns.Add("NOVO", "NOVO")
                    .Columns("NOVO").Visible = False

                End With

            ElseIf FornecedorDataGridView.RowCount > 0 Then

                FornecedorDataGridView.Rows.Clear()

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub FormPre001_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            ' The connection must be attached before Preenche, which runs the first query through
            ' _oComando.
            _oComando.Connection = GenericCommand.GenericConnection
            Desenhar()
            Preenche()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPre001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Concatenates each row's description, the text of its check value and a semicolon. A row
    ''' "Alfa" that is checked yields "AlfaTrue;". Any change to the row set or to a checkbox
    ''' therefore changes the string. On error it returns an empty string.
    ''' </summary>
    Private Function LerTela() As String

        Try

            LerTela = String.Empty

            If FornecedorDataGridView.Rows.Count > 0 Then
                For n As Int32 = 0 To FornecedorDataGridView.Rows.Count - 1

                    With FornecedorDataGridView.Rows(n)

                        ' Column lookup by name ignores case, so "DESCRICAO" finds the "Descricao"
                        ' column.
                        LerTela &= .Cells("DESCRICAO").Value & CStr(.Cells("CHK").Value) & ";"

                    End With
                Next
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LerTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
            LerTela = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' With bTodos False, it inverts the current row's checkbox and advances to the next row; on
    ''' the last row the selection stays put. With bTodos True, it uses the inverse of the first
    ''' row's value for every row. For example, if the first row is unchecked, all rows become
    ''' checked, even rows that were already checked.
    ''' </summary>
    Private Sub Marcar(ByVal bTodos As Boolean)

        Dim nLin As Int32 = -1
        Dim bVal As Boolean = False

        Try

            If FornecedorDataGridView.Rows.Count > 0 Then

                If bTodos = False Then

                    ' CurrentRow is read without a null check, so the grid must have a current row
                    ' whenever it holds rows.
                    nLin = FornecedorDataGridView.CurrentRow.Index
                    bVal = FornecedorDataGridView.Rows(nLin).Cells("chk").Value
                    FornecedorDataGridView.Rows(nLin).Cells("chk").Value = Not bVal

                    If nLin + 1 <= FornecedorDataGridView.Rows.Count - 1 Then
                        FornecedorDataGridView.CurrentCell = FornecedorDataGridView.Rows(nLin + 1).Cells("chk")
                        FornecedorDataGridView.Rows(nLin + 1).Selected = True
                    End If

                Else

                    nLin = 0
                    bVal = Not FornecedorDataGridView.Rows(nLin).Cells("chk").Value

                    For n As Int32 = 0 To FornecedorDataGridView.Rows.Count - 1
                        FornecedorDataGridView.Rows(n).Cells("chk").Value = bVal
                    Next

                    FornecedorDataGridView.CurrentCell = FornecedorDataGridView.Rows(0).Cells("chk")
                    FornecedorDataGridView.Rows(0).Selected = True

                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Marcar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub Preenche()

        Dim dt As New DataTable

        Try

            ' Takes over the shared command for the load query, discarding whatever batch text was
            ' left in it.
            _oComando.CommandText = ClassParametros.Seleciona_Preco(ProPublicas.sCodLoja)

            ' Clearing the grid first means any rows added by a search and not yet saved are lost
            ' on reload.
            Desenhar()

            If _oAdo.GenericReadSql(dt, _oComando, "Preco", Nothing, True) Then

                If dt.Rows.Count > 0 Then

                    For n As Int32 = 0 To dt.Rows.Count - 1

                        With dt.Rows(n)

                            ' Loaded rows start unchecked and marked "N", so for a saved supplier
                            ' a check mark means "delete on F8".
                            FornecedorDataGridView.Rows.Add( _
                                .Item("COD_FABRICANTE").ToString, _
                                .Item("DSC_FANTASIA").ToString, _
                                False, "N")

                        End With

                    Next

                End If

            End If

            ' Taking the snapshot after loading makes the freshly loaded state count as "no
            ' changes" for Sair.
            _sTabela = LerTela()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Preenche", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub PesquisaFornecedor()

        Dim dt As New DataTable
        Dim browse As New FormbrowsePrd
        Dim drRow As DataRow = Nothing
        Dim bOK As Boolean = False

        Try

            ' A blank search asks for confirmation first; answering No ends the search without
            ' querying.
            If Trim(FornecedorTextBox.Text) = String.Empty Then
                If MessageBox.Show("Sem Informações a Pesquisa Pode Demorar, Continua Mesmo Assim ?", "Informação", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    bOK = True
                End If
            Else
                bOK = True
            End If

            If bOK = True Then

                _oComando.CommandText = ClassParametros.Seleciona_Fornecedor(Trim(FornecedorTextBox.Text))

                If _oAdo.GenericReadSql(dt, _oComando, "Fornecedor", Nothing, True) Then

                    If dt.Rows.Count > 0 Then

                        ' With several matches, the user picks one in the browse form. A single
                        ' match is used directly. A Nothing result (no pick) adds nothing and
                        ' leaves the search box active.
                        If dt.Rows.Count > 1 Then
                            drRow = browse.BrowseTable(dt, "Fornecedor", "F", False, False, False, True, True, False, False)
                        Else
                            drRow = dt.Rows(0)
                        End If

                        If Not drRow Is Nothing Then

                            ' New rows are marked "S" and unchecked, which F8 treats as "insert".
                            ' The same supplier can be added more than once.
                            FornecedorDataGridView.Rows.Add( _
                                drRow.Item("COD_FABRICANTE").ToString, _
                                drRow.Item("DSC_FANTASIA").ToString, _
                                False, "S")

                            F4Button.Enabled = True
                            FornecedorDataGridView.Select()
                            FornecedorTextBox.Enabled = False

                        End If

                    Else

                        ' When nothing matches, the box is cleared. "No" returns focus to the grid
                        ' and re-enables F4, and "Yes" keeps the box ready for another search.
                        FornecedorTextBox.Text = String.Empty

                        If MessageBox.Show(Me, "Fornecedor Não Localizado, Efetua Nova Pesquisa ?", "Informação", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.No Then
                            FornecedorTextBox.Enabled = False
                            F4Button.Enabled = True
                            FornecedorDataGridView.Select()
                        Else
                            FornecedorTextBox.Select()
                        End If

                    End If

                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PesquisaFornecedor", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub Sair()

        Try

            _sTela = LerTela()

            ' Save is offered only when the grid text differs from the post-load snapshot. The
            ' form closes whatever the answer, and also after F8 returns, because F8 catches its
            ' own errors.
            If _sTela <> _sTabela Then
                If MessageBox.Show(Me, "Confirma Alterações ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    F8Button_Click(New Object, New EventArgs)
                End If
            End If

            Me.Close()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub FormPre001_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown

        Try

            ' F10 and F11 are matched but do nothing.
            Select Case e.KeyValue
                Case Keys.F4
                    F4Button_Click(sender, New System.EventArgs)
                Case Keys.F8
                    F8Button_Click(sender, New System.EventArgs)
                Case Keys.F9
                    F9Button_Click(sender, New System.EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New System.EventArgs)
                Case Keys.F10
                Case Keys.F11
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPre001_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub FornecedorDataGridView_KeyDown(sender As Object, e As KeyEventArgs) Handles FornecedorDataGridView.KeyDown

        Try

            ' F5 toggles the current row and F6 sets every row from the first row's inverted
            ' value. Both go through Marcar.
            Select Case e.KeyValue
                Case Keys.F5
                    Marcar(False)
                Case Keys.F6
                    Marcar(True)
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FornecedorDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub FornecedorTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles FornecedorTextBox.KeyDown

        Try

            ' Enter runs the lookup with the box's current text; other keys pass through
            ' unchanged.
            Select Case e.KeyValue
                Case Keys.Enter
                    PesquisaFornecedor()
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FornecedorTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Class
