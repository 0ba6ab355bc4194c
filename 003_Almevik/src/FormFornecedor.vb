' Lets the user tick suppliers from a table the caller fills in _dtFor before the form loads, then
' hands the ticked codes back. On load the grid columns are built and each table row is copied in
' unticked. F5, a click in the checkbox column or Enter toggles the current row, and F6 sets every
' row at once, all through Seleciona. F12 (or Enter) gathers the codes of ticked rows into
' _sCodFor and closes with _bF9 False, while F9 closes with _bF9 True; the caller reads both after
' the form closes.
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports Auxiliares.GetDado
Imports Auxiliares.Padrao
Imports Auxiliares

Public Class FormFornecedor
    ''' <summary>
    ''' Receives the COD_FORNECEDOR value of each ticked row when F12 confirms; code here only
    ''' appends to it and never clears it.
    ''' </summary>
    Public _sCodFor As New List(Of String)
    ''' <summary>The customer whose register opened the picker (Alt+F of 040 FormCli001).</summary>
    Public _sCodCli As String = String.Empty
    ''' <summary>
    ''' True means the picker was left without confirming; it starts True so any close other than
    ''' F12 reads as cancelled, and only Sair changes it.
    ''' </summary>
    Public _bF9 As Boolean = True
    ''' <summary>
    ''' Input set before Load; it must have COD_FORNECEDOR and DSC_FANTASIA columns, since Preenche
    ''' reads both by name for every row.
    ''' </summary>
    Public _dtFor As New DataTable
    ''' <summary>
    ''' Index of the checkbox column, which Desenhar adds third after the code and description
    ''' columns; changing that add order breaks the click test.
    ''' </summary>
    Dim iCheck As Integer = 2

    Private Sub FornecedorDataGridView_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles FornecedorDataGridView.CellContentClick
        Try

            If FornecedorDataGridView.Rows.Count > 0 Then
                ' EditMode is EditProgrammatically and the grid ReadOnly (Mono's check box cell otherwise
                ' toggles itself and commits that over Seleciona's value), so a click never toggles the
                ' box by itself; only clicks in the checkbox column toggle the current row here.
                If FornecedorDataGridView.CurrentCell.ColumnIndex = iCheck Then

                    Seleciona(False)
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F5Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F5Button_Click(sender As Object, e As EventArgs) Handles F5Button.Click
        Try
            ' The Enabled test lets the handler run one call at a time, including when the F5 key
            ' calls it directly from the form's KeyDown.
            If F5Button.Enabled Then

                F5Button.Enabled = False
                Seleciona(False)
                F5Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F5Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F6Button_Click(sender As Object, e As EventArgs) Handles F6Button.Click
        Try

            If F6Button.Enabled Then

                F6Button.Enabled = False
                Seleciona(True)
                F6Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F6Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try

            If F9Button.Enabled Then

                F9Button.Enabled = False
                ' Cancels: closes with _bF9 True and leaves _sCodFor untouched.
                Sair(True)
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try

            If F12Button.Enabled Then

                F12Button.Enabled = False
                Dim Row As DataGridViewRow
                ' Walks every row in grid order, so codes land in _sCodFor in the order shown;
                ' with nothing ticked the list gains nothing, but the form still closes as
                ' confirmed.
                For Each Row In FornecedorDataGridView.Rows
                    If CBool(Row.Cells("CHECK").Value) Then
                        _sCodFor.Add(CStr(Row.Cells("COD_FORNECEDOR").Value))
                    End If
                Next Row
                Sair(False)
                F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the columns from scratch; the add order gives index 0 code, 1 description and 2
    ''' check, which both Preenche's Rows.Add values and iCheck depend on.
    ''' </summary>
    Private Sub Desenhar()
        Dim Column As New DataGridViewCheckBoxColumn
        Try

            Column.Name = "check"
            Column.HeaderText = ""
            Column.TrueValue = True
            Column.FalseValue = False
            Column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
            Column.Width = 20

            FornecedorDataGridView.Columns.Clear()
            FornecedorDataGridView.Rows.Clear()

            FornecedorDataGridView.Columns.Add("COD_FORNECEDOR", "Código")
            FornecedorDataGridView.Columns("COD_FORNECEDOR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
            FornecedorDataGridView.Columns("COD_FORNECEDOR").Width = 107

            FornecedorDataGridView.Columns.Add("DSC_FANTASIA", "Descrição")
            FornecedorDataGridView.Columns("DSC_FANTASIA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
            FornecedorDataGridView.Columns("DSC_FANTASIA").Width = 300

            FornecedorDataGridView.Columns.Add(Column)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub FormFornecedor_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try

            Preenche()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormFornecedor_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Preenche()
        Try

            Desenhar()

            ' An empty table leaves the grid with its columns and no rows.
            If _dtFor.Rows.Count > 0 Then
                Dim DR As DataRow
                For Each DR In _dtFor.Rows
                    ' Values are placed by position, so they must follow the column order Desenhar
                    ' set; every row starts unticked.
                    FornecedorDataGridView.Rows.Add(DR("COD_FORNECEDOR"), DR("DSC_FANTASIA"), False)
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Preenche", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Seleciona(ByVal bTodos As Boolean)
        Dim iRow As Integer = -1
        Dim bSelecao As Boolean = False
        Try

            ' Select-all follows the first row only: if the first row is ticked, every row becomes
            ' unticked, and if it is unticked, every row becomes ticked, whatever the other rows
            ' hold. On an empty grid Rows(0) throws and the catch shows the message instead.
            If bTodos Then
                bSelecao = CBool(Not FornecedorDataGridView.Rows(0).Cells("CHECK").Value)
                For i As Integer = 0 To FornecedorDataGridView.Rows.Count - 1
                    FornecedorDataGridView.Rows(i).Cells("CHECK").Value = bSelecao
                Next
            Else
                ' Toggles only the row holding the current cell.
                iRow = FornecedorDataGridView.CurrentRow.Index
                bSelecao = CBool(FornecedorDataGridView.Rows(iRow).Cells("CHECK").Value)
                FornecedorDataGridView.Rows(iRow).Cells("CHECK").Value = Not bSelecao
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Seleciona", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Sair(ByVal bSair As Boolean)
        Try

            ' Set before Close so the flag already holds its final value when the form closes and
            ' the caller reads it.
            _bF9 = bSair
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormFornecedor_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try

            ' Function keys forward to the button handlers, so keyboard and mouse go through the
            ' same Enabled guards; F7 and F8 are matched but do nothing.
            Select Case e.KeyValue
                Case Keys.F5
                    F5Button_Click(sender, New System.EventArgs)
                Case Keys.F6
                    F6Button_Click(sender, New System.EventArgs)
                Case Keys.F9
                    F9Button_Click(sender, New System.EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New System.EventArgs)
                Case Keys.F7

                Case Keys.F8

            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormFornecedor_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FornecedorDataGridView_KeyDown(sender As Object, e As KeyEventArgs) Handles FornecedorDataGridView.KeyDown
        Try
            ' Enter toggles the current row and then confirms. For example, with row A already
            ' ticked, Enter on unticked row B returns A and B, while Enter on ticked row B unticks
            ' it and returns only A.
            If e.KeyValue = Keys.Enter Then
                If FornecedorDataGridView.Rows.Count > 0 Then
                    Seleciona(False)

                    F12Button_Click(sender, New System.EventArgs)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FornecedorDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
