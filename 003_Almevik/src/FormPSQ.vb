''' <summary>
''' A file-picker dialog that returns a path in PesquisaTextBox. The caller sets sDiretorio,
''' sArquivo and sExtensao before showing the form. Load and the browse button both read those
''' fields to pre-fill the text box and seed the file dialog. Enter or F12 closes the form only when
''' the typed path exists. Escape or F9 clears the box first, so empty text after closing means no
''' file was chosen.
''' </summary>
Public Class FormPSQ

    Public sDiretorio As String = String.Empty
    Public sArquivo As String = String.Empty
    Public sExtensao As String = String.Empty
    Dim sStr As New Auxiliares.SStrings


    Private Sub PesquisaButton_Click(sender As Object, e As EventArgs) Handles PesquisaButton.Click
        Dim oResultDialogo As New DialogResult
        Try
            ' The file name and default extension are applied only when a directory is set;
            ' without one the dialog opens with its own defaults.
            If sDiretorio <> String.Empty Then
                OpenFileDialog1.InitialDirectory = sDiretorio
                If sArquivo <> String.Empty Then
                    OpenFileDialog1.FileName = sArquivo
                End If
                If sExtensao <> String.Empty Then
                    OpenFileDialog1.DefaultExt = sExtensao
                End If
            Else
            End If

            OpenFileDialog1.AddExtension = False
            OpenFileDialog1.CheckFileExists = True
            OpenFileDialog1.CheckPathExists = True
            OpenFileDialog1.Multiselect = False

            oResultDialogo = OpenFileDialog1.ShowDialog()
            ' Skipped on Cancel, because FileName may still hold an earlier value.
            If sExtensao <> String.Empty AndAlso oResultDialogo <> DialogResult.Cancel Then
                ' GetExtension returns ".XML" for "a.xml", and Replace strips the dot, so
                ' sExtensao must be given without a dot: "xml" matches, ".xml" never does.
                If Trim(sExtensao.ToUpper) <> Trim(IO.Path.GetExtension(OpenFileDialog1.FileName.ToUpper)).Replace(".", "") Then
                    MessageBox.Show("Arquivo " & sExtensao & " Inválido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                    ' On a mismatch the form stays open and the text box keeps its previous
                    ' content.
                    Exit Sub
                End If
            End If

            If OpenFileDialog1.FileName <> String.Empty AndAlso oResultDialogo <> DialogResult.Cancel Then
                PesquisaTextBox.Text = OpenFileDialog1.FileName
                Close()
            Else
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro PesquisaButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub FormPSQ_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' Escape and F9 take the cancel route, while Enter and F12 validate the path.
            Select Case e.KeyValue
                Case Keys.Enter : Call Sair(False)
                Case Keys.Escape : Call Sair(True)
                Case Keys.F9 : Call Sair(True)
                Case Keys.F12 : Call Sair(False)
                Case Else
            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub FormPSQ_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            If sDiretorio <> String.Empty Then
                ' The directory and file are joined by plain concatenation, so sDiretorio needs a
                ' trailing separator, as in "C:\dados\" plus "a.txt".
                PesquisaTextBox.Text = sDiretorio
                If sArquivo <> String.Empty Then
                    PesquisaTextBox.Text &= sArquivo
                End If
            Else

            End If
            PesquisaTextBox.Select()
            ' Placing the caret at the end lets the user type a file name after the pre-filled
            ' directory.
            PesquisaTextBox.SelectionStart = PesquisaTextBox.TextLength
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Load", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub Sair(bF9 As Boolean)
        Try

            If bF9 Then
                PesquisaTextBox.Text = String.Empty
                Close()
                Exit Sub
            End If

            ' Exists is false for empty text or a folder path, so either one keeps the form open
            ' with the warning.
            If IO.File.Exists(PesquisaTextBox.Text) Then
                Close()
            Else
                MessageBox.Show("Arquivo Inexistente !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                PesquisaTextBox.Select()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

End Class
