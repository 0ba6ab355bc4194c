' Lets the user enter a note value and pick one of three radio-button types, then opens a
' FormRetorno dialog. When that dialog reports a finished choice, this form copies the returned
' row into drNota and closes. The caller reads drNota and sTipoRel after the form closes, and
' drNota stays Nothing when no row came back. The search text goes through FormRetorno's
' type-level members, while the type code goes on the held instance.
Imports Conexao

Public Class FormPesquisa
    Private oAdo As New ADOSeven.GenericSql
    Private oComando As New GenericCommand
    ''' <summary>
    ''' Result row for the caller, cleared on load so an earlier selection is not carried into a new
    ''' search.
    ''' </summary>
    Public drNota As DataRow
    ''' <summary>
    ''' One-letter type code, F, C or L, taken from whichever radio button is checked.
    ''' </summary>
    Public sTipoRel As String
    ''' <summary>
    ''' Kept for the form's lifetime, so repeated searches reuse the same dialog instance and its
    ''' bSair flag.
    ''' </summary>
    Private frmRetorno As New FormRetorno

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            sair()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub SelecionaTipo_CheckedChanged(sender As Object, e As EventArgs)
        Try
            NotaTextBox.Select()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro SelecionaTipo_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormPesquisa_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' Binds the command to the shared connection before any search runs.
            oComando.Connection = GenericCommand.GenericConnection
            drNota = Nothing
            NotaTextBox.Text = String.Empty
            NotaTextBox.Select()
            ' Selects a default type so the first search already has a type code to send.
            FabricanteRadioButton.Checked = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormPesquisa_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub sair()
        Try
            Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub NotaTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles NotaTextBox.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter, Keys.F12
                    If NotaTextBox.Text = String.Empty Then
                        ' An empty search asks for confirmation, and answering No cancels it.
                        If MessageBox.Show(Me, "Sem Informações a Pesquisa Pode Demorar, " & vbCrLf & "Continua Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button3) = Windows.Forms.DialogResult.No Then
                            Exit Sub
                        End If
                    End If
                    FormRetorno.sNota = NotaTextBox.Text.Trim
                    If FabricanteRadioButton.Checked Then
                        sTipoRel = "F"
                    ElseIf ClienteRadioButton.Checked Then
                        sTipoRel = "C"
                    ElseIf LojaRadioButton.Checked Then
                        sTipoRel = "L"
                    End If
                    frmRetorno.sTipo = sTipoRel
                    frmRetorno.ShowDialog(Me)
                    ' Without bSair set, this form stays open so the user can search again.
                    If frmRetorno.bSair = True Then
                        If FormRetorno._drRetorno IsNot Nothing Then
                            drNota = FormRetorno._drRetorno
                        Else
                            drNota = Nothing
                        End If
                        sair()
                    End If
                Case Keys.Escape, Keys.F9
                    ' Escape and F9 close the form the same way as the F9 button, leaving drNota
                    ' as it was.
                    F9Button_Click(sender, New EventArgs())
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro NotaTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Entering any of the three radio buttons hands focus back to the text box, so typing keeps
    ''' going to the search field.
    ''' </summary>
    Private Sub ClienteRadioButton_Enter(sender As Object, e As EventArgs) Handles ClienteRadioButton.Enter, FabricanteRadioButton.Enter, LojaRadioButton.Enter
        Try
            NotaTextBox.Select()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ClienteRadioButton_KeyDown(sender As Object, e As KeyEventArgs) Handles ClienteRadioButton.KeyDown, FabricanteRadioButton.KeyDown, LojaRadioButton.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                NotaTextBox.Select()
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
