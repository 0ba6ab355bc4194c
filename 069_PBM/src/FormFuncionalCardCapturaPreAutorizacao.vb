' Collects a salesperson code and a numeric authorization number, checks the salesperson with
' permission 560 for the current store, then fills the shared FuncionalCard request fields and
' shows FormFuncionalCard modally. F12, by button or key, runs this whole path, and F9 cancels.
' Load runs VerDadosInicial on the connection and resets the shared confirmation result. After a
' successful card transaction, the salesperson code is written into the shared confirmation data
' and the dialog closes through the F9 path.
Imports Conexao

Public Class FormFuncionalCardCapturaPreAutorizacao

    Private _oAdo As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' Its Connection is used by VerDadosInicial on load and by both salesperson permission checks.
    ''' </summary>
    Private _oComando As New Conexao.GenericCommand
    Private _strDados As Conexao.Util.Server = Nothing

    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Try
            ' Both buttons are turned off first so a repeated key or click can't start either
            ' action during this one. They are turned back on here only if setting the result
            ' throws.
            Me.F9Button.Enabled = False
            Me.F12Button.Enabled = False

            ' Through DialogResult, as Close does on .NET: Mono refuses a Close while the card screen that
            ' just ended itself is still taken as the active one.
            Me.DialogResult = Windows.Forms.DialogResult.Cancel

        Catch ex As Exception
            Me.F9Button.Enabled = True
            Me.F12Button.Enabled = True
            MessageBox.Show(Me, "F9Button_Click - " & Chr(13) & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F12Button.Click
        ' Declared outside Try so that Finally can dispose the card form after success, an error
        ' or an early exit.
        Dim f As FormFuncionalCard = Nothing

        Try
            Me.F9Button.Enabled = False
            Me.F12Button.Enabled = False

            ' Each early Exit Sub still passes through Finally, so the buttons are enabled again
            ' after the warning.
            If VendedorTextBox.Text.Trim = String.Empty Then
                MessageBox.Show(Me, "Por Favor Informe um Vendedor.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                VendedorTextBox.Select()
                Exit Sub
            End If

            ' Validated only fires when focus leaves the salesperson box, and pressing the F12 key
            ' doesn't move focus. That is why the same permission is checked again here.
            If Not Conexao.Permissao.Autoriza_Modulo_Funcao(560,
                                                            VendedorTextBox.Text.Trim,
                                                            Almevik.ProPublicas.sCodLoja,
                                                            _oComando.Connection,
                                                            False, "") Then
                MessageBox.Show(Me, "Usuário Informado Não é Um Vendedor Válido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                VendedorTextBox.Select()
                VendedorTextBox.SelectAll()
                Exit Sub
            End If

            ' The request goes into these shared fields before the card form opens. Nothing is
            ' passed to that form directly.
            With FuncionalCard._strEnvio
                .sIdeFuncao = 4
                ' Every space is removed, so "12 34 5" becomes "12345".
                .strConsulta.sNroAut = Me.AutorizacaoMaskedTextBox.Text.Replace(Chr(32), String.Empty).Trim
            End With

            f = New FormFuncionalCard
            f._bNAguardaOk = True
            f.ShowDialog(Me)

            ' Only a successful transaction stores the salesperson and closes the dialog.
            ' Otherwise the dialog stays open for another try.
            If FuncionalCard._strRetorno.bTrnOk Then
                FuncionalCard._strConfirmacaoAutorizacao.strFuncionalCard.sCodAtendente = VendedorTextBox.Text.Trim
                ' Ends this dialog, but the Finally block still runs afterwards, re-enabling the
                ' buttons and disposing f.
                F9Button_Click(sender, e)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, "F12Button_Click - " & Chr(13) & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.F9Button.Enabled = True
            Me.F12Button.Enabled = True
            If f IsNot Nothing Then f.Dispose()
        End Try
    End Sub

    Private Sub FormFuncionalCardCapturaPreAutorizacao_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            If Not Almevik.ProPublicas.VerDadosInicial(Me, _strDados, _oComando.Connection) Then
                MessageBox.Show(Me, "Conexão Com o Base Local Fechada.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' This cancels the dialog, but the reset of the shared confirmation below still
                ' runs.
                F9Button_Click(sender, e)
            End If

            ' These shared fields outlive this form, so they are cleared on every load.
            FuncionalCard._strConfirmacaoAutorizacao.bTrnOk = False
            FuncionalCard._strConfirmacaoAutorizacao.sMsg = String.Empty

        Catch ex As Exception
            MessageBox.Show(Me, "FormFuncionalCardCapturaPreAutorizacao_Load - " & Chr(13) & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub AutorizacaoMaskedTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles AutorizacaoMaskedTextBox.KeyPress
        Try
            ' Control characters such as Backspace get through. Any other non-digit is discarded,
            ' so typing "A" leaves the box unchanged.
            If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, "AutorizacaoTextBox_KeyPress" & Chr(13) & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormFuncionalCardCapturaPreAutorizacao_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F9
                    ' While a click handler has the buttons turned off, this check stops a second
                    ' run from starting.
                    If Me.F9Button.Enabled = True Then
                        F9Button_Click(sender, New EventArgs)
                    End If

                Case Keys.F12
                    If Me.F12Button.Enabled = True Then
                        F12Button_Click(sender, New EventArgs)
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, "FormFuncionalCardCapturaPreAutorizacao_KeyDown - " & Chr(13) & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub VendedorTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _
        VendedorTextBox.KeyDown, _
        AutorizacaoMaskedTextBox.KeyDown

        Select Case e.KeyCode
            Case Keys.Enter
                ' The control's late-bound Name is compared in upper case. Enter moves focus from
                ' the salesperson box to the authorization box, then to the F12 button. Renaming
                ' either control makes its Enter do nothing.
                Select Case sender.name.ToUpper
                    Case "AUTORIZACAOMASKEDTEXTBOX"
                        F12Button.Select()

                    Case "VENDEDORTEXTBOX"
                        AutorizacaoMaskedTextBox.Select()

                End Select
        End Select
    End Sub

    Private Sub VendedorTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles VendedorTextBox.Validated
        Try
            ' An empty box is not checked here. F12 rejects it instead.
            If Not String.IsNullOrEmpty(Me.VendedorTextBox.Text.Trim) Then
                If Not Conexao.Permissao.Autoriza_Modulo_Funcao(560,
                                                                Me.VendedorTextBox.Text.Trim,
                                                                Almevik.ProPublicas.sCodLoja,
                                                                _oComando.Connection,
                                                                False, "") Then

                    MessageBox.Show(Me, "Usuário Informado Não é Um Vendedor Válido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ' Focus is sent back through BeginInvoke so it takes effect after the current
                    ' focus change finishes, instead of being overridden by it.
                    BeginInvoke(New MethodInvoker(AddressOf Me.VendedorTextBox.Select))
                    Me.VendedorTextBox.SelectAll()
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, "VendedorTextBox_Validated - " & Chr(13) & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
