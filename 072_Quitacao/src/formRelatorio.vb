' Report-selection dialog: it lists thirteen fixed reports in a grid with a checkbox column and
' keeps each report's code, name, ordering and marked state in the shared ttRelatorio array. On
' Enter it hands the choice to GeraTxtRelatorio. Load calls Desenhar, which rebuilds the grid and
' the array together. Clicks and F5 toggle a row's checkbox and copy the new value into the array
' entry matched through the hidden CODIGO column. Enter sorts the marked entries into groups, asks
' for an ordering when ordinary reports are among them, generates and closes; Escape closes
' without generating.
Imports TorneRia
Imports Conexao.ConexaoBD
Imports System.Data.OleDb
Imports Almevik
Imports Auxiliares

Public Class formRelatorio
    Private osFile As New SFiles()
    ''' <summary>
    ''' Index of the last report row; Desenhar sets it to 12, which gives 13 rows numbered 0 to 12.
    ''' </summary>
    Dim iLinhas As Integer = 0
    ''' <summary>
    ''' The Return branch of formRelatorio_KeyDown declares a local oMsg of type SMessages, which
    ''' hides this field inside that branch.
    ''' </summary>
    Private oMsg As New FrmShowAlert
    Public bSair As Boolean = False
    ''' <summary>
    ''' Passed to GeraTxtRelatorio on Enter; it starts as a new empty grid unless replaced from
    ''' outside.
    ''' </summary>
    Public vendaDataGridView As New DataGridView
    ''' <summary>
    ''' Reset to False on each Enter and set True when the NOTA entry is marked; NOTA never takes
    ''' part in the ordering question.
    ''' </summary>
    Public _bNota As Boolean = False
    Public _sDtInicio As String = String.Empty
    Public _sDtFinal As String = String.Empty

    Private Sub relatorioDataGrid_CellClick_1(sender As Object, e As DataGridViewCellEventArgs) Handles relatorioDataGrid.CellClick
        Dim x As Integer = Nothing
        ' RowIndex is -1 for the header row, which has no report behind it.
        If e.RowIndex < 0 Then
            Exit Sub
        End If
        ' Searches the array for the entry whose code equals the row's hidden CODIGO cell, acting
        ' only when the click landed on the checkbox column. The codes set by Desenhar are
        ' distinct, so at most one entry matches. Example: clicking the unchecked box of row 3
        ' (PRA102) sets the cell to True and ttRelatorio(3).bMarcado to True.
        For x = 0 To ttRelatorio.Length - 1
            If ttRelatorio(x).sCodigo = relatorioDataGrid.Rows(e.RowIndex).Cells("CODIGO").Value AndAlso
               relatorioDataGrid.Columns("coluna1").Index = e.ColumnIndex Then
                ' The cell is flipped in code and then copied back, so the array entry ends with
                ' the same value the grid shows.
                If relatorioDataGrid.Rows(e.RowIndex).Cells("coluna1").Value = True Then
                    relatorioDataGrid.Rows(e.RowIndex).Cells("coluna1").Value = False
                Else
                    relatorioDataGrid.Rows(e.RowIndex).Cells("coluna1").Value = True
                End If
                ttRelatorio(x).bMarcado = relatorioDataGrid.Rows(e.RowIndex).Cells("coluna1").Value
            End If
        Next

    End Sub

    Private Sub Desenhar()
        Dim sNome As String = String.Empty
        Dim sCodigo As String = String.Empty
        Dim iCont As Integer = 0
        Dim c1 As New DataGridViewCheckBoxColumn
        Dim comboBoxColumn As New DataGridViewComboBoxColumn
        Try
            Me.Text = "Relatórios"
            ' Rows and columns are cleared first, so a repeated call rebuilds the grid instead of
            ' appending duplicate columns.
            relatorioDataGrid.Rows.Clear()
            relatorioDataGrid.Columns.Clear()
            relatorioDataGrid.AllowUserToResizeRows = False
            relatorioDataGrid.AllowUserToResizeColumns = False
            'Cria colunas
            c1.Name = "coluna1"
            c1.HeaderText = ""
            c1.TrueValue = True
            c1.FalseValue = False
            c1.Width = 22
            relatorioDataGrid.Columns.Add(c1)
            relatorioDataGrid.Columns.Add("coluna2", "Nome")
            relatorioDataGrid.Columns("coluna2").Width = 220
            ' Hidden column carrying each row's report code, the key that links grid rows back to
            ' ttRelatorio entries.
            relatorioDataGrid.Columns.Add("CODIGO", "")
            relatorioDataGrid.Columns("CODIGO").Visible = False
            iLinhas = 12
            ' Adds iLinhas + 1 = 13 rows up front so the loop can address them by index;
            ' ttRelatorio must have at least 13 slots.
            relatorioDataGrid.Rows.Add(iLinhas + 1)
            For iCont = 0 To iLinhas
                ' Each entry starts fresh with ordering N; only index 3 (PRA102) overrides it with
                ' NOME below.
                ttRelatorio(iCont) = New tRelatorio With {.sOrdem = "N"}
                Select Case iCont
                    Case 0
                        sNome = "Layout de Saída"
                        sCodigo = "L1"
                    Case 1
                        sNome = "Analítico de Quitações"
                        sCodigo = "PRA106"
                    Case 2
                        sNome = "Compras do Cliente"
                        sCodigo = "PRA101"
                    Case 3
                        sNome = "Débitos Por Funcionário"
                        sCodigo = "PRA102"
                        ttRelatorio(iCont).sOrdem = "NOME"
                    Case 4
                        sNome = "Produtos Por Funcionário"
                        sCodigo = "PRA103"
                    Case 5
                        sNome = "Produtos Totalizados"
                        sCodigo = "PRA104"
                    Case 6
                        sNome = "Quitações Anteriores"
                        sCodigo = "PRA105"
                    Case 7
                        sNome = "Débitos dos Clientes 40(Col)"
                        sCodigo = "TKTDBCLI"
                    Case 8
                        sNome = "Compras por Loja"
                        sCodigo = "PRALOJAS"
                    Case 9
                        sNome = "Maior Comprador"
                        sCodigo = "CURVA"
                    Case 10
                        sNome = "Extrato"
                        sCodigo = "EXTRATO"
                    Case 11
                        sNome = "Nota Fiscal"
                        sCodigo = "NOTA"
                    Case 12 'Débitos Assinatura
                        sNome = "Débitos Assinatura"
                        sCodigo = "PRA111"
                End Select
                ttRelatorio(iCont).sNome = sNome
                ttRelatorio(iCont).sCodigo = sCodigo
                ttRelatorio(iCont).bMarcado = False
                With relatorioDataGrid
                    ' Every row starts unchecked, matching the bMarcado = False just stored in the
                    ' array.
                    .Rows(iCont).Cells("coluna1").Value = False
                    .Rows(iCont).Cells("coluna2").Value = ttRelatorio(iCont).sNome
                    .Rows(iCont).Cells("CODIGO").Value = sCodigo
                End With
            Next
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
    End Sub

    Private Sub formRelatorio_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Cleared on each load before the grid is built.
            bSair = False
            Me.Desenhar()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormRelatorio_Load", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
    End Sub

    Private Sub formRelatorio_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Dim bResult, bTemAlert As Boolean
        Dim oShow As New FrmShowAlert

        Try
            ' KeyData includes modifiers, so these cases match only the bare keys; Shift+Enter,
            ' for example, does nothing.
            Select Case e.KeyData
                Case Keys.Escape
                    Me.Close()
                Case Keys.F5
                    ' F5 toggles the first selected row as if its checkbox had been clicked. It
                    ' needs at least one selected row; with none, the indexing throws and the
                    ' catch shows the error.
                    Me.relatorioDataGrid_CellClick_1(Me.relatorioDataGrid, New DataGridViewCellEventArgs(Me.relatorioDataGrid.Columns("coluna1").Index, Me.relatorioDataGrid.SelectedRows(0).Index))
                Case Keys.Return
                    Dim oMsg As New SMessages
                    Dim dr As DialogResult = Nothing
                    Dim sOrdem As String = String.Empty
                    bResult = False
                    _bNota = False
                    bTemAlert = False
                    dr = Windows.Forms.DialogResult.Yes
                    ' Sorts the marked entries into three groups: NOTA sets _bNota, L1, CURVA and
                    ' EXTRATO set bTemAlert, and any other marked code sets bResult. Example: with
                    ' PRA101 and EXTRATO marked, bResult and bTemAlert are both True.
                    For x = 0 To ttRelatorio.Length - 1
                        If ttRelatorio(x).bMarcado = True AndAlso ttRelatorio(x).sCodigo.ToUpper <> "NOTA" Then
                            If ttRelatorio(x).sCodigo.ToUpper = "L1" OrElse
                               ttRelatorio(x).sCodigo.ToUpper = "CURVA" OrElse
                               ttRelatorio(x).sCodigo.ToUpper = "EXTRATO" Then
                                bTemAlert = True
                            Else
                                bResult = True
                            End If
                        ElseIf ttRelatorio(x).bMarcado = True AndAlso ttRelatorio(x).sCodigo.ToUpper = "NOTA" Then
                            _bNota = True
                        End If
                    Next
                    ' With only NOTA marked, or nothing marked, no report is generated and the
                    ' form simply closes.
                    If bResult OrElse bTemAlert Then
                        ' Every path through the body leaves the loop or the method, so the body
                        ' runs once. bResult asks for the ordering, while bTemAlert alone exits
                        ' with sOrdem still empty.
                        Do While dr <> Windows.Forms.DialogResult.Cancel
                            If bResult Then
                                ' The Yes, No and OK buttons are relabelled Código, Nome and Data;
                                ' dr starts as Yes and is passed in along with the button list.
                                dr = oMsg.SvMsgBox("Atenção", "Gerar relatório por:", MessageBoxIcon.Question,
                                                   DialogResult.Yes.ToString & ";" & DialogResult.No.ToString & ";" & DialogResult.OK.ToString & ";" & DialogResult.Cancel.ToString & ";",
                                                   "&Código;&Nome;&Data;&Cancelar;", Me, dr, ContentAlignment.MiddleCenter)
                                Select Case dr
                                    Case DialogResult.Yes
                                        sOrdem = "CÓDIGO"
                                        Exit Do
                                    Case DialogResult.No
                                        sOrdem = "NOME"
                                        Exit Do
                                    Case DialogResult.OK
                                        sOrdem = "DATA"
                                        Exit Do
                                    ' Cancel, or any other answer, leaves the method without
                                    ' generating or closing; the Finally block still calls
                                    ' FechaShow.
                                    Case Else
                                        Exit Sub
                                End Select
                            End If
                            If bTemAlert Then
                                Exit Do
                            End If
                        Loop
                        ' The ordering is CÓDIGO, NOME or DATA, or empty when only L1, CURVA or
                        ' EXTRATO were marked.
                        GeraTxtRelatorio(ProPublicas.sUser, Me.vendaDataGridView, Me, sOrdem.ToUpper, 0D)
                        Call Auxiliar.FechaShow(oShow)
                    End If
                    Me.Close()
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro formRelatorio_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        Finally
            ' Runs on every exit path, including the early Exit Sub after a cancelled ordering
            ' question.
            Call Auxiliar.FechaShow(oShow)
        End Try
    End Sub

End Class
