' Shows code and value pairs in a grid. The caller must fill the public dtAliquota table before
' the form is shown, because the Load handler builds the two grid columns and then copies each row
' once. F9 or its button closes the form.
Imports Auxiliares.Publicas

Public Class FormAliquota
    ''' <summary>
    ''' Needs CODIGO and VALOR columns. It is read only at Load, so later changes never reach the
    ''' grid.
    ''' </summary>
    Public dtAliquota As New DataTable
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Me.Close()
    End Sub
    Private Sub Desenhar()
        Try
            With Me.AliquotaDataGridView
                .Columns.Add("Codigo", "Código")
                .Columns("Codigo").Width = 90
                .Columns("Codigo").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                .Columns.Add("Valor", "Valor")
                .Columns("Valor").Width = 100
                .Columns("Valor").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With

        Catch ex As Exception
            ' Any failure in column setup is rethrown here and ends up in the Load handler's
            ' message box.
            Throw New Exception("Erro Desenhar" & ex.Message)
        End Try
    End Sub
    Private Sub FormAliquota_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Desenhar()
            ' An empty table leaves the grid with only its two column headers.
            If dtAliquota.Rows.Count > 0 Then
                For i As Integer = 0 To dtAliquota.Rows.Count - 1
                    ' CStr throws on a DBNull VALOR, which skips every remaining row and shows the
                    ' error.
                    AliquotaDataGridView.Rows.Add(dtAliquota.Rows(i)("CODIGO"), objAUX.FormatDec(CStr(dtAliquota.Rows(i)("VALOR")), 2, True))
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormAliquota_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormAliquota_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyValue = Keys.F9 Then
                ' F9 goes through the same handler as the button, so both close the form the same
                ' way.
                F9Button_Click(sender, New EventArgs())
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
