' A picker form for a book type and a list: on load it fills two combo boxes from two queries, and
' on confirmation copies the chosen codes into two public fields before closing. F12 or its button
' stores the selections, while F9, its button or Escape close the form without setting the fields.
' Each routine rethrows failures with its own name prefixed, so an error in Sair reached from
' F12_Click reads "F12_Click -", a line break, "Sair -", another line break, then the original
' message.
Imports Conexao
Imports Conexao.ADOSeven

Public Class FormLivro

    ''' <summary>
    ''' Both result fields start empty and are set only by F12_Click, so they stay empty when the
    ''' form is closed by any other path.
    ''' </summary>
    Public _sLivro As New String(String.Empty)
    Public _sLista As New String(String.Empty)

    Private _oAdo As New GenericSql
    Private _oComando As New GenericCommand()

    Private Sub F9_Click(sender As Object, e As EventArgs) Handles F9.Click
        Try
            Call Sair()
        Catch ex As Exception
            Throw New Exception("F9_Click -" & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub F12_Click(sender As Object, e As EventArgs) Handles F12.Click
        Try
            ' The F12 key reaches this handler directly from FormLivro_KeyDown, so this check
            ' keeps the key from confirming while the button is disabled.
            If F12.Enabled Then
                ' The appended blank row hands back an empty code, as does a list left unbound
                ' when its table holds no rows (no book types registered yet).
                Me._sLivro = cb_Livro.SelectedValue & ""
                Me._sLista = ListaComboBox.SelectedValue & ""
                Call Sair()
            End If
        Catch ex As Exception
            Throw New Exception("F12_Click -" & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub FormLivro_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Call ListaLivro()
        Catch ex As Exception
            Throw New Exception("FormLivro_Load -" & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub ListaLivro()

        Dim dt As New DataTable
        Dim dtl As New DataTable

        Try

            ' The query runs only while the combo is still empty, so a second call does not add
            ' rows again or rebind the list.
            If cb_Livro.Items.Count = 0 Then
                Me._oComando = New GenericCommand
                Me._oComando.Connection = GenericCommand.GenericConnection
                Me._oComando.CommandText = ClassComandos.ListaLivro()
                If Me._oAdo.GenericReadSql(dt, Me._oComando, "Livro") Then
                    ' The blank row goes last while index 0 preselects the first real entry. For
                    ' example, three types give four items, and the blank one is at index 3.
                    If dt.Rows.Count > 0 Then
                        dt.Rows.Add()
                        dt.Rows(dt.Rows.Count - 1).Item("DSC_TIPO_LIVRO") = ""
                        dt.Rows(dt.Rows.Count - 1).Item("COD_TIPO_LIVRO") = ""
                        cb_Livro.DataSource = dt
                        cb_Livro.DisplayMember = dt.Columns("DSC_TIPO_LIVRO").ToString
                        cb_Livro.ValueMember = dt.Columns("COD_TIPO_LIVRO").ToString
                        cb_Livro.SelectedIndex = 0
                    End If
                End If
            End If

            ' The list combo follows the same pattern, with its own table and a fresh command.
            If ListaComboBox.Items.Count = 0 Then
                Me._oComando = New GenericCommand
                Me._oComando.Connection = GenericCommand.GenericConnection
                Me._oComando.CommandText = ClassComandos.Lista()
                If Me._oAdo.GenericReadSql(dtl, Me._oComando, "Lista") Then
                    If dtl.Rows.Count > 0 Then
                        dtl.Rows.Add()
                        dtl.Rows(dtl.Rows.Count - 1).Item("DSC_LISTA") = ""
                        dtl.Rows(dtl.Rows.Count - 1).Item("COD_LISTA") = ""
                        ListaComboBox.DataSource = dtl
                        ListaComboBox.DisplayMember = dtl.Columns("DSC_LISTA").ToString
                        ListaComboBox.ValueMember = dtl.Columns("COD_LISTA").ToString
                        ListaComboBox.SelectedIndex = 0
                    End If
                End If
            End If

        Catch ex As Exception
            Throw New Exception("ListaLivro -" & vbCrLf & ex.Message)
        End Try

    End Sub

    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            Throw New Exception("Sair -" & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub FormLivro_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.F9
                    F9_Click(sender, New System.EventArgs())
                Case Keys.Escape
                    Call Sair()
                Case Keys.F12
                    F12_Click(sender, New System.EventArgs())
            End Select
        Catch ex As Exception
            Throw New Exception("FormLivro_KeyDown -" & vbCrLf & ex.Message)
        End Try
    End Sub


End Class
