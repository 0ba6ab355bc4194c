' A dialog that takes a CNPJ or CPF, checks it and hands the number back to the caller in the
' public field _sCgCpf. Confirming with F12 strips dots, dashes and slashes, validates the digits
' with objAUX.ValidCGCPF, then queries TB_CLIENTE over the shared connection attached at load. The
' field is filled and the form closed only when the number is valid and no client row comes back.
' F9 closes the form with the field cleared, and leaving the text box reformats a valid number for
' display.
Imports Conexao
Imports Auxiliares.Publicas

Public Class FormCgCpf
    ''' <summary>
    ''' Read by the caller once the form closes: it holds the stripped number only after a
    ''' successful F12 and is reset to empty by F9.
    ''' </summary>
    Public _sCgCpf As String = String.Empty
    Private _oAdo As New ADOSeven.GenericSql
    Private _oComando As New GenericCommand

    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Try
            Sair(True)
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            If VerificaCnpjCpf() Then
                ' Uses the same stripping as VerificaCnpjCpf so the stored value is exactly the
                ' one checked, e.g. "123.456.789-09" becomes "12345678909".
                _sCgCpf = Trim(CnpjCpfTextBox.Text.Replace(".", "").Replace("-", "").Replace("/", ""))
                Sair(False)
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub


    Private Sub FormCjCpf_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The command must carry the shared connection before VerificaCnpjCpf runs its lookup
            ' query.
            _oComando.Connection = GenericCommand.GenericConnection
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(Me, ex.Message, "Erro FormCjCpf_Load", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Sair(ByVal bLimpa As Boolean)
        Try
            ' The field is cleared after Close returns; only the F9 path passes True, so a value
            ' confirmed by F12 survives the close.
            Me.Close()
            If bLimpa Then _sCgCpf = String.Empty
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(Me, ex.Message, "Erro Sair", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    Private Function VerificaCnpjCpf() As Boolean
        Dim sCgCpf As String = String.Empty
        Dim dtbCgCgp As New DataTable
        Try
            ' The result starts True and stays True unless the number is empty or invalid, a
            ' client row is found, or an exception is caught.
            VerificaCnpjCpf = True
            sCgCpf = Trim(CnpjCpfTextBox.Text.Replace(".", "").Replace("-", "").Replace("/", ""))
            If sCgCpf = String.Empty OrElse objAUX.ValidCGCPF(sCgCpf) = False Then
                VerificaCnpjCpf = False
                Me.CnpjCpfTextBox.Select()
                System.Windows.Forms.MessageBox.Show(Me, "CPF\CNPJ Inválido.", "Atenção", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                Me.CnpjCpfTextBox.Select()
                Me.CnpjCpfTextBox.SelectAll()
            Else
                ' The query text is built by TorneRia.ComandoTxt.Cnpj_Cpf from the stripped
                ' digits. Any returned row means the number already belongs to a client, and the
                ' first row's COD_CLIENTE and NOME_FANTASIA are shown.
                _oComando.CommandText = TorneRia.ComandoTxt.Cnpj_Cpf(sCgCpf)
                If _oAdo.GenericReadSql(dtbCgCgp, _oComando, "TB_CLIENTE") Then
                    If dtbCgCgp.Rows.Count > 0 Then
                        VerificaCnpjCpf = False
                        With dtbCgCgp.Rows(0)
                        System.Windows.Forms.MessageBox.Show(Me, "CPF\CNPJ Já Cadastrado Para Cliente " & vbCrLf & .Item("COD_CLIENTE") & " - " & .Item("NOME_FANTASIA") & ".", "Atenção", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                        End With
                        Me.CnpjCpfTextBox.Select()
                        Me.CnpjCpfTextBox.SelectAll()
                    End If
                End If
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(Me, ex.Message, "Erro VerificaCnpjCpf", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            VerificaCnpjCpf = False
        Finally
        End Try
    End Function

    Private Sub CnpjCpfTextBox_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles CnpjCpfTextBox.KeyDown
        Try
            ' Enter only moves focus to the confirm button and does not confirm. Leaving the box
            ' this way also fires Validated, which reformats the number.
            If e.KeyValue = Keys.Enter Then
                If CnpjCpfTextBox.Text.Trim <> String.Empty Then
                    Me.F12Button.Select()
                Else
                    Me.CnpjCpfTextBox.Select()
                End If
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(Me, ex.Message, "Erro CnpjCpfTextBox_KeyPress", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        Finally
        End Try
    End Sub

    Private Sub CnpjCpfTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles CnpjCpfTextBox.KeyPress
        ' Separator keystrokes are discarded, so dots, dashes and slashes reach the box only by
        ' pasting or through Validated's formatting, which is why every reader strips them again.
        Dim strInvalido As String = "-/*+,.!@#$%¨&*`´^~:;?|\]}{[><'()"
        Try
            If strInvalido.IndexOf(e.KeyChar) >= 0 Then
                e.Handled = True
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(Me, ex.Message, "Erro CnpjCpfTextBox_KeyPress", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        Finally
        End Try
    End Sub

    Private Sub FormCgCpf_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' The shortcuts call the button handlers directly, so F12 runs the same validation and
            ' lookup as the button and F9 the same cancel.
            Select Case e.KeyValue
                Case Keys.F9
                    F9Button_Click(sender, New EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(Me, ex.Message, "Erro FormCgCpf_KeyDown", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub CnpjCpfTextBox_Validated(sender As Object, e As EventArgs) Handles CnpjCpfTextBox.Validated
        Dim sCgCpf As String = String.Empty
        Try
            sCgCpf = Trim(CnpjCpfTextBox.Text.Replace(".", "").Replace("-", "").Replace("/", ""))
            If sCgCpf <> String.Empty AndAlso objAUX.ValidCGCPF(sCgCpf) Then
                ' Only a non-empty, valid number is reformatted; invalid input is left as typed so
                ' it can be corrected.
                CnpjCpfTextBox.Text = objSTR.FormatCnpjCpf(sCgCpf.Replace(".", "").Replace("-", "").Replace("/", ""))
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(Me, ex.Message, "Erro CnpjCpfTextBox_Validated", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub
End Class
