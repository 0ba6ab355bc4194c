' A dialog asks for a month number from 1 to 12 and hands it back through the public field _sMes,
' which the caller can also set beforehand as the initial value. Values outside 1 to 12 are
' rejected both when the box loses focus and on Enter. On Enter a valid month is stored and the
' user is asked to confirm a month/year. The year comes from the company's DTA_FATURAMENTO date.
' Escape or F9 pressed at form level clears _sMes before closing, so the caller can tell a cancel
' from a choice.
Imports Conexao.Conexao
Public Class FormMes
    ''' <summary>
    ''' Initial month shown on load, restored when invalid input is rejected, and overwritten with
    ''' the typed month on a valid Enter.
    ''' </summary>
    Public _sMes As String = String.Empty

    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Try
            Call Sair()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    Private Sub FormMes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Preselecting the caller's month lets the first keystroke replace it.
            MesTextBox.Text = _sMes
            MesTextBox.Select()
            MesTextBox.SelectAll()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormMes_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub MesTextBox_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MesTextBox.Validated
        Try
            ' Val returns 0 for empty or non-numeric text, so blanks fail this 1 to 12 range check
            ' just like 0 or 13 do.
            If Val(MesTextBox.Text) <= 0 OrElse Val(MesTextBox.Text) >= 13 Then
                MessageBox.Show(Me, "Mês Informado Não é Válido", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                MesTextBox.Text = _sMes
                ' Select is deferred through BeginInvoke so it runs after the Validated event
                ' finishes, which pulls focus back to the box instead of letting it move on.
                BeginInvoke(New MethodInvoker(AddressOf MesTextBox.Select))
                MesTextBox.SelectAll()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MesTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Every closing path, whether button, keys or confirmation, goes through here.
    ''' </summary>
    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormMes_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            Select Case e.KeyValue
                ' Key code 27 is Escape and 120 is F9.
                Case Is = 27, 120
                    _sMes = String.Empty
                    Call F9Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormMes_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub MesTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MesTextBox.KeyDown
        Try
            Select Case e.KeyValue
                ' Key code 13 is Enter.
                Case Is = 13
                    If Val(MesTextBox.Text) <= 0 OrElse Val(MesTextBox.Text) >= 13 Then
                        MessageBox.Show(Me, "Mês Informado Não é Válido", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        MesTextBox.SelectAll()
                        Exit Select
                    End If
                    ' _sMes is set before the confirmation, so answering No keeps the typed month
                    ' while the form stays open.
                    _sMes = Trim(MesTextBox.Text)
                    Dim sAnoPeriodo As Integer
                    Dim dDtaFaturamento As Date
                    dDtaFaturamento = Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO")
                    sAnoPeriodo = dDtaFaturamento.Year

                    ' The year is picked relative to the billing month. With billing month 3 of
                    ' year Y, typing 2 or 3 gives Y, while typing 5 gives Y-1.
                    If dDtaFaturamento.Month >= Convert.ToInt32(_sMes) Then
                        If MessageBox.Show(Me, "Arquivo Texto de " & _sMes & "/" & sAnoPeriodo & " ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            Call Sair()
                        End If
                    Else
                        sAnoPeriodo = sAnoPeriodo - 1
                        If MessageBox.Show(Me, "Arquivo Texto de " & _sMes & "/" & sAnoPeriodo & " ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            Call Sair()
                        End If
                    End If
                Case Is = 120
                    Call F9Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MesTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    Private Sub MesTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MesTextBox.KeyPress
        Try
            ' Only digits and control characters such as Backspace reach the textbox. Any other
            ' key is discarded through Handled.
            If Char.IsNumber(e.KeyChar) = True OrElse Char.IsControl(e.KeyChar) = True Then
                Auxiliares.Publicas.objAUX.FormatDec(sender.text, 0, True)
            Else
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MesTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
