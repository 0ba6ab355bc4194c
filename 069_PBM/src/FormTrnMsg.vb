''' <summary>
''' A transient status window that, once shown, starts a timer which alternates its label between
''' "Aguarde" and the caller's message (or "Verificando" when none is given). The caller sets _sMsg
''' before showing the form and can read _bSair after it closes. Pressing Escape or F9 closes the
''' window through Sair.
''' </summary>
Public Class FormTrnMsg
    Public _bSair As Boolean
    ''' <summary>
    ''' Read again on every tick, so a change made while the form is open appears at the next
    ''' alternation.
    ''' </summary>
    Public _sMsg As String = String.Empty
    Public Enum TipoTrans As Integer
        RecuperaPreAutorizacao = 0
        EfetivaTransacao = 1
        ConfirmacaoTransacao = 2
        AnulaTransacao = 3
        PagamentoTransacao = 4
    End Enum

    Private Sub FormTrnMsg_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try

            ' The timer starts only once the form is visible, so blinking never runs before the
            ' first paint.
            Timer1.Enabled = True
            If _sMsg <> String.Empty Then
                MsgLabel.Text = _sMsg
            Else
                MsgLabel.Text = "Verificando"
            End If
        Catch EX As Exception
            MessageBox.Show(Me, EX.Message, "Erro FormTrnMsg_Shown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    'SAIR --------------------------------------------------------------------------------------------------
    Private Sub Sair(ByVal bF9 As Boolean)
        Try
            _bSair = bF9

            Me.Close()

        Catch ex As Exception
            Throw New Exception("Erro Sair" & vbNewLine & ex.Message)
        End Try
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Dim sMsg As String = String.Empty

        Try
            ' For example, a first tick turns "Verificando" into "Aguarde", and the next tick
            ' restores it.
            If MsgLabel.Text = "Aguarde" Then
                If _sMsg <> String.Empty Then
                    MsgLabel.Text = _sMsg
                Else
                    MsgLabel.Text = "Verificando"
                End If
            Else
                MsgLabel.Text = "Aguarde"
            End If

            'Refresh       
            MsgLabel.Refresh()

            Me.Refresh()
            ' DoEvents processes pending window messages so the repaint and key presses are
            ' handled during the tick.
            Application.DoEvents()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub FormTrnMsg_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Both keys pass True, so _bSair does not tell Escape from F9.
            Select Case e.KeyValue
                Case Keys.Escape
                    Sair(True)
                Case Keys.F9
                    Sair(True)
            End Select

        Catch EX As Exception
            MessageBox.Show(Me, EX.Message, "Erro FormTrnMsg_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
