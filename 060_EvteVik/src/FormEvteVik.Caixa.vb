' Six main-form buttons each hand their work to a new FenreLix FormCaixa in the same sequence.
' Each stops if VerificaBloqueio returns True, disables the button, closes the _oMsg message, runs
' VerificaIndexacao on the local connection, sets _bEscritorio on the FormCaixa and calls its
' handler of the same name with the same sender. When that call returns, the main form is made
' visible and the button is enabled again; an exception is shown in a message box and the button
' is re-enabled. Atendimento and Consulta hide the main form during the call, while the other four
' leave it shown and pass it to FormCaixa as _frmPrincipal.
Imports Conexao
Imports Auxiliares.Auxiliar
Imports Almevik
Imports Almevik.ProPublicas
Imports Auxiliares.Publicas
Imports Integracao
Imports Integracao.ModIntegracao
Imports Auxiliares
Imports FenreLix
Imports Rentabilidade
Imports ClassNota

Partial Class FormEvteVik
    Private Sub AtendimentoButton_Click(sender As System.Object, e As System.EventArgs) Handles AtendimentoButton.Click
        Dim oFormC As New FenreLix.FormCaixa
        Try
            ' A blocked state leaves before the button is touched, so it stays enabled and nothing
            ' else runs.
            If VerificaBloqueio() Then Exit Sub
            ' The button stays disabled for the whole call, so a click that reaches this handler
            ' while it is disabled does nothing.
            If AtendimentoButton.Enabled = True Then
                AtendimentoButton.Enabled = False

                Call FechaShow(_oMsg)

                ' The main form stays hidden while FormCaixa works and is shown again by Visible =
                ' True once the call returns.
                Me.Hide()

                VerificaIndexacao(Me, Auxiliares.Auxiliar.TipoConexao.Local)

                oFormC._bEscritorio = True

                ' The whole operation runs inside FormCaixa's own handler, and this method
                ' continues only after that call returns.
                oFormC.AtendimentoButton_Click(sender, e)

                Me.Visible = True
                AtendimentoButton.Enabled = True
            End If
        Catch ex As Exception
            ' The button is re-enabled here as well, otherwise an error would leave it disabled.
            MessageBox.Show(Me, ex.Message, "Erro AtendimentoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            AtendimentoButton.Enabled = True
        End Try
    End Sub

    Private Sub CheckoutButton_Click(sender As System.Object, e As System.EventArgs) Handles CheckoutButton.Click
        Dim oFormC As New FormCaixa
        Try
            If VerificaBloqueio() Then Exit Sub
            If CheckoutButton.Enabled Then
                CheckoutButton.Enabled = False

                Call FechaShow(_oMsg)

                VerificaIndexacao(Me, Auxiliares.Auxiliar.TipoConexao.Local)

                oFormC._bEscritorio = True
                ' Instead of hiding, this handler leaves the main form shown and passes it to
                ' FormCaixa as _frmPrincipal.
                oFormC._frmPrincipal = Me
                oFormC.CheckoutButton_Click(sender, e)

                Me.Visible = True
                CheckoutButton.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CheckoutButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            CheckoutButton.Enabled = True
        End Try
    End Sub

    Private Sub ConsultaButton_Click(sender As System.Object, e As System.EventArgs) Handles ConsultaButton.Click

        Dim oFormC As New FormCaixa
        Try
            If VerificaBloqueio() Then Exit Sub
            If ConsultaButton.Enabled Then
                ConsultaButton.Enabled = False

                ' Unlike the other handlers, this one closes _oMsg with FechaShowAndNull rather
                ' than FechaShow.
                Call FechaShowAndNull(_oMsg)

                Me.Hide()

                VerificaIndexacao(Me, Auxiliares.Auxiliar.TipoConexao.Local)

                oFormC._bEscritorio = True

                oFormC.ConsultaButton_Click(sender, e)

                Me.Visible = True
                ConsultaButton.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ConsultaButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ConsultaButton.Enabled = True
        End Try
    End Sub

    Private Sub ExpedicaoButton_Click(sender As System.Object, e As System.EventArgs) Handles ExpedicaoButton.Click

        Dim oFormC As New FormCaixa
        Try
            If VerificaBloqueio() Then Exit Sub
            If ExpedicaoButton.Enabled Then
                ExpedicaoButton.Enabled = False

                Call FechaShow(_oMsg)

                VerificaIndexacao(Me, Auxiliares.Auxiliar.TipoConexao.Local)
                oFormC._bEscritorio = True
                oFormC._frmPrincipal = Me
                ' A new empty EventArgs is passed here rather than the click's own e.
                oFormC.ExpedicaoButton_Click(sender, New System.EventArgs)


                Me.Visible = True
                ExpedicaoButton.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ExpedicaoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ExpedicaoButton.Enabled = True
        End Try
    End Sub

    Private Sub OperacaoButton_Click(sender As System.Object, e As System.EventArgs) Handles OperacaoButton.Click

        Dim oFormC As New FormCaixa
        Try
            If VerificaBloqueio() Then Exit Sub
            If OperacaoButton.Enabled = True Then
                OperacaoButton.Enabled = False

                Call FechaShow(_oMsg)

                VerificaIndexacao(Me, Auxiliares.Auxiliar.TipoConexao.Local)
                oFormC._bEscritorio = True
                oFormC._frmPrincipal = Me
                oFormC.OperacaoButton_Click(sender, e)


                Me.Visible = True
                OperacaoButton.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro OperacaoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            OperacaoButton.Enabled = True
        End Try
    End Sub

    Private Sub PontoButton_Click(sender As System.Object, e As System.EventArgs) Handles PontoButton.Click

        Dim oFormC As New FormCaixa
        Try

            If VerificaBloqueio() Then Exit Sub
            If PontoButton.Enabled = True Then
                PontoButton.Enabled = False

                Call FechaShow(_oMsg)

                VerificaIndexacao(Me, Auxiliares.Auxiliar.TipoConexao.Local)
                oFormC._bEscritorio = True
                oFormC._frmPrincipal = Me
                oFormC.PontoButton_Click(sender, e)

                Me.Visible = True
                PontoButton.Enabled = True
            End If
        Catch ex As Exception
            ' The button is re-enabled before the message box, and Exit Sub then ends the handler.
            PontoButton.Enabled = True

            MessageBox.Show(Me, ex.Message, "Erro PontoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
    End Sub

End Class
