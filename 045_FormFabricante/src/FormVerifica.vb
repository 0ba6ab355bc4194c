''' <summary>
''' Read-only listing of the field rows in the public dtReg table. The caller fills dtReg before the
''' form is shown. On Load, Desenhar builds the nine grid columns, and Preencher then adds one grid
''' row per table row, turning the single-letter codes into words. Escape or F9 closes the form
''' through Sair.
''' </summary>
Public Class FormVerifica

    ''' <summary>
    ''' This table must already hold the columns Descricao, Inicio, Final, Fixo, Complemento,
    ''' Tamanho, Alinhamento, FlagTipo, Casas and Separador when Load runs. Otherwise reading a row
    ''' raises an error, which is shown in a message box.
    ''' </summary>
    Public dtReg As New DataTable

    Private Sub Desenhar()
        Try
            ' Clearing rows and columns first lets the layout be rebuilt without adding duplicate
            ' columns. The column order here must match the order of the values passed to Rows.Add
            ' in Preencher.
            CamposDataGridView.Rows.Clear()
            CamposDataGridView.Columns.Clear()
            With Me.CamposDataGridView
                .Columns.Add("Descricao", "Descrição")
                .Columns.Add("Inicio", "Inicio")
                .Columns.Item("Inicio").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns.Add("Final", "Final")
                .Columns.Item("Final").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns.Add("Fixo", "Conteudo")
                .Columns.Add("Complemento", "Complemento")
                .Columns.Item("Complemento").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns.Add("Tamanho", "Tamanho")
                .Columns.Item("Tamanho").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns.Add("Alinhamento", "Alinhar")
                .Columns.Item("Alinhamento").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns.Add("Casas", "Casas Decimais")
                .Columns.Item("Casas").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns.Add("Separador", "Separador")
                .Columns.Item("Separador").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormVerifica_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Desenhar()
            Preencher()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Preencher()
        Try
            ' An empty table leaves the grid with headers only.
            If dtReg.Rows.Count > 0 Then
                CamposDataGridView.Rows.Clear()
                Dim Alinha, Separador, Tipo As String
                For i As Integer = 0 To dtReg.Rows.Count - 1
                    Alinha = String.Empty
                    Separador = String.Empty
                    Tipo = String.Empty
                    ' Any alignment code other than D, E or C leaves the cell blank.
                    If dtReg.Rows(i).Item("Alinhamento") = "D" Then
                        Alinha = "Direita"
                    ElseIf dtReg.Rows(i).Item("Alinhamento") = "E" Then
                        Alinha = "Esquerda"
                    ElseIf dtReg.Rows(i).Item("Alinhamento") = "C" Then
                        Alinha = "Central"
                    End If
                    ' Only FlagTipo D or N shows decimal places and a separator, and every other
                    ' type shows "-". For example, FlagTipo "N", Casas 2 and Separador "V" give 2
                    ' and "Virgula", while FlagTipo "A" gives "-" in both columns.
                    If dtReg.Rows(i).Item("FlagTipo") <> "D" AndAlso dtReg.Rows(i).Item("FlagTipo") <> "N" Then
                        Tipo = "-"
                    Else
                        Tipo = dtReg.Rows(i).Item("Casas")
                    End If
                    If dtReg.Rows(i).Item("FlagTipo") <> "D" AndAlso dtReg.Rows(i).Item("FlagTipo") <> "N" Then
                        Separador = "-"
                    ElseIf dtReg.Rows(i).Item("Separador") = "N" Then
                        Separador = "Nenhum"
                    ElseIf dtReg.Rows(i).Item("Separador") = "V" Then
                        Separador = "Virgula"
                    ElseIf dtReg.Rows(i).Item("Separador") = "P" Then
                        Separador = "Ponto"
                    End If
                    ' The nine values line up with the nine columns from Desenhar. The raw
                    ' FlagTipo is not shown, and Casas appears through Tipo.
                    CamposDataGridView.Rows.Add(dtReg.Rows(i).Item("Descricao"), dtReg.Rows(i).Item("Inicio"), dtReg.Rows(i).Item("Final"), dtReg.Rows(i).Item("Fixo"), dtReg.Rows(i).Item("Complemento"), dtReg.Rows(i).Item("Tamanho"), Alinha, Tipo, Separador)
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Preencher", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Sair()
        Try
            Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormVerifica_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' Both keys simply close the form. Nothing in it is edited, so there is nothing to
            ' save.
            Select Case e.KeyValue
                Case Keys.Escape
                    Sair()
                Case Keys.F9
                    Sair()
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormVerifica_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
