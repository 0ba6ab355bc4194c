' Edits the FCP percentage for each UF of one product, identified by _sCodProd, in a two-column
' grid and writes the changes back in one SQL batch. On load, the form points the shared command
' at the generic connection, builds the grid columns, then reads the saved rows into _dtFcp and
' the grid. F12 compares the grid with _dtFcp: it appends statements for every grid row that has a
' UF, and delete statements for each UF that is no longer in the grid. F9 and the F9 key close the
' form.
Option Explicit On
Option Infer Off

Imports System.Text

Public Class FormFCP
    ''' <summary>
    ''' Single command reused for every read and write; each step overwrites CommandText before it
    ''' runs.
    ''' </summary>
    Dim _oComando As New Conexao.GenericCommand

    Dim _oAdo As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' Snapshot of the rows read from the database, kept so F12 can find the UFs the user removed
    ''' from the grid.
    ''' </summary>
    Dim _dtFcp As New DataTable

    ''' <summary>
    ''' Product code placed in every generated statement, so the caller must set it before the form
    ''' loads.
    ''' </summary>
    Public _sCodProd As String = New String(String.Empty)

    ''' <summary>
    ''' Values 0 and 1 match the order in which Desenhar adds the columns, so they serve as cell
    ''' indexes.
    ''' </summary>
    Enum Colunas
        UF
        PER_FCP
    End Enum

