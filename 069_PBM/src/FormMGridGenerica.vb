' Shows authorization records in a read-only grid in a window that closes through its F9 button or
' the F9 key. Callers set _enumFNC, _oAutorizacoes and _oAguarde before showing it, and the Load
' handler calls DesenharTela to rebuild the grid. Only the Consultar_Autorizacao mode adds columns
' and rows. In that mode the records are sorted by date and then by authorization number, and
' undated records are left out. KeyDown sends F9 to the same handler as the button, so both paths
' share one guard against closing twice.
Imports System.Linq
Imports PBM.wsUltraCardV2
Imports Auxiliares.object_Aux_VB_Public_Defs
Imports Auxiliares


Public Class FormMGridGenerica

    ''' <summary>
    ''' Must be set before Load whenever the mode is Consultar_Autorizacao and records exist,
    ''' because DesenharTela calls it without a null check.
    ''' </summary>
    Public _oAguarde As FormAguarde
    ''' <summary>
    ''' DesenharTela replaces this array with a sorted copy, so after Load callers see the records
    ''' in grid order.
    ''' </summary>
    Public _oAutorizacoes() As wsUltraCardV2.Autorizacao

    ''' <summary>
    ''' With this default value, DesenharTela matches no case and the grid is left with no columns
    ''' or rows.
    ''' </summary>
    Public _enumFNC As clsUltraCard.enumUltraCard_ADM = clsUltraCard.enumUltraCard_ADM.Cancelamento_TOTAL

    Public Sub New()

        InitializeComponent()

        ' Lets the form's KeyDown receive F9 even while the grid has focus.
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Transações"

        ' Uses the designer size as the floor, so the window can only grow. The anchors below let
        ' the grid stretch and keep the border labels on their edges.
        Me.MinimumSize = New Size(Me.Width, Me.Height)

        dgvGrupos.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lblTopLine.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        lblLeftLine.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left
        lblRightLine.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right
        lblMiddleLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lblBottomLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        ' Anchored only to the bottom, so the button keeps its distance from the bottom edge and
        ' does not stretch.
        F9Button.Anchor = AnchorStyles.Bottom

    End Sub

    Private Sub dgvGrupos_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) _
    Handles dgvGrupos.CellMouseDoubleClick

        ' A negative RowIndex means the header row was clicked, so those clicks are ignored.
        If e.RowIndex >= 0 Then
            Select Case e.ColumnIndex
            End Select

        End If

    End Sub


    Private Sub F9Button_Click(sender As Object, e As EventArgs) _
    Handles F9Button.Click

        Try

            ' The button is disabled before closing. A second F9 from KeyDown, which calls this
            ' handler directly, then finds it disabled and does nothing.
            If F9Button.Enabled Then
                F9Button.Enabled = False
                Me.Close()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Re-enables the button after a failed close so the user can try again.
            F9Button.Enabled = True
        End Try

    End Sub

    Private Sub DesenharTela()

        ' Clearing first lets a repeated call rebuild the grid from scratch. Because of this, j
        ' below is always 0.
        dgvGrupos.Columns.Clear()
        dgvGrupos.Rows.Clear()

        dgvGrupos.RowHeadersVisible = False
        dgvGrupos.AllowUserToAddRows = False
        dgvGrupos.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        dgvGrupos.DefaultCellStyle.WrapMode = DataGridViewTriState.True

        dgvGrupos.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgvGrupos.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        dgvGrupos.ReadOnly = True

        dgvGrupos.RowsDefaultCellStyle.BackColor = Color.Bisque
        dgvGrupos.AlternatingRowsDefaultCellStyle.BackColor = Color.Beige

        ' iIndexAux counts the grid rows filled so far and moves apart from i whenever a record
        ' without a date is skipped.
        Dim iIndexAux As Integer = 0, j As Integer = dgvGrupos.Rows.Count

        Select Case _enumFNC

            Case clsUltraCard.enumUltraCard_ADM.Consultar_Autorizacao

                ' A null or empty array leaves the grid empty and never shows the wait message.
                If Not (_oAutorizacoes Is Nothing) AndAlso (_oAutorizacoes.Count > 0) Then

                    _oAguarde.sTpMsg = "999"
                    _oAguarde.Display("Aguarde Verificando Autorizações")

                    _oAutorizacoes = (From autorizacoes In _oAutorizacoes Order By autorizacoes.data, autorizacoes.numeroAutorizacao).ToArray

                    dgvGrupos.Columns.Add("data", "Data")
                    dgvGrupos.Columns.Add("numeroAutorizacao", "Autoriz")
                    dgvGrupos.Columns.Add("Valor", "Valor")
                    dgvGrupos.Columns.Add("empresa", "Empresa")
                    dgvGrupos.Columns.Add("matricula", "Matricula")
                    dgvGrupos.Columns.Add("nomeFuncionario", "Funcionário")
                    dgvGrupos.Columns.Add("numeroNota", "Nota")
                    dgvGrupos.Columns.Add("status", "Status")

                    With dgvGrupos.Columns(0)
                        .ReadOnly = True
                        .Width = 80
                    End With

                    With dgvGrupos.Columns(1)
                        .ReadOnly = True
                        .Width = 90
                    End With

                    With dgvGrupos.Columns(2)
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        .ReadOnly = True
                        .Width = 70
                    End With

                    With dgvGrupos.Columns(3)
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        .ReadOnly = True
                        .Width = 130
                    End With

                    With dgvGrupos.Columns(4)
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        .ReadOnly = True
                        .Width = 90
                    End With

                    With dgvGrupos.Columns(5)
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        .ReadOnly = True
                        .Width = 120
                    End With

                    With dgvGrupos.Columns(6)
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        .ReadOnly = True
                        .Width = 80
                    End With


                    With dgvGrupos.Columns(7)
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        .ReadOnly = True
                        .Width = 130

                    End With


                    ' Adds exactly one row per dated record, so the second loop never writes past
                    ' the last row. For example, 5 records with 2 undated give 3 rows, and
                    ' iIndexAux runs from 0 to 2.
                    For i As Integer = 0 To _oAutorizacoes.Count - 1 - j
                        If _oAutorizacoes(i).data.HasValue Then dgvGrupos.Rows.Add()
                    Next i

                    For i As Integer = 0 To _oAutorizacoes.Count - 1 - j
                        If _oAutorizacoes(i).data.HasValue Then

                            dgvGrupos.Rows(iIndexAux).Cells(0).Value = clsUltraCard._oData.DToC(_oAutorizacoes(i).data.Value)
                            dgvGrupos.Rows(iIndexAux).Cells(1).Value = _oAutorizacoes(i).numeroAutorizacao
                            ' Any dot in the formatted value becomes a comma, so the column always
                            ' shows a decimal comma.
                            dgvGrupos.Rows(iIndexAux).Cells(2).Value = Publicas.objAUX.FormatDec(_oAutorizacoes(i).valor, 2, True).Replace(".", ",")
                            dgvGrupos.Rows(iIndexAux).Cells(3).Value = _oAutorizacoes(i).empresa
                            dgvGrupos.Rows(iIndexAux).Cells(4).Value = _oAutorizacoes(i).matricula
                            dgvGrupos.Rows(iIndexAux).Cells(5).Value = _oAutorizacoes(i).nomeFuncionario
                            dgvGrupos.Rows(iIndexAux).Cells(6).Value = _oAutorizacoes(i).numeroNota
                            dgvGrupos.Rows(iIndexAux).Cells(7).Value = _oAutorizacoes(i).status

                            iIndexAux += 1

                        End If
                    Next i


                End If

        End Select

    End Sub

    Private Sub FormMGridGenerica_Load(sender As Object, e As EventArgs) _
        Handles MyBase.Load

        ' The grid is built on Load, not in the constructor, so values the caller assigns after
        ' New are already in place.
        DesenharTela()

    End Sub

    Private Sub FormMGridGenerica_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown

        ' KeyValue is compared with Keys.F9, so modifier keys held down with F9 are ignored.
        Dim i As Integer = e.KeyValue

        Select Case i
            Case Keys.F9
                F9Button_Click(sender, New EventArgs)
        End Select

    End Sub

End Class
