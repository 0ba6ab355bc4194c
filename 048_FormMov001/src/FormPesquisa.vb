' A lookup dialog where the user types a description, picks client, supplier or store, and presses
' Enter or F12 to search. Pesquisa builds the matching query and reads it into a table. A single
' row is taken at once, and several rows open a browse grid to choose one. The caller reads
' _drDados, _sTipo and _bF9 after the form closes. A successful search closes with _bF9 False,
' while F9 closes with it True and leaves _drDados from any earlier search.
Imports Conexao

Public Class FormPesquisa

    ''' <summary>
    ''' The chosen row. Pesquisa resets it to Nothing before each search, so a failed or cancelled
    ''' search leaves it empty.
    ''' </summary>
    Public _drDados As DataRow
    ''' <summary>
    ''' Set by Pesquisa to "C", "F" or "L" from the radio buttons, and also passed to the browse
    ''' grid.
    ''' </summary>
    Public _sTipo As String = String.Empty
    Public _bF9 As Boolean = False

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            _bF9 = True
            Call Sair()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            ' The form closes only when a row was found. Otherwise the text is selected so the
            ' user can type over it.
            If Me.Pesquisa() AndAlso _drDados IsNot Nothing Then
                _bF9 = False
                Call Sair()
            Else
                DescricaoTextBox.SelectAll()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormPesquisa_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The client search is preselected each time the form loads.
            ClienteRadioButton.Checked = True
            Call DescricaoTextBox.Select()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPesquisa_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Function Pesquisa() As Boolean
        Dim dtDados As New DataTable
        Dim cmdGeneric As New GenericCommand
        Dim GenericSql As New ADOSeven.GenericSql
        Dim sTitulo As String = "Pesquisa de "
        Dim _FormbrowsePrd = New Almevik.FormbrowsePrd

        Try
            Pesquisa = False
            _drDados = Nothing

            ' Because of AndAlso, the confirmation appears only for blank text. It defaults to No,
            ' and answering No returns False without querying.
            If Trim(DescricaoTextBox.Text) = String.Empty AndAlso
                MessageBox.Show("Sem Informações a Pesquisa Pode Demorar, Continua Mesmo Assim ?", "Informação", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                Exit Function
            Else
                cmdGeneric.Connection = GenericCommand.GenericConnection

                If ClienteRadioButton.Checked Then
                    _sTipo = "C"
                    sTitulo &= " CLIENTE"
                    cmdGeneric.CommandText = CommandMovimentacao.Cliente(Trim(DescricaoTextBox.Text))

                ElseIf FornecedorRadioButton.Checked Then
                    _sTipo = "F"
                    sTitulo &= " FABRICANTE/FORNECEDOR"
                    cmdGeneric.CommandText = CommandMovimentacao.Fornecedor(Trim(DescricaoTextBox.Text))

                Else
                    _sTipo = "L"
                    sTitulo &= " LOJA"
                    cmdGeneric.CommandText = CommandMovimentacao.Loja(Trim(DescricaoTextBox.Text))

                End If

                ' A failed read and an empty result both show the same message. For example, a
                ' description matching exactly one row fills _drDados directly and opens no grid.
                If GenericSql.GenericReadSql(dtDados, cmdGeneric, "Pesquisa", Nothing, True) AndAlso dtDados.Rows.Count > 0 Then
                    If dtDados.Rows.Count = 1 Then
                        _drDados = dtDados.Rows(0)

                    Else
                        _drDados = _FormbrowsePrd.BrowseTable(dtDados, sTitulo, _sTipo, False, False, False, True, True, False, False)

                    End If

                    ' If the grid returns Nothing, Pesquisa stays False and F12 keeps the form
                    ' open.
                    If _drDados IsNot Nothing Then Pesquisa = True

                Else
                    MessageBox.Show(Me, "Não Existem Dados Para Essa Pesquisa !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Pesquisa", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Any error is shown to the user and the search counts as failed.
            Pesquisa = False

        End Try
    End Function

    Private Sub Sair()
        Try
            ' Any exception from Close is discarded.
            Me.Close()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub DescricaoTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles DescricaoTextBox.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    ' Pressing Enter in the text box runs the same path as F12.
                    Call F12Button_Click(sender, New System.EventArgs)
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DescricaoTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormPesquisa_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                ' The F9 and F12 keys mirror their buttons.
                Case Keys.F9
                    Call F9Button_Click(sender, New System.EventArgs)
                Case Keys.F12
                    Call F12Button_Click(sender, New System.EventArgs)
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPesquisa_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
