' Collects an agreement type and a card number and then runs a card request through the
' FormFuncionalCard dialog. On load the combo is filled from initialization data, or the form
' closes if that data can't be read. F12 fills _strEpharmaE, hides this form, copies the terminal
' and the request into _sCodTerminal and _strEnvio, and shows the dialog modally. Afterwards it
' reads _strRetorno.bTrnOk and either closes or resets and shows itself again. F9 discards the
' request and closes.
Imports System.Web.Services.Protocols

Public Class FormFuncionalCardConsulta
    ''' <summary>
    ''' Set by the caller before showing the form, and copied into _sCodTerminal just before the
    ''' dialog opens.
    ''' </summary>
    Public _sTerminal As String = String.Empty
    ''' <summary>
    ''' Passed unchanged to the dialog's _bNAguardaOk field.
    ''' </summary>
    Public _bTelaAutorizacao As Boolean = False
    Public _strEpharmaE As New GeralEnvio
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try

            ' Discards any request built so far before closing.
            _strEpharmaE = New GeralEnvio
            Sair()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            ' Checked because the F12 key handler calls this method directly, so a disabled button
            ' must not run the request from the keyboard either.
            If F12Button.Enabled Then
                If CartaoTextBox.Text.Trim = String.Empty Then
                    MessageBox.Show(Me, "Por Favor Informe o Número do Cartão .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    CartaoTextBox.Select()
                Else
                    With _strEpharmaE
                        .sIdeFuncao = 70
                        .strSaldo.sNroCartao = CartaoTextBox.Text.Trim
                        ' The value comes from the CODIGO column bound on load; with no selection,
                        ' SelectedValue is Nothing and ToString throws, which the handler below
                        ' reports.
                        .strSaldo.iCONV_CODIGO = TipoComboBox.SelectedValue.ToString
                        .strSaldo.sTrilha1 = String.Empty
                        .strSaldo.sTrilha2 = String.Empty
                    End With
                    Me.Hide()
                    Dim f As New FormFuncionalCard()
                    f._bNAguardaOk = _bTelaAutorizacao
                    ' These are set before ShowDialog, so the dialog opens with the current
                    ' terminal and request.
                    _sCodTerminal = _sTerminal
                    _strEnvio = _strEpharmaE
                    f.ShowDialog(Me)
                    f.Dispose()
                    ' Success closes this form; otherwise a fresh request is built so a retry
                    ' doesn't reuse old fields, and the form reappears.
                    If _strRetorno.bTrnOk Then
                        Sair()
                    Else
                        _strEpharmaE = New GeralEnvio
                        Me.Show()
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub FormFuncionalCardConsulta_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim dtConvenio As New DataTable
        Dim _sMensagem As String = String.Empty
        Try

            ' On failure the message is shown only when it isn't empty, and the form closes either
            ' way.
            If TrazInfoInicializacao(Inicializacao.Convenio, dtConvenio, _sMensagem) Then
                With TipoComboBox
                    .DataSource = dtConvenio
                    .DisplayMember = "NOME"
                    .ValueMember = "CODIGO"
                End With
                TipoComboBox.Select()
                TipoComboBox.Focus()
            Else
                If Not String.IsNullOrEmpty(_sMensagem) Then
                    MessageBox.Show(Me, _sMensagem, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
                Sair()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, "FormFuncionalCardConsulta_Load" & ChrW(13) & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub Enter_KeyDown(sender As Object, e As KeyEventArgs) Handles _
                                                              CartaoTextBox.KeyDown, _
                                                              TipoComboBox.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                ' Enter moves focus from the combo to the card box and from the card box to F12,
                ' so pressing Enter steps through the fields in order.
                Select Case sender.name.ToString.ToUpper
                    Case "CARTAOTEXTBOX"
                        F12Button.Select()
                    Case "TIPOCOMBOBOX"
                        CartaoTextBox.Select()
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Enter_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormFuncionalCardConsulta_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            Select Case e.KeyValue
                ' 120 and 123 are the Keys.F9 and Keys.F12 codes, so the function keys act like
                ' their buttons.
                Case 120 'Fn9
                    F9Button_Click(sender, e)
                Case 123 'Fn12
                    F12Button_Click(sender, e)
                Case Else

            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormFuncionalCardConsulta_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub CartaoTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles CartaoTextBox.KeyPress
        Try
            ' Only digits are typed into the card number; control characters such as Backspace
            ' still pass so editing keeps working.
            If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CartaoTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
