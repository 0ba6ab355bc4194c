' Shows a checkbox grid of rows read from a database query and lets the user pick some of them. On
' load, the columns are built first and then filled one row per query result. A click or F5
' toggles the current row, and F6 sets every row at once. F12 copies the hidden codes of the
' checked rows into arrConvenio and closes the form, while F9 or Escape only close it. Both paths
' set bSair to True, and the caller reads arrConvenio and bSair after the form closes.
Imports Auxiliares.TorneRia
Imports Auxiliares.Ativos
Imports System.Windows.Forms.Control
Imports System.Windows.Forms
Imports Auxiliares.Rotinas
Imports Auxiliares.TorneRia.ApoTrace

Public Class SelCon001

    ''' <summary>
    ''' Filled only by F12_Click with one trimmed Codigo string per checked row, in grid order.
    ''' </summary>
    Public arrConvenio As New ArrayList
    ''' <summary>
    ''' Set to True just before Close on both the confirm path and the exit path.
    ''' </summary>
    Public bSair As Boolean = False
    Dim _dtConvenios As DataTable
    Dim _oAdo As New Conexao.ADOSeven.GenericSql
    Dim _oComando As Conexao.GenericCommand

    ''' <summary>
    ''' Clicking the content of any cell toggles the checkbox of the current row, not necessarily
    ''' the clicked cell.
    ''' </summary>
    Private Sub DGConvenio_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DGConvenio.CellContentClick
        Try
            Marcar()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro DGConvenio_CellContentClick", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F5_Click(sender As Object, e As EventArgs) Handles F5.Click
        Try
            Marcar()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F5_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub F6_Click(sender As Object, e As EventArgs) Handles F6.Click
        Dim bMarcar As Boolean = False
        Try
            If DGConvenio.Rows.Count > 0 Then
                ' The new state is the opposite of the first row's state, e.g. if row 0 is
                ' checked, every row becomes unchecked.
                bMarcar = Not (DGConvenio.Rows(0).Cells("chk").Value)
                For I = 0 To DGConvenio.Rows.Count - 1
                    DGConvenio.Rows(I).Cells("chk").Value = bMarcar
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F6_Click ", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub F9_Click(sender As Object, e As EventArgs) Handles F9.Click
        Try
            Sair()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F12_Click(sender As Object, e As EventArgs) Handles F12.Click
        Try
            For I = 0 To DGConvenio.Rows.Count - 1
                ' The cell value is read as a Boolean through late binding; rows start as False
                ' and are changed only by Marcar and F6.
                If DGConvenio.Rows(I).Cells("chk").Value Then
                    arrConvenio.Add(DGConvenio.Rows(I).Cells("Codigo").Value.ToString.Trim)
                End If
            Next
            arrConvenio.ToString()

            ' The flag is set before Close so it is already True when the caller regains control.
            bSair = True
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Column order chk, Empresa, Codigo must match the positional arguments of Rows.Add in
    ''' PreencheConvenio.
    ''' </summary>
    Private Sub DesenhaConvenio()
        Dim chk As New DataGridViewCheckBoxColumn
        Try
            With chk
                .TrueValue = True
                .FalseValue = False
                .Name = "chk"
                .HeaderText = ""
                ' The string "20" is converted to an integer width by implicit conversion.
                .Width = "20"
            End With

            With DGConvenio
                ' Columns are added only while the grid is empty, so a second call does not add
                ' duplicate columns once rows exist.
                If .RowCount = 0 Then
                    .Columns.Add(chk)
                    .Columns.Add("Empresa", "Empresa")
                    .Columns("Empresa").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    .Columns("Empresa").Width = 360
                    .Columns("Empresa").Visible = True

                    .Columns.Add("Codigo", "Codigo")
                    .Columns("Codigo").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    .Columns("Codigo").Width = 100
                    ' Codigo is hidden but still holds the value that F12 collects.
                    .Columns("Codigo").Visible = False

                End If
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro DesenhaConvenio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormGridConv_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The columns must exist before ListaConvenio adds rows. Each helper catches its own
            ' errors, so a failure in one still lets the other run.
            DesenhaConvenio()
            ListaConvenio()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormGridConv_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Each call creates a new table and command on the shared GenericConnection, and rows are
    ''' appended without clearing the grid first. If the read returns False or no rows, the grid
    ''' stays empty.
    ''' </summary>
    Private Sub ListaConvenio()
        Try
            _dtConvenios = New DataTable
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection

            _oComando.CommandText = TorneRia.ComandoTxt.ListaConvenio
            ' Fills _dtConvenios under the table name "Convenios".
            If _oAdo.GenericReadSql(_dtConvenios, _oComando, "Convenios") Then
                If _dtConvenios.Rows.Count > 0 Then
                    For I = 0 To _dtConvenios.Rows.Count - 1
                        PreencheConvenio(_dtConvenios.Rows(I))
                    Next
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ListaConvenio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' With no current row, CurrentRow is Nothing and the resulting exception is shown in this
    ''' method's own message box.
    ''' </summary>
    Private Sub Marcar()
        Try
            DGConvenio.Rows(DGConvenio.CurrentRow.Index).Cells("chk").Value = Not (DGConvenio.Rows(DGConvenio.CurrentRow.Index).Cells("chk").Value)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Marcar", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub PreencheConvenio(drConvenio As DataRow)
        Try
            With drConvenio
                ' NOME_FANTASIA goes to the visible Empresa column and COD_CLIENTE to the hidden
                ' Codigo column, with the row starting unchecked.
                DGConvenio.Rows.Add(False, .Item("NOME_FANTASIA").ToString, .Item("COD_CLIENTE").ToString)
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro PreencheConvenio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Sair()
        Try
            bSair = True
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Routes function keys to the same handlers as the buttons, with Escape acting like F9. F7 and
    ''' F8 are matched but do nothing.
    ''' </summary>
    Private Sub FormGridConv_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.F5
                    F5_Click(sender, New EventArgs)
                Case Keys.F6
                    F6_Click(sender, New EventArgs)
                Case Keys.F9
                    F9_Click(sender, New EventArgs)
                Case Keys.F12
                    F12_Click(sender, New EventArgs)
                Case Keys.Escape
                    Sair()
                Case Keys.F7
                Case Keys.F8
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormGridConv_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