#Region "Button"
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            ' The Enabled check blocks a second run while one is in progress, including one
            ' started from the keyboard handler.
            If F9Button.Enabled Then
                F9Button.Enabled = False

                Sair()

                F9Button.Enabled = True
            End If
        Catch ex As Exception
            F9Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim _sSql As New StringBuilder
        Dim _dtLojas As New DataTable
        Try
            If F12Button.Enabled Then
                F12Button.Enabled = False

                ' The store list is loaded first because each removed UF produces one Deletado
                ' statement per store.
                _oComando.CommandText = CommandProduto.Lojas
                _oAdo.GenericReadSql(_dtLojas, _oComando, "Loja", Nothing, True)

                If FCPDataGridView.RowCount > 0 Then
                    For d As Integer = 0 To FCPDataGridView.RowCount - 1
                        With FCPDataGridView.Rows(d)

                            ' Rows whose UF cell is Nothing or empty, such as the grid's blank new
                            ' row, are skipped and add nothing to the batch.
                            If FCPDataGridView.Rows(d).Cells(0).Value IsNot Nothing Then
                                If FCPDataGridView.Rows(d).Cells(0).Value <> String.Empty Then

                                    _sSql.Append(CommandProduto.Insert_FDP(_sCodProd, .Cells(Colunas.UF).Value, .Cells(Colunas.PER_FCP).Value))
                                End If
                            End If
                        End With
                    Next
                End If

                If _dtFcp.Rows.Count > 0 Then
                    Dim _bExcluir As Boolean

                    For f As Integer = 0 To _dtFcp.Rows.Count - 1
                        _bExcluir = True

                        ' Linear search of the grid for this UF; a single match keeps the row, so
                        ' only UFs missing from every grid row are removed.
                        For g As Integer = 0 To FCPDataGridView.Rows.Count - 1
                            If _dtFcp.Rows(f).Item("UF").ToString = FCPDataGridView.Rows(g).Cells(Colunas.UF).Value Then
                                _bExcluir = False
                                Exit For
                            End If
                        Next

                        If _bExcluir Then
                            _sSql.AppendLine(CommandProduto.DeletaFcp(_sCodProd, _dtFcp.Rows(f).Item("UF").ToString))

                            If _dtLojas.Rows.Count > 0 Then
                                For l As Integer = 0 To _dtLojas.Rows.Count - 1

                                    ' With two removed UFs and three stores, this yields two
                                    ' DeletaFcp statements plus six Deletado statements; f is the
                                    ' row's position in _dtFcp.
                                    _sSql.AppendLine(CommandProduto.Deletado(_sCodProd, "H", _dtFcp.Rows(f).Item("UF").ToString, _dtLojas.Rows(l)("COD_LOJA").ToString, f, "FCP_UF"))
                                Next
                            End If
                        End If
                    Next
                End If

                ' When no grid row has a UF and nothing was removed, no database call is made.
                If _sSql.ToString <> String.Empty Then
                    _oComando.CommandText = _sSql.ToString
                    _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                End If

                F12Button.Enabled = True
            End If
        Catch ex As Exception
            ' Re-enabled on failure so the user can try the save again.
            F12Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Fills a throwaway ComboBox through FillCombo only to copy its items into the list that
    ''' becomes the UF column's DataSource.
    ''' </summary>
    Private Sub Desenhar()
        Dim _cColunaCombo As New DataGridViewComboBoxColumn
        Dim _cmbCombo As New ComboBox
        Dim _oList As New List(Of String)

        Try
            Almevik.ProPublicas.FillCombo(_cmbCombo, "UF", True, "", Nothing)

            _oList = New List(Of String)
            _oList.Add("") 'precisa ser assim para poder deixar em branco

            For z As Integer = 0 To _cmbCombo.Items.Count - 1
                ' Items are uppercased, so a loaded UF must match one of these entries exactly,
                ' including case, for the combo cell to accept it.
                _oList.Add(_cmbCombo.Items(z).ToString.ToUpper)
            Next

            With _cColunaCombo
                .Name = "UF"
                .HeaderText = "UF"
                .Width = 80

                .CellTemplate = New DataGridViewComboBoxCell
                ' With DisplayStyle Nothing, the cell looks like plain text and shows its
                ' drop-down only while it is being edited.
                .DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                .DataSource = _oList

                FCPDataGridView.Columns.Add(_cColunaCombo)

                FCPDataGridView.Columns.Add("PER_FCP", "FCP %")
                FCPDataGridView.Columns("PER_FCP").ValueType = GetType(Decimal)
                FCPDataGridView.Columns("PER_FCP").Width = 90
                FCPDataGridView.Columns("PER_FCP").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            End With

        Catch ex As Exception
            ' Rethrown with a prefix so FormFCP_Load shows the message together with its origin.
            Throw New Exception("Erro Desenhar" & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub FormFCP_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The connection must be set before Preencher runs its query.
            _oComando.Connection = Conexao.GenericCommand.GenericConnection

            ' The columns must exist before Preencher calls Rows.Add with a two-value array.
            Desenhar()

            Preencher()
            FCPDataGridView.Select()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormFCP_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Preencher()
        Try
            ' A fresh table replaces the previous snapshot, so F12 compares against the most
            ' recent read.
            _dtFcp = New DataTable
            _oComando.CommandText = CommandProduto.SelectFcp(_sCodProd, String.Empty)

            If _oAdo.GenericReadSql(_dtFcp, _oComando, "FCP", Nothing, True) AndAlso _dtFcp.Rows.Count > 0 Then
                For a As Integer = 0 To _dtFcp.Rows.Count - 1
                    With _dtFcp.Rows(a)
                        ' The percentage is formatted to two decimals as text for display.
                        FCPDataGridView.Rows.Add(New Object() {.Item("UF").ToString, Auxiliares.Publicas.objAUX.FormatDec(CStr(.Item("PER_FCP")), 2, True)})
                    End With
                Next
            End If
        Catch ex As Exception
            Throw New Exception("Erro Preencher" & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            Throw New Exception("Erro Sair" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Works on the current cell instead of e, and runs the value through FormatVal.Valor in a
    ''' temporary TextBox to normalise it to two decimals.
    ''' </summary>
    Private Sub FCPDataGridView_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles FCPDataGridView.CellValidated
        Dim _mskText As New TextBox
        Dim _iCol As Integer
        Dim _iLin As Integer

        Try
            If FCPDataGridView.RowCount > 0 Then
                _iCol = FCPDataGridView.CurrentCell.ColumnIndex()
                _iLin = FCPDataGridView.CurrentRow.Index

                'Porcentagem FCP
                If _iCol = Colunas.PER_FCP Then
                    _mskText.Text = CStr(FCPDataGridView.Rows(_iLin).Cells(_iCol).Value)
                    Auxiliares.FormatVal.Valor(Nothing, _mskText, True, 2)
                    FCPDataGridView.Rows(_iLin).Cells(_iCol).Value = _mskText.Text
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FCPDataGridView_CellValidated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FCPDataGridView_KeyPress(sender As Object, e As KeyPressEventArgs) Handles FCPDataGridView.KeyPress
        Dim _mskText As New TextBox
        Dim _iCol As Integer
        Dim _iLin As Integer

        Try
            If FCPDataGridView.RowCount > 0 Then
                _iCol = FCPDataGridView.CurrentCell.ColumnIndex()
                _iLin = FCPDataGridView.CurrentRow.Index

                'porcentagem FCP
                If _iCol = Colunas.PER_FCP Then
                    _mskText.Text = CStr(FCPDataGridView.Rows(_iLin).Cells(_iCol).Value)
                    ' Unlike the validation handler, this passes the key event so the helper can
                    ' act on the typed character before the text is written back.
                    Auxiliares.FormatVal.Valor(e, _mskText, False, 2)
                    FCPDataGridView.Rows(_iLin).Cells(_iCol).Value = _mskText.Text
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FCPDataGridView_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormFCP_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            Select Case e.KeyValue
                ' 120 is the numeric value of Keys.F9.
                Case 120 'F9
                    F9Button_Click(sender, New EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormFCP_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
