''' <summary>
''' Collects a card number and an agreement type, fills the Epharma send structure for a balance
''' request, and runs FormEpharma modally to process it. Load fills the type combo from
''' Epharma.TrazInfoInicializacao and closes the form if that fails. F12 (button or key) checks the
''' card, fills _strEpharmaE with function code 70, copies terminal and request into Epharma's
''' shared fields, and shows FormEpharma; on success this form closes, otherwise it clears
''' _strEpharmaE and reappears. F9 clears _strEpharmaE and closes. The caller sets the three public
''' fields before showing the form.
''' </summary>
Public Class FormConsulta

    ''' <summary>
    ''' Copied into Epharma._sCodTerminal just before FormEpharma is shown.
    ''' </summary>
    Public _sTerminal As String = String.Empty
    ''' <summary>
    ''' Passed on as FormEpharma._bNAguardaOk.
    ''' </summary>
    Public _bTelaAutorizacao As Boolean = Nothing
    ''' <summary>
    ''' Request built by F12 and published as Epharma._strEnvio; reset to Nothing on F9 and after a
    ''' failed transaction.
    ''' </summary>
    Public _strEpharmaE As Epharma.GeralEnvio = Nothing

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            Me._strEpharmaE = Nothing
            Call Me.Sair()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            ' Needed because FormConsulta_KeyDown calls this handler directly on F12, which a
            ' disabled button would not stop.
            If Me.F12Button.Enabled = True Then
                If Me.CartaoTextBox.Text.Trim = String.Empty Then
                    MessageBox.Show(Me, "Por Favor Informe o Número do Cartão .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Me.CartaoTextBox.Select()
                Else

                    With Me._strEpharmaE
                        .sIdeFuncao = CStr(70)
                        .strSaldo.sNroCartao = Me.CartaoTextBox.Text.Trim
                        ' The value comes from the CODIGO column bound to the combo in the Load
                        ' handler.
                        .strSaldo.iCONV_CODIGO = Me.TipoComboBox.SelectedValue.ToString
                        .strSaldo.sTrilha1 = String.Empty
                        .strSaldo.sTrilha2 = String.Empty

                    End With

                    ' The form stays hidden while FormEpharma runs with it as owner, and reappears
                    ' only if the transaction fails.
                    Me.Hide()

                    Dim oFrm As New FormEpharma

                    oFrm._bNAguardaOk = Me._bTelaAutorizacao
                    ' Data reaches the operation through Epharma's shared fields, so both are set
                    ' before ShowDialog.
                    Epharma._sCodTerminal = Me._sTerminal
                    Epharma._strEnvio = Me._strEpharmaE
                    oFrm.ShowDialog(Me)
                    oFrm.Dispose()

                    ' The outcome is read from Epharma._strRetorno once the modal dialog has
                    ' closed.
                    If Epharma._strRetorno.bTrnOk Then
                        Me.Sair()
                    Else
                        Me._strEpharmaE = Nothing
                        Me.Show()
                    End If

                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormConsulta_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim dt As New DataTable
        Dim sMsg As String = String.Empty

        Try

            ' dt and sMsg are filled by the call; the combo is bound only when it returns True.
            If Epharma.TrazInfoInicializacao(Epharma.Inicializacao.Convenio, dt, sMsg) = True Then

                With Me.TipoComboBox
                    .DataSource = dt
                    .DisplayMember = "NOME"
                    .ValueMember = "CODIGO"
                End With

                Me.TipoComboBox.Select()
                Me.TipoComboBox.Focus()

            Else
                If String.IsNullOrEmpty(sMsg) = False Then
                    MessageBox.Show(Me, sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If

                ' On failure the form closes during its own Load, after showing any message the
                ' call returned.
                Call Me.Sair()

            End If
        Catch ex As Exception
            MessageBox.Show(Me, "FormConsulta_Load" & vbCr & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub Sair()
        Try

            Me.Close()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Enter_KeyDown(sender As Object, e As KeyEventArgs) Handles CartaoTextBox.KeyDown, TipoComboBox.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then

                ' Dispatch depends on the designer names of the controls; Enter moves focus from
                ' the type combo to the card box, then to F12Button.
                Select Case sender.name.ToString.ToUpper

                    Case "CARTAOTEXTBOX"
                        Me.F12Button.Select()

                    Case "TIPOCOMBOBOX"
                        Me.CartaoTextBox.Select()

                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Enter_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormConsulta_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' F9 and F12 reuse the button handlers, passing this event's sender and arguments,
            ' which those handlers ignore.
            Select Case e.KeyValue
                Case Keys.F9
                    Me.F9Button_Click(sender, e)
                Case Keys.F12
                    Me.F12Button_Click(sender, e)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormConsulta_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub CartaoTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles CartaoTextBox.KeyPress
        Try

            ' Only digits and control keys such as Backspace get through; typing "12a3" leaves
            ' "123".
            If Char.IsDigit(e.KeyChar) = False AndAlso Char.IsControl(e.KeyChar) = False Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CartaoTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
