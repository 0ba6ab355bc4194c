' Lets the user split a requested quantity of one product across its stock lots and returns the
' chosen lots to the caller. On load the form checks the database, reads the lots for _sCodProd,
' builds the grid and the _dtLote table with DesenhaGrid, and fills one grid row per lot. The user
' types quantities in the Atendido column: KeyPress formats each keystroke, CellLeave normalises
' the text, and CellValidated caps it at the lot quantity. F12 copies the lots with a positive
' quantity into _dtLote and closes only when their total equals _dQtd. F9 closes at once; _bF9
' records which of the two closed the form.
Imports Almevik.ProPublicas
Imports Auxiliares.Publicas
Imports Auxiliares.Auxiliar
Imports Conexao.Util
Public Class FormLote

    ''' <summary>
    ''' Grid column indices, in the order DesenhaGrid adds the columns (NRO_LOTE is 0, QTD_ATENDIDO
    ''' is 4); Load and CellValidated index cells by these values, so the two orders must stay in
    ''' step.
    ''' </summary>
    Public Enum Coluna
        NRO_LOTE
        QTD_LOTE
        DTA_FABRICACAO
        DTA_VENCIMENTO
        QTD_ATENDIDO
    End Enum
    ''' <summary>
    ''' Product code set by the caller before showing the form; Load uses it to query the lots, and
    ''' F12 writes it into the COD_PRODUTO column of each returned row.
    ''' </summary>
    Public _sCodProd As String = New String(String.Empty)
    ''' <summary>
    ''' Result table for the caller, created in DesenhaGrid; it has the grid's columns plus a
    ''' leading COD_PRODUTO column.
    ''' </summary>
    Public _dtLote As DataTable
    ''' <summary>
    ''' True when the form was closed through F9, False when F12 closed it after the totals matched.
    ''' </summary>
    Public _bF9 As Boolean
    ''' <summary>
    ''' Total quantity the chosen lots must add up to; F12 compares the sum of the Atendido column
    ''' against it.
    ''' </summary>
    Public _dQtd As Decimal

    Private _oAdo As New Conexao.ADOSeven.GenericSql
    Private _oComando As New Conexao.GenericCommand
    Private _oData As New Auxiliares.Data
    Private _oMsg As New Auxiliares.FrmShowAlert
    ''' <summary>
    ''' Caret position inside the quantity text being typed, kept between KeyPress events and reset
    ''' to 0 by CellLeave.
    ''' </summary>
    Private _iPosicao As Integer

    ''' <summary>
    ''' Closes without checking quantities, setting _bF9 to True.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            ' Disabling the button while it runs stops a second call, such as a repeated F9 from
            ' KeyDown, from re-entering.
            If Not Me.F9Button.Enabled Then Exit Sub
            Me.F9Button.Enabled = False
            Sair(True)
            Me.F9Button.Enabled = True
        Catch ex As Exception
            Me.F9Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Collects every lot with a positive Atendido value into _dtLote and closes only when the
    ''' total equals _dQtd exactly.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim sQtd As Decimal
        Try
            If Not Me.F12Button.Enabled Then Exit Sub
            Me.F12Button.Enabled = False
            ' Rows are cleared first so that pressing F12 again after a mismatch does not
            ' duplicate lots; after a mismatch the form stays open and _dtLote still holds the
            ' rows from that attempt.
            If _dtLote IsNot Nothing Then _dtLote.Rows.Clear()
            For i = 0 To Me.LoteDataGridView.RowCount - 1
                With Me.LoteDataGridView.Rows(i)
                    If .Cells("QTD_ATENDIDO").Value > 0 Then
                        sQtd += .Cells("QTD_ATENDIDO").Value
                        _dtLote.Rows.Add(_sCodProd, .Cells("NRO_LOTE").Value, .Cells("QTD_LOTE").Value, _oData.CToS(.Cells("DTA_FABRICACAO").Value), _oData.CToS(.Cells("DTA_VENCIMENTO").Value), .Cells("QTD_ATENDIDO").Value)
                    End If
                End With
            Next
            ' Example: with _dQtd = 10, lots of 4 and 6 sum to 10 and the form closes; 4 and 5
            ' give 9 and only the "menor" warning is shown.
            If (sQtd > _dQtd) Then
                MessageBox.Show(Me, "Quantidade Maior Que Solicitado!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf (sQtd < _dQtd) Then
                MessageBox.Show(Me, "Quantidade Menor Que Solicitado!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                Sair(False)
            End If
            Me.F12Button.Enabled = True
        Catch ex As Exception
            Me.F12Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the columns of both the result table and the grid; the grid columns are added in the
    ''' order that the Coluna enum relies on.
    ''' </summary>
    Private Sub DesenhaGrid()
        Try
            _dtLote = New DataTable
            _dtLote.Columns.Add("COD_PRODUTO")
            _dtLote.Columns.Add("NRO_LOTE")
            _dtLote.Columns.Add("QTD_LOTE")
            ' Quantity columns are typed Decimal in both the table and the grid, while the date
            ' columns keep the default type.
            _dtLote.Columns("QTD_LOTE").DataType = GetType(Decimal)
            _dtLote.Columns.Add("DTA_FABRICACAO")
            _dtLote.Columns.Add("DTA_VENCIMENTO")
            _dtLote.Columns.Add("QTD_ATENDIDO")
            _dtLote.Columns("QTD_ATENDIDO").DataType = GetType(Decimal)
            With Me.LoteDataGridView
                .Columns.Add("NRO_LOTE", "Lote")
                .Columns("NRO_LOTE").Width = 100
                .Columns.Add("QTD_LOTE", "Qtde")
                .Columns("QTD_LOTE").ValueType = GetType(Decimal)
                .Columns("QTD_LOTE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("QTD_LOTE").Width = 100
                .Columns.Add("DTA_FABRICACAO", "Fab.")
                .Columns("DTA_FABRICACAO").Width = 100
                .Columns.Add("DTA_VENCIMENTO", "Venc.")
                .Columns("DTA_VENCIMENTO").Width = 100
                .Columns.Add("QTD_ATENDIDO", "Atendido")
                .Columns("QTD_ATENDIDO").ValueType = GetType(Decimal)
                .Columns("QTD_ATENDIDO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("QTD_ATENDIDO").Width = 100
            End With
        Catch ex As Exception
            Throw New Exception("Erro DesenhaGrid" & vbNewLine & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Shows a progress alert, checks the database, reads the product's lots and fills the grid;
    ''' the grid and _dtLote are only built when at least one lot is returned.
    ''' </summary>
    Private Sub FormLote_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim AdmServer = New Server
        Dim dtLote As New DataTable
        Try

            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Verificando Banco"
            _oMsg.Show(Me)
            _oMsg.Refresh()

            If VerDadosInicial(Me, AdmServer, _oComando.Connection) Then
                _oMsg.lblMSG.Text = "Verificando Lote"
                _oMsg.Refresh()
                _oComando.CommandText = ClassComando.Lote(sCodLoja, _sCodProd, String.Empty)
                If _oAdo.GenericReadSql(dtLote, _oComando, "LOTE") Then
                    If dtLote.Rows.Count > 0 Then
                        DesenhaGrid()
                        With Me.LoteDataGridView
                            For Each dr As DataRow In dtLote.Rows
                                _oMsg.Refresh()
                                ' The lot quantity comes from the QTA_LOTE field of the query, and
                                ' every row starts with an Atendido value of zero formatted to
                                ' iCasasQtd decimal places.
                                .Rows.Add(dr("NRO_LOTE").ToString, Auxiliares.Publicas.objAUX.FormatDec(dr("QTA_LOTE"), iCasasQtd), _
                                          _oData.DToC(dr("DTA_FABRICACAO")), _oData.DToC(dr("DTA_VENCIMENTO")), Auxiliares.Publicas.objAUX.FormatDec("0", iCasasQtd))

                                ' Lots whose expiry date falls before the company's billing date
                                ' are shown in bold red, and KeyPress refuses typing in those
                                ' rows.
                                If dr("DTA_VENCIMENTO") < drEmpresa.Item("dta_faturamento") Then
                                    .Rows(.Rows.Count - 1).DefaultCellStyle.ForeColor = Color.Red
                                    .Rows(.Rows.Count - 1).DefaultCellStyle.Font = New Font(.Font.Name, .Font.Size, FontStyle.Bold)
                                End If
                            Next
                            FechaShow(_oMsg)
                            Me.LoteDataGridView.Select()
                            ' Places the cursor on the Atendido cell of the first lot so the user
                            ' can start typing at once.
                            .CurrentCell = .Rows(0).Cells(Coluna.QTD_ATENDIDO)
                        End With
                    End If
                End If
            End If

        Catch ex As Exception
            ' The alert is closed both here and in Finally, so it is closed whether or not loading
            ' fails.
            FechaShow(_oMsg)
            MessageBox.Show(Me, ex.Message, "Erro FormLote_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            FechaShow(_oMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Stores how the form was closed before closing it, so the caller can read _bF9 afterwards.
    ''' </summary>
    Private Sub Sair(bF9 As Boolean)
        Try
            _bF9 = bF9
            Me.Close()
        Catch ex As Exception
            Throw New Exception("Erro Sair" & vbNewLine & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Maps the F9 and F12 keys to the same handlers as the buttons.
    ''' </summary>
    Private Sub FormLote_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F9 : Call F9Button_Click(sender, New EventArgs)
                Case Keys.F12 : Call F12Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormLote_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Edits the Atendido cell one keystroke at a time: the current value is copied into a scratch
    ''' TextBox with the caret at _iPosicao, FormatVal.Valor applies the key, and the result is
    ''' written back to the cell.
    ''' </summary>
    Private Sub LoteDataGridView_KeyPress(sender As Object, e As KeyPressEventArgs) Handles LoteDataGridView.KeyPress
        Dim tx As New TextBox
        Dim iColuna As Integer

        Try


            With Me.LoteDataGridView
                Dim iLinha As Integer = .CurrentRow.Index
                iColuna = .CurrentCell.ColumnIndex
                If iLinha >= 0 Then
                    If iColuna > 0 Then
                        If iColuna = Coluna.QTD_ATENDIDO Then

                            ' Any key that is neither a digit nor a control key is swallowed here,
                            ' before it reaches the formatter.
                            If Not Char.IsNumber(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
                                e.Handled = True
                                Exit Try
                            End If

                            ' Rows of expired lots are marked red in Load, and that colour is what
                            ' blocks editing them.
                            If .CurrentRow.DefaultCellStyle.ForeColor = Color.Red Then
                                e.Handled = True
                                Exit Try
                            End If

                            tx.Text = CStr(.CurrentRow.Cells(.CurrentCell.ColumnIndex).Value)
                            ' At position 0 the whole text is selected, so the first digit
                            ' replaces the preset zero instead of being added to it.
                            If _iPosicao = 0 Then tx.SelectAll()
                            tx.SelectionStart = _iPosicao
                            Auxiliares.FormatVal.Valor(e, tx, False, iCasasQtd)

                            .CurrentRow.Cells(.CurrentCell.ColumnIndex).Value = tx.Text

                            .RefreshEdit()

                            ' Backspace moves the tracked caret back by one and a digit moves it
                            ' forward; the position is then kept from going below zero.
                            If e.KeyChar = ChrW(Keys.Back) Then
                                _iPosicao -= 1
                            ElseIf Char.IsNumber(e.KeyChar) OrElse e.KeyChar = "," Then
                                _iPosicao += 1
                            End If

                            If _iPosicao < 0 Then _iPosicao = 0
                        End If
                    End If
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LoteDataGridView_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Stops a lot from being given more than it holds: if Atendido exceeds the lot quantity, a
    ''' warning is shown and the cell is reset to zero.
    ''' </summary>
    Private Sub LoteDataGridView_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles LoteDataGridView.CellValidated
        Try
            With Me.LoteDataGridView
                Dim iLinha As Integer = .CurrentRow.Index
                Dim iColuna As Integer = .CurrentCell.ColumnIndex
                If iLinha >= 0 Then
                    If iColuna > 0 Then
                        If iColuna = Coluna.QTD_ATENDIDO Then
                            With .Rows(iLinha)
                                ' Example: a lot of 5 with 7 typed fails the check and goes back
                                ' to zero, while 5 passes because only a strictly greater value is
                                ' rejected.
                                If Convert.ToDecimal(.Cells(Coluna.QTD_LOTE).Value) < Convert.ToDecimal(.Cells(Coluna.QTD_ATENDIDO).Value) Then
                                    MessageBox.Show(Me, "Quantidade Inválida!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    .Cells(Coluna.QTD_ATENDIDO).Value = Auxiliares.Publicas.objAUX.FormatDec("0", iCasasQtd)
                                End If
                            End With
                        End If
                    End If
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LoteDataGridView_CellValidated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' On leaving an Atendido cell, its text is reformatted as a final value so that F12 and
    ''' CellValidated see a consistently formatted number.
    ''' </summary>
    Private Sub LoteDataGridView_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles LoteDataGridView.CellLeave
        Dim tx As New TextBox
        Dim iLinha, iColuna As Integer

        Try
            iLinha = LoteDataGridView.CurrentCell.RowIndex
            iColuna = LoteDataGridView.CurrentCell.ColumnIndex
            ' Resetting the caret means the next cell's first keystroke replaces its whole value.
            _iPosicao = 0

            If iColuna = Coluna.QTD_ATENDIDO Then
                tx.Text = CStr(LoteDataGridView.Rows(iLinha).Cells(iColuna).Value)
                ' An empty cell becomes "0" before formatting, so the F12 comparison never meets a
                ' blank value.
                If tx.Text = String.Empty Then tx.Text = "0"
                Auxiliares.FormatVal.Valor(Nothing, tx, True, iCasasQtd)
                LoteDataGridView.Rows(iLinha).Cells(iColuna).Value = tx.Text
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LoteDataGridView_CellLeave", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
