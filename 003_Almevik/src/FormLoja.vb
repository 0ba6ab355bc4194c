' Store-picker dialog: on load it fills a grid with the stores that GenericSql reads and ticks the
' stores whose codes are already in arrSelect. The user ticks rows by click, Space or F5, and F6
' ticks or unticks all of them. F12 copies the ticked codes and descriptions into the public lists
' and flags and closes the form. F9 closes it with the single code from ProPublicas.sCodLoja
' instead. Marcar is the one per-row toggle that the click, F5 and Space paths share, and the
' check column built by Desenhar must exist before any of them run.
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares

Public Class FormLoja
    'Define uma Arraylist de Cásigos
    Public arrCodLojas As New ArrayList
    Public arrDscLojas As New ArrayList
    ''' <summary>
    ''' Codes to pre-tick on load through VerificaLoja; after F12 it refers to the same list object
    ''' as arrCodLojas.
    ''' </summary>
    Public arrSelect As New ArrayList
    ''' <summary>
    ''' True only when F12 found every grid row ticked.
    ''' </summary>
    Public bGeral As New Boolean
    ''' <summary>
    ''' Set False on load and True only by the F9 path, so it tells that exit apart from F12.
    ''' </summary>
    Public bSair As New Boolean
    ''' <summary>
    ''' When True, F6 is disabled on load and F12 refuses more than one ticked store.
    ''' </summary>
    Public bUnico As New Boolean
    ''' <summary>
    ''' Code and description of the last ticked row whose Tipo is M.
    ''' </summary>
    Public sCodMult As New String("")
    Public sDscMult As New String("")

    Private oComando As New GenericCommand
    Private oAdo As New GenericSql


    '--------------------------------------------------------------------------------
    'Carrega as Lojas
    '--------------------------------------------------------------------------------
    Private dtLojas As New DataTable
    Private Sub F5Button_Click(sender As Object, e As EventArgs) Handles F5Button.Click

        Try
            'Chama a Rotina de marcação
            Call Marcar()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub
    ''' <summary>
    ''' Ticks or unticks every row as one block, using the opposite of row 0's state: if row 0 is
    ''' ticked, all rows become unticked, otherwise all become ticked, whatever the other rows held.
    ''' </summary>
    Private Sub F6Button_Click(sender As Object, e As EventArgs) Handles F6Button.Click
        Dim sTodos As Boolean = False

        Try
            If LojasDataGridView.Rows.Count > 0 Then

                sTodos = Not (LojasDataGridView.Rows(0).Cells("check").Value)

                For i As Integer = 0 To LojasDataGridView.Rows.Count - 1
                    LojasDataGridView.Rows(i).Cells("check").Value = sTodos
                Next

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Leaves without reading the grid: it returns the code from ProPublicas.sCodLoja and sets
    ''' bSair.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        'variaveis de telas

        Try
            arrCodLojas.Add(ProPublicas.sCodLoja)
            bSair = True

            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            ' Disabling the button while it runs keeps a repeated F12 key from reentering; each
            ' exit that leaves the form open turns it back on.
            If F12Button.Enabled Then
                F12Button.Enabled = False
                ' Kept so that a rejected single-store selection can restore the previous Tipo M
                ' values.
                Dim sCodMultAnt As String = sCodMult
                Dim sDscMultAnt As String = sDscMult

                For i As Integer = 0 To LojasDataGridView.Rows.Count - 1
                    If LojasDataGridView.Rows(i).Cells("check").Value Then

                        'Popula a Arraylist de Códigos de Lojas
                        arrCodLojas.Add(LojasDataGridView.Rows(i).Cells("cod_loja").Value.ToString.Trim)

                        arrDscLojas.Add(LojasDataGridView.Rows(i).Cells("dsc_loja").Value)

                        ' The column was created as Tipo, and the lookup by TIPO works because
                        ' grid column names match without regard to case. With several M rows
                        ' ticked, the last one wins.
                        If LojasDataGridView.Rows(i).Cells("TIPO").Value = "M" Then
                            sCodMult = Trim(LojasDataGridView.Rows(i).Cells("cod_loja").Value)

                            sDscMult = LojasDataGridView.Rows(i).Cells("dsc_loja").Value.ToString.Trim

                        End If

                    End If
                Next


                'Verifica Se Todas as Lojas foram Selecionadss
                If arrCodLojas.Count = LojasDataGridView.Rows.Count Then
                    ' Example: 12 rows with 12 ticked set bGeral, 3 of 12 ticked clear it, and
                    ' none ticked leaves the form open with a warning.
                    bGeral = True
                Else
                    If arrCodLojas.Count = 0 Then
                        MessageBox.Show(Me, "Selecione Uma Loja !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        F12Button.Enabled = True
                        Exit Sub
                    Else
                        bGeral = False
                    End If
                End If

                ' Assigns the reference, so arrSelect shares the list object that arrCodLojas held
                ' at this point.
                arrSelect = arrCodLojas

                If bUnico Then

                    ' Too many stores: the lists are replaced with empty ones, the Tipo M values
                    ' are restored, and the form stays open for a new choice.
                    If arrCodLojas.Count > 1 Then
                        MessageBox.Show(" Selecione Somente Uma Loja !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                        arrCodLojas = New ArrayList
                        arrDscLojas = New ArrayList
                        sCodMult = sCodMultAnt
                        sDscMult = sDscMultAnt
                    Else
                        Me.Close()
                    End If
                Else
                    Me.Close()
                End If

                F12Button.Enabled = True

            End If

        Catch ex As Exception
            ' Re-enabled on failure too, otherwise F12 would stay dead for the rest of the dialog.
            F12Button.Enabled = True
            MessageBox.Show(ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub
    ''' <summary>
    ''' EditMode is EditProgrammatically and the grid is ReadOnly (Mono's check box cell otherwise
    ''' begins an edit and toggles itself, then commits that over Marcar's value), so the checkbox
    ''' never toggles by itself, nor does a click or a key open a box over a store's text. This click
    ''' toggles the current row through Marcar, whichever column's content was clicked.
    ''' </summary>
    Private Sub LojasDataGridView_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles LojasDataGridView.CellContentClick

        Try
            'Chama a Rotina de marcação
            Call Marcar()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try


    End Sub
    ''' <summary>
    ''' Rebuilds the grid's columns from scratch: code, description, a hidden Tipo column holding
    ''' FLAG_EMPRESA, and the check column that Marcar, F6, F12 and VerificaLoja read.
    ''' </summary>
    Private Sub Desenhar()

        ' Habilita o uso da coluna de marcação
        Dim CheckColumn As New DataGridViewCheckBoxColumn

        Try
            CheckColumn.Name = "check"
            CheckColumn.HeaderText = ""
            CheckColumn.TrueValue = True
            CheckColumn.FalseValue = False
            CheckColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
            CheckColumn.Width = 20

            ' Clearing first keeps a repeated build from adding duplicate columns or leaving old
            ' rows.
            LojasDataGridView.Columns.Clear()
            LojasDataGridView.Rows.Clear()

            Me.LojasDataGridView.Columns.Add("cod_loja", "Loja")
            Me.LojasDataGridView.Columns.Add("dsc_loja", "Descrição")
            Me.LojasDataGridView.Columns.Add("Tipo", "Tipo")
            Me.LojasDataGridView.Columns.Add(CheckColumn)


            LojasDataGridView.Columns("cod_loja").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
            LojasDataGridView.Columns("dsc_loja").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

            LojasDataGridView.Columns("cod_loja").Width = 47
            LojasDataGridView.Columns("dsc_loja").Width = 360

            LojasDataGridView.Columns("Tipo").Visible = False

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub
    ''' <summary>
    ''' Order matters: columns are built before rows are added, and rows must exist before
    ''' VerificaLoja ticks earlier choices.
    ''' </summary>
    Private Sub FormLoja_Load(sender As Object, e As EventArgs) Handles Me.Load

        Try
            bSair = False

            Call Desenhar()

            oComando.Connection = GenericCommand.GenericConnection
            oComando.CommandText = StringConexao.Loja("")

            ' GenericReadSql fills dtLojas under the name Lojas; a False result is treated as
            ' having no stores.
            If oAdo.GenericReadSql(dtLojas, oComando, "Lojas") Then

                For Each sRow As DataRow In dtLojas.Rows
                    Dim varCodLojas As String
                    varCodLojas = sRow.Item("COD_LOJA").ToString.Trim()
                Next
                For i As Integer = 0 To (dtLojas.Rows.Count - 1)
                    With LojasDataGridView
                        ' Codes are padded through PadR with width 4 and a space, which is why
                        ' VerificaLoja and F12 trim them before comparing or returning them.
                        .Rows.Add(Publicas.objSTR.PadR(dtLojas.Rows(i)("COD_LOJA").ToString(), 4, " "), dtLojas.Rows(i)("DSC_LOJA").ToString(), dtLojas.Rows(i)("FLAG_EMPRESA").ToString())
                        .Rows(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                    End With
                Next


                'Exibe Como default a primeira Loja
                LojasDataGridView.Select()

                Call VerificaLoja()

                ' Toggling all rows is turned off when only one store may be chosen.
                F6Button.Enabled = Not bUnico


            Else
                MessageBox.Show(Me, "Não Existe Loja Para Seleção!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                ' With nothing to pick, the dialog falls back to the F9 exit path.
                F9Button_Click(sender, New System.EventArgs())
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub
    Private Sub FormLoja_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try

            ' Started on Shown rather than Load, so it runs only once the form is on screen; any
            ' error here is ignored.
            Timer1.Enabled = True

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Flips the tick of the current row only; F5, Space and a cell click all route here.
    ''' </summary>
    Private Sub Marcar()

        Try
            ' Raises an error when no row is current, and the message box below reports it. The value
            ' stays a Boolean (Not of an empty cell is the Integer -1, which Mono draws unticked).
            LojasDataGridView.Rows(LojasDataGridView.CurrentRow.Index).Cells("check").Value = Not CBool(LojasDataGridView.Rows(LojasDataGridView.CurrentRow.Index).Cells("check").Value)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub
    ''' <summary>
    ''' Pre-ticks every grid row whose trimmed code equals a trimmed entry of arrSelect. It only
    ''' sets ticks and never clears them, and duplicate entries just tick the same row again. For
    ''' example, arrSelect holding 7 and a row showing "7   " leaves that row ticked.
    ''' </summary>
    Private Sub VerificaLoja()

        Try

            If arrSelect.Count > 0 Then
                For i As Integer = 0 To arrSelect.Count - 1
                    For n As Integer = 0 To LojasDataGridView.Rows.Count - 1
                        ' COD_LOJA and CHECK find the cod_loja and check columns because column
                        ' name lookup ignores case.
                        If Trim(arrSelect(i).ToString) = Trim(LojasDataGridView.Rows(n).Cells("COD_LOJA").Value) Then
                            LojasDataGridView.Rows(n).Cells("CHECK").Value = True
                        End If
                    Next
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro VerificaLoja", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub 'Marca as Lojas Selecionadas
    Private Sub FormLoja_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' The KeyValue numbers are the Keys codes of F5, F6, F9, F12 and Space; F7 and F8 are
            ' caught and do nothing, and any exception is swallowed.
            Select Case e.KeyValue

                'F5 marcar
                Case 116
                    Call F5Button_Click(sender, New System.EventArgs())
                    'F6 Desmarcar
                Case 117
                    Call F6Button_Click(sender, New System.EventArgs())
                    'F9 para sair
                Case 120
                    Call F9Button_Click(sender, New System.EventArgs())
                    'F12 para Carregar
                Case 123
                    Call F12Button_Click(sender, New System.EventArgs())
                ' Space toggles the current row, the same as F5.
                Case 32
                    Call Marcar()
                Case 118
                Case 119

            End Select
        Catch ex As Exception

        End Try
    End Sub 'Tratamento de teclas

    

End Class
