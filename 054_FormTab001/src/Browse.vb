' Shows a DataTable in a grid so the user can pick a row with Enter or cancel with Escape. The
' picked row is reported through public fields. _sTipo selects the layout when the form loads: "A"
' builds fixed product columns and copies rows by hand, while an empty value binds the table and
' relabels the columns named in _lColuna/_lCampos. Pesquisa is a separate entry point: it binds a
' table itself, sets _bPesquisa so Load skips relabelling, shows the form modally and returns the
' chosen index. Any other _sTipo value leaves the grid unformatted.
Imports System.Drawing
Imports Auxiliares.Publicas

Public Class Browse

    Public _dtTable As DataTable
    Public _lColuna As List(Of String)
    Public _lCampos As List(Of String)
    ''' <summary>
    ''' Row picked by Enter, or -1 after Escape or a non-OK close; 0 until something sets it.
    ''' </summary>
    Public _iIndex As Integer = 0
    Public _sTipo As String = String.Empty
    ''' <summary>
    ''' Filled only in mode "A", with the table row whose COD_PRODUTO equals the selected grid code;
    ''' otherwise stays Nothing.
    ''' </summary>
    Public _drResult As DataRow = Nothing
    ''' <summary>
    ''' Set by Pesquisa before ShowDialog, so Load leaves Pesquisa's column setup alone and Enter
    ''' matches on column 0 instead of _lCampos(0).
    ''' </summary>
    Private _bPesquisa As Boolean = False

    Private Sub BrowseTable_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Select Case _sTipo
                Case "A"
                    Desenhar(_sTipo)
                    ' Desenhar must run first, because Preenche adds rows by position into the
                    ' five columns it creates.
                    Preenche(_dtTable, _sTipo)
                Case String.Empty
                    If Not _bPesquisa Then
                        DrawGrid(PesquisaDataGridView, _dtTable, _lColuna, _lCampos)
                    End If
            End Select
        Catch ex As Exception
            ' Exceptions rethrown by Desenhar and Preenche end up here, prefixed with the method
            ' name.
            MessageBox.Show(Me, ex.Message, "Erro BrowseTable_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub BrowseTable_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Timer1.Enabled = True
    End Sub
    Private Sub Desenhar(sTipo As String)
        Try
            PesquisaDataGridView.Rows.Clear()
            PesquisaDataGridView.Columns.Clear()
            With PesquisaDataGridView
                .Columns.Add("Codigo", "Código")
                .Columns.Item("Codigo").Width = 150
                .Columns.Add("Descricao", "Descrição")
                .Columns.Item("Descricao").Width = 270
                .Columns.Add("Tributacao", "Trib.")
                .Columns.Item("Tributacao").Width = 50
                .Columns.Add("PerTrib", "%")
                .Columns.Item("PerTrib").Width = 60
                .Columns.Add("Situacao", "Sit.")
                .Columns.Item("Situacao").Width = 50
            End With
        Catch ex As Exception
            ' Rethrown with the method name prefixed so Load's message box shows where the failure
            ' happened.
            Throw New Exception("Desenhar " & vbNewLine & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Coluna and Campos are parallel lists: header Coluna(i) goes on the grid column named
    ''' Campos(i), so Campos needs at least as many entries as Coluna, each naming a bound column.
    ''' For example, Coluna {"Código","Nome"} with Campos {"ID","NOME"} gives column ID the header
    ''' "Código" at width 60, while NOME gets "Nome" and keeps its width.
    ''' </summary>
    Private Sub DrawGrid(ByRef oGrid As DataGridView, oTable As DataTable, Coluna As List(Of String), Campos As List(Of String))
        Dim Value As String
        Dim ind As Integer
        Dim fStyle As New Drawing.Font(PesquisaDataGridView.Font, Drawing.FontStyle.Bold)

        oGrid.Font = fStyle
        oGrid.DataSource = oTable

        With oGrid
            ind = 0
            For Each Value In Coluna
                .Columns.Item(Campos.Item(ind)).HeaderText = Value
                ' The comparison is case-insensitive on the label, so "Código" and "CÓDIGO" both
                ' match.
                If Value.ToUpper = "CÓDIGO" Then
                    .Columns.Item(Campos.Item(ind)).Width = 60
                ElseIf Value.ToUpper = "DESCRIÇÃO" Then
                    .Columns.Item(Campos.Item(ind)).Width = 250
                End If
                ind = ind + 1
            Next
        End With
    End Sub
    ''' <summary>
    ''' Returns the table row position of the pick, or -1 when closed without one. If an exception happens before
    ''' ShowDialog, the message is shown and 0 is returned.
    ''' </summary>
    Public Function Pesquisa(dtPesquisa As DataTable) As Integer
        Try
            PesquisaDataGridView.DataSource = dtPesquisa
            _dtTable = dtPesquisa
            _bPesquisa = True
            ' With a table of five columns, all five are hidden and then only 0 and 1 are shown
            ' again. With one column, Columns(1) throws and the catch leaves the result at 0.
            If PesquisaDataGridView.ColumnCount > 2 Then
                For X As Integer = 0 To PesquisaDataGridView.ColumnCount - 1
                    PesquisaDataGridView.Columns(X).Visible = False
                Next
            End If


            PesquisaDataGridView.Columns(0).Width = 105
            PesquisaDataGridView.Columns(0).HeaderText = "CÓDIGO"
            PesquisaDataGridView.Columns(0).Visible = True
            PesquisaDataGridView.Columns(1).Width = 200
            PesquisaDataGridView.Columns(1).HeaderText = "DESCRIÇÃO"
            PesquisaDataGridView.Columns(1).Visible = True
            Me.Size = New Size(320, 254)
            StartPosition = FormStartPosition.CenterScreen
            ' Closing by any means other than Enter, such as the window's close box, also reports
            ' -1.
            If ShowDialog() <> Windows.Forms.DialogResult.OK Then _iIndex = -1
            Pesquisa = _iIndex
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        Return Pesquisa
    End Function
    Public Sub Preenche(dtDados As DataTable, sTipo As String)
        Try
            ' Only mode "A" fills rows; the table must have the five named columns, or the rethrow
            ' reaches Load.
            If dtDados.Rows.Count > 0 Then
                Select Case sTipo
                    Case "A"
                        For X As Integer = 0 To dtDados.Rows.Count - 1
                            With dtDados.Rows.Item(X)
                                PesquisaDataGridView.Rows.Add(.Item("COD_PRODUTO").ToString,
                                                              .Item("DSC_PRODUTO").ToString,
                                                              .Item("COD_TRIBUTACAO").ToString,
                                                              objAUX.FormatDec(.Item("PER_TRIBUTACAO").ToString, 2, True),
                                                              .Item("COD_SITUACAO").ToString)
                            End With
                        Next
                End Select
            End If
        Catch ex As Exception
            Throw New Exception("Preenche " & vbNewLine & ex.Message)
        End Try
    End Sub

#Region " - Status - "
    Private Sub DataGrid_KeyDown(sender As Object, e As KeyEventArgs) Handles PesquisaDataGridView.KeyDown
        Dim index As Integer = 0
        Try
            Select Case e.KeyData
                Case Keys.Enter
                    ' This is the grid position, which can differ from the table position once the
                    ' grid is reordered (for example sorted). The branches below translate it by
                    ' matching a key value.
                    _iIndex = PesquisaDataGridView.CurrentRow.Index
                    _drResult = Nothing
                    Select Case _sTipo
                        Case "A"
                            If _iIndex <= _dtTable.Rows.Count Then
                                For X As Integer = 0 To _dtTable.Rows.Count - 1
                                    ' "CODIGO" refers to the "Codigo" column created by Desenhar.
                                    ' The loop finds the first table row with that product code.
                                    If PesquisaDataGridView.Rows.Item(_iIndex).Cells.Item("CODIGO").Value = _dtTable.Rows.Item(X).Item("COD_PRODUTO").ToString Then
                                        _drResult = _dtTable.Rows.Item(X)
                                        Exit For
                                    End If
                                Next
                                Me.DialogResult = Windows.Forms.DialogResult.OK
                                Me.Close()
                            End If
                        Case String.Empty
                            ' An index past the last table row is clamped to the last row instead
                            ' of being matched.
                            If _iIndex >= _dtTable.Rows.Count Then
                                _iIndex = _dtTable.Rows.Count - 1
                            ElseIf _iIndex >= 0 AndAlso _iIndex < _dtTable.Rows.Count Then
                                If Not _bPesquisa Then
                                    For index = 0 To _dtTable.Rows.Count - 1
                                        ' In DrawGrid mode the key is the first field in _lCampos.
                                        ' The first table row with an equal value becomes the
                                        ' result.
                                        If PesquisaDataGridView.Rows.Item(_iIndex).Cells.Item(_lCampos.Item(0)).Value = _dtTable.Rows.Item(index).Item(_lCampos.Item(0)) Then
                                            _iIndex = index
                                            Exit For
                                        End If
                                    Next
                                Else
                                    For index = 0 To _dtTable.Rows.Count - 1
                                        ' In Pesquisa mode the key is column 0, the one shown as
                                        ' CÓDIGO.
                                        If PesquisaDataGridView.Rows.Item(_iIndex).Cells.Item(0).Value = _dtTable.Rows.Item(index).Item(0) Then
                                            _iIndex = index
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                            Me.DialogResult = Windows.Forms.DialogResult.OK
                            Me.Close()
                    End Select
                Case Keys.Escape
                    ' Clearing both result fields makes a cancelled pick look the same whichever
                    ' mode opened the form.
                    _iIndex = -1
                    Me.DialogResult = Windows.Forms.DialogResult.Cancel
                    _drResult = Nothing
                    Me.Close()
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DataGrid_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

End Class
