''' <summary>
''' Small dialog for typing a CFOP code: the text box accepts only digits. The form closes through
''' Sair once a code is entered, or once the user confirms leaving without one. Enter in the box and
''' F12 on the form lead to the same check. F9 goes straight to Sair.
''' </summary>
Public Class FormCfop001

#Region "Atributos"

#End Region

#Region "Metodos Privados"

    Private Sub CfopTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CfopTextBox.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    ' Whitespace-only text counts as blank, so Enter does nothing until a digit is
                    ' typed.
                    If Trim(CfopTextBox.Text) <> String.Empty Then
                        Sair()
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CfopTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub CfopTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CfopTextBox.KeyPress
        Try
            ' Control characters such as Backspace still pass, so editing keeps working while
            ' letters and symbols are dropped.
            If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsDigit(e.KeyChar) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CfopTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub FormCfop001_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F9
                    Sair()
                Case Keys.F12
                    ' F12 reuses the Enter path through a synthetic key event, so blank text
                    ' leaves the form open.
                    CfopTextBox_KeyDown(sender, New KeyEventArgs(Keys.Enter))
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormCfop001_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub FormCfop001_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            CfopTextBox.Select()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormCfop001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub Sair()
        Dim voldIterar As System.Windows.Forms.DialogResult
        Try
            ' Blank text asks for confirmation, and answering No keeps the form open; any error in
            ' this routine is ignored silently.
            If Trim(CfopTextBox.Text) = String.Empty Then
                voldIterar = MessageBox.Show("Confirma Abandono Sem Informar CFOP ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                If voldIterar = Windows.Forms.DialogResult.Yes Then
                    Me.Close()
                End If
            Else
                Me.Close()
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
