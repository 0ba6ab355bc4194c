' Shows a dialog for choosing which PBM entries apply (all of them, none, or a checked subset) and
' leaves the choice in the public _sCodPbm field for the caller to read once the form closes. On
' load the form ticks the "all" box, builds the grid columns and fills the grid with every active
' TB_PBM row, each one pre-checked. The "all" box turns both radio buttons on or off and then runs
' their handlers, so the grid's enabled state and check marks follow whichever option is active.
' F12 builds the result and closes the form. F9 closes it, asking first unless "all" is ticked.
Option Explicit On

Imports System.Windows.Forms

Public Class FormPBM
    '
    Dim _oAdo As New Conexao.ADOSeven.GenericSql()
    ''' <summary>
    ''' Its connection is assigned in FormPBM_Load and its text in Preenche, so Preenche must run
    ''' after the load step has set the connection.
    ''' </summary>
    Dim _oCommand As New Conexao.GenericCommand()
    '
    Public _sCodPbm As String
    '
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click

        Try

            ' Confirmation is asked only when the user has moved away from "all". Answering No
            ' returns focus to that box and keeps the form open.
            If Not TodasCheckBox.Checked Then

                If MessageBox.Show(Me, "Ignora Alterações ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    TodasCheckBox.Select()
                    Exit Sub
                End If

            End If

            Sair()
            '
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        '
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try

            ' The F12 key calls this handler directly, so checking Enabled stops repeated presses
            ' from acting while a selection is being processed. The button is turned back on only
            ' when no row is checked.
            If (F12Button.Enabled) Then

                F12Button.Enabled = False
                ' Reset so that a value from an earlier attempt does not carry over.
                _sCodPbm = String.Empty

                If Not TodasCheckBox.Checked Then

                    If ComRadioButton.Checked AndAlso PBMDataGridView.Rows.Count > 0 Then

                        For iRow As Integer = 0 To PBMDataGridView.Rows.Count - 1

                            If CBool(PBMDataGridView.Rows(iRow).Cells("CHK").Value) Then

                                ' The separator goes before every code except the first.
                                If String.Equals(_sCodPbm, String.Empty) = False Then
                                    _sCodPbm += ";"
                                End If

                                _sCodPbm &= PBMDataGridView.Rows(iRow).Cells("COD_PBM").Value

                            End If

                        Next

                        If String.Equals(_sCodPbm, String.Empty) Then

                            MessageBox.Show(Me, "É Necessário Selecionar um PBM !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            PBMDataGridView.Focus()
                            ' Row 0 exists here because the outer condition required at least one
                            ' row.
                            PBMDataGridView.Rows.Item(0).Selected = True
                            F12Button.Enabled = True
                            Exit Sub

                        End If


                    ElseIf SemRadioButton.Checked Then

                        ' Appending to the reset empty string yields exactly "SEMPBM".
                        _sCodPbm += "SEMPBM"

                    End If

                End If

                Sair()

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        '
    End Sub

    Private Sub SemRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles SemRadioButton.CheckedChanged
        Try

            ' While "all" is ticked both radios are disabled, so this handler does nothing and the
            ' grid keeps its current state.
            If SemRadioButton.Enabled Then

                Dim bCheck As Boolean = SemRadioButton.Checked
                PBMDataGridView.Enabled = Not bCheck

                If bCheck Then
                    ' Not bCheck is False here, so choosing "none" clears every check mark.
                    StatusCHKGrid(Not bCheck)
                End If

            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro SemRadioButton_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ComRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles ComRadioButton.CheckedChanged
        Try

            If ComRadioButton.Enabled Then

                Dim bCheck As Boolean = ComRadioButton.Checked
                PBMDataGridView.Enabled = bCheck

                If PBMDataGridView.Enabled AndAlso PBMDataGridView.Rows.Count >= 1 Then
                    PBMDataGridView.Focus()
                    PBMDataGridView.Rows.Item(0).Selected = True
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ComRadioButton_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub TodosCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles TodasCheckBox.CheckedChanged
        Try

            Dim bCheck As Boolean = TodasCheckBox.Checked
            ComRadioButton.Enabled = Not bCheck
            SemRadioButton.Enabled = Not bCheck
            ' Called directly so the grid's enabled state matches the radio selection once the
            ' radios are enabled again.
            ComRadioButton_CheckedChanged(sender, New EventArgs)
            SemRadioButton_CheckedChanged(sender, New EventArgs)

            If bCheck Then
                ' Ticking "all" re-checks every row. Unticking it leaves the marks as they are.
                StatusCHKGrid(bCheck)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TodosCheckBox_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Column order matters: COD_PBM is hidden, DSC_PBM is shown, and CHK ends up at index 2, which
    ''' PBMDataGridView_CellContentClick tests for.
    ''' </summary>
    Private Sub Desenhar()
        Dim CHK As New DataGridViewCheckBoxColumn()
        CHK.Name = "CHK"
        CHK.HeaderText = ""
        CHK.Width = "20"

        Try

            With PBMDataGridView
                .Columns.Clear()

                .Columns.Add("COD_PBM", "Código")
                .Columns("COD_PBM").Visible = False

                .Columns.Add("DSC_PBM", "Descrição")
                .Columns("DSC_PBM").Visible = True
                .Columns("DSC_PBM").Width = 220

                .Columns.Add(CHK)

            End With

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormPBM_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            ' Set before the grid is built, so the radios are already disabled when the empty grid
            ' is filled.
            TodasCheckBox.Checked = True

            'Determino a Conlexão com o Banco de Dados
            _oCommand.Connection = Conexao.GenericCommand.GenericConnection

            '---------------------------
            'Chamo os Metodos de Montagem
            Desenhar()
            Preenche()
            '---------------------------

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPBM_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormPBM_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try

            Select Case e.KeyValue

                Case Keys.F9
                    F9Button_Click(sender, New EventArgs)

                Case Keys.F12
                    F12Button_Click(sender, New EventArgs)

            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPBM_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub PBMDataGridView_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles PBMDataGridView.CellContentClick

        Try

            If (PBMDataGridView.RowCount > 0 AndAlso PBMDataGridView.Enabled) Then

                Dim iLinhaAtiva As Integer = PBMDataGridView.CurrentRow.Index

                ' Index 2 is the CHK column added in Desenhar. Clicking it flips the current row's
                ' mark.
                If (iLinhaAtiva >= 0 AndAlso PBMDataGridView.CurrentCell.ColumnIndex = 2) Then
                    PBMDataGridView.Rows(iLinhaAtiva).Cells("CHK").Value = Not PBMDataGridView.Rows(iLinhaAtiva).Cells("CHK").Value
                    PBMDataGridView.Select()
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PBMDataGridView_CellContentClick", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Preenche()

        Dim TBpbm As New DataTable
        Dim bEnable As Boolean = False

        Try

            ' The grid is enabled while rows are added, and the Finally block restores its earlier
            ' state even if the query fails.
            bEnable = PBMDataGridView.Enabled

            If Not bEnable Then
                PBMDataGridView.Enabled = True
            End If

            _oCommand.CommandText = " SELECT DISTINCT COD_PBM, DSC_PBM, STATUS_PBM FROM TB_PBM WHERE STATUS_PBM ='A'"

            ' Rows are added only when the read reports success and returns at least one row. Code
            ' and description are uppercased, and the third value pre-checks each row.
            If _oAdo.GenericReadSql(TBpbm, _oCommand, "PBM", Nothing, True) AndAlso TBpbm.Rows.Count > 0 Then

                For iRow As Integer = 0 To TBpbm.Rows.Count - 1

                    With TBpbm.Rows(iRow)
                        PBMDataGridView.Rows.Add(.Item("COD_PBM").ToString.ToUpper, _
                                                 .Item("DSC_PBM").ToString.ToUpper, _
                                                 True)

                    End With

                Next

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Preenche", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            PBMDataGridView.Enabled = bEnable
        End Try

    End Sub

    Private Sub Sair()
        Try

            ' Closing the form is what hands _sCodPbm back to the caller.
            Me.Close()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub StatusCHKGrid(bStatus As Boolean)
        Try

            For iRow = 0 To PBMDataGridView.Rows.Count - 1
                _PBMDataGridView.Rows(iRow).Cells("CHK").Value = bStatus
            Next

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro StatusCHKGrid", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
