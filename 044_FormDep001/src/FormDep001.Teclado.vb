' Keyboard and validation handlers for the dependent registration form: per-field KeyPress filters
' block characters by setting e.Handled, and form-level handlers uppercase letters and map keys to
' the form's buttons and navigation. Validated handlers check dates, CPF/CNPJ and the credit limit
' after a field loses focus. On failure they show a message, reset the field and use BeginInvoke
' to return focus after the current focus change completes. The CPF/CNPJ check queries the
' database for clients already using the document, and the limit check compares the dependents'
' total against _dLimite.
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports System.Math
Imports TorneRia
Imports Conexao
Imports Conexao.ADOSeven


Partial Friend Class FormDep001
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' A letter is rejected only as the first character; once the trimmed text is non-empty, any
    ''' key passes.
    ''' </summary>
    Private Sub CodigoMaskEdit_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles codigoMaskEdit.KeyPress
        Try
            If Trim(codigoMaskEdit.Text) = String.Empty Then
                If Char.IsLetter(e.KeyChar) Then
                    MessageBox.Show("O Código Deve Iniciar Com Número !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                    e.Handled = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CodigoMaskEdit_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Although named Keydown, this handles KeyPress; digits and control characters such as
    ''' Backspace pass, and everything else is swallowed.
    ''' </summary>
    Private Sub CpfCnpjTextbox_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cpfCnpjTextbox.KeyPress
        Try
            If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CpfCnpjTextBox_Keydown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' On Enter, an invalid non-empty date (slashes removed before the emptiness test) keeps focus,
    ''' while an empty date just marks the Enter as handled.
    ''' </summary>
    Private Sub DataMaskEdit_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dataMaskEdit.KeyPress
        Try
            If e.KeyChar = Chr(13) Then
                If Trim(dataMaskEdit.Text.Replace("/", "")) <> String.Empty Then
                    If Not ValidaData(dataMaskEdit.Text) Then
                        dataMaskEdit.Focus()
                    End If
                Else
                    e.Handled = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DataMaskedit_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Shared by the admission and date fields; sender is an Object, so Text, Clear and Select are
    ''' resolved late-bound at run time. BeginInvoke queues Select to run after the focus change
    ''' that raised Validated has finished.
    ''' </summary>
    Private Sub dataMaskEdit_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles AdmissaoMaskEdit.Validated, dataMaskEdit.Validated
        Try
            If Trim(sender.Text.Replace("/", "")) <> String.Empty Then
                If Not ValidaData(sender.Text) Then
                    MessageBox.Show("Data Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    sender.Clear()
                    BeginInvoke(New MethodInvoker(AddressOf sender.Select))
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro dataMaskEdit_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Each function key only acts when its button is enabled, so shortcuts obey the same enabled
    ''' state as the buttons.
    ''' </summary>
    Private Sub FormDep001_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.F4
                    If f4Button.Enabled Then
                        F4Button_Click(f4Button, New EventArgs)
                    End If
                Case Keys.F8
                    If f8Button.Enabled Then
                        F8Button_Click(f8Button, New EventArgs)
                    End If
                Case Keys.F9
                    If f9Button.Enabled Then
                        F9Button_Click(f9Button, New EventArgs)
                    End If
                Case Keys.F12
                    If f12Button.Enabled Then
                        F12Button_Click(f12Button, New EventArgs)
                    End If
                Case Keys.F3
                    If f3Button.Enabled Then
                        F3Button_Click(f3Button, New EventArgs)
                    End If
                Case Keys.F7
                    If f7Button.Enabled Then
                        F7Button_Click(f7Button, New EventArgs)
                    End If
                ' The CPF/CNPJ and CEP fields are excluded, so Enter there does not jump to the
                ' next field.
                Case Keys.Enter                         'Tecla Enter Pula Campos Automatico.
                    If Not cpfCnpjTextbox.Focused AndAlso Not cepTextBox.Focused Then objAUX.EnterTAB(e)
                Case Keys.M
                    ' The modifier test is an exact equality, so Alt+M matches but Ctrl+Alt+M does
                    ' not; the code field is unlocked and its current text is kept in sTempCod.
                    If Control.ModifierKeys = Keys.Alt Then
                        codigoMaskEdit.Enabled = True
                        codigoMaskEdit.Select()
                        sTempCod = codigoMaskEdit.Text
                    End If
                ' PageDown calls Proximo(False) and PageUp calls Proximo(True).
                Case Keys.PageDown
                    Proximo(False)
                Case Keys.PageUp
                    Proximo(True)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormDep001_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub FormDep001_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' KeyChar is writable, so the receiver gets the uppercase letter instead of the typed
            ' one.
            If Char.IsLetter(e.KeyChar) Then e.KeyChar = Char.ToUpper(e.KeyChar)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormDep001_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub FoneTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles foneTextBox.KeyPress
        Try
            If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FoneTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Delete raises KeyDown but produces no KeyPress character, so the digit filter below cannot
    ''' see it; this handler marks it handled instead.
    ''' </summary>
    Private Sub limiteMaskEdit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles limiteMaskEdit.KeyDown
        Try
            If e.KeyValue = Keys.Delete Then e.Handled = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro limiteMaskEdit_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' After the digit filter, the Finally block always hands the key and current text to
    ''' oFuncao.Valor with 8 and 2. Empty text, or any exception, first resets the field to "0,00".
    ''' </summary>
    Private Sub LimiteMaskEdit_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles limiteMaskEdit.KeyPress
        Try
            If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then e.Handled = True
        Catch ex As Exception
            limiteMaskEdit.Text = "0,00"
        Finally
            If limiteMaskEdit.Text <> "" AndAlso limiteMaskEdit.Text <> String.Empty Then
                oFuncao.Valor(e, limiteMaskEdit.Text, 8, 2)
                ' Keeps the caret at the end so typed digits are appended.
                limiteMaskEdit.SelectionStart = limiteMaskEdit.Text.Length
            Else
                limiteMaskEdit.Text = "0,00"
                oFuncao.Valor(e, limiteMaskEdit.Text, 8, 2)
                limiteMaskEdit.SelectionStart = limiteMaskEdit.Text.Length
            End If
        End Try
    End Sub

    ''' <summary>
    ''' On Enter, only an exactly empty name is refused and focus stays. Otherwise a digit is
    ''' rejected while the trimmed name is still empty.
    ''' </summary>
    Private Sub NomeTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles nomeTextBox.KeyPress
        Try
            If e.KeyChar = Chr(13) Then
                If sender.text = String.Empty Then
                    MessageBox.Show("Nome de Dependente Inválido !", "Atenção",
                                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    sender.focus()
                End If
            Else
                If Trim(nomeTextBox.Text) = String.Empty Then
                    If Char.IsDigit(e.KeyChar) Then
                        MessageBox.Show("O Nome Deve Começar Com Letras !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                        e.Handled = True
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro NomeTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub NroImovelTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles nroImovelTextBox.KeyPress
        Try
            ' Same digit-or-control filter as the phone and CPF/CNPJ fields.
            If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro NroImovelTextBox_Keypress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Skipped while the F9 button has focus. Text of 11 or more characters goes to the checksum
    ''' test, and shorter text only offers a continue-anyway prompt. For example, "1234567890" (10
    ''' characters) reaches the prompt, and choosing No reselects the field.
    ''' </summary>
    Private Sub cpfCnpjTextbox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles cpfCnpjTextbox.Validated
        Dim DsValid As DataSet = New DataSet
        Try
            If Not f9Button.Focused Then
                If cpfCnpjTextbox.Text <> String.Empty Then
                    If cpfCnpjTextbox.Text.Length >= 11 Then
                        If Not objAUX.ValidCGCPF(Trim(cpfCnpjTextbox.Text)) Then
                            If MessageBox.Show("Cnpj/Cpf Inválido, Continua Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                                BeginInvoke(New MethodInvoker(AddressOf cpfCnpjTextbox.Select))
                            End If
                        Else
                            ' The alert is shown and repainted before the blocking query so the
                            ' message is visible while the query runs.
                            oMsg = New FrmShowAlert
                            oMsg.lblMSG.Text = "Verificando Cnpj..."
                            oMsg.Show(Me)
                            oMsg.lblMSG.Refresh()
                            oMsg.Refresh()

                            ' The query is built from the trimmed document, the current code,
                            ' sCodCli and False.
                            oComando.CommandText = ComandoTxt.Cnpj_Cpf(Trim(cpfCnpjTextbox.Text), Trim(codigoMaskEdit.Text), sCodCli, False)
                            oComando.Connection = GenericCommand.GenericConnection
                            If oAdo.GenericReadSql(DsValid, oComando, "Cliente", Nothing, True) Then
                                ' Every returned table with rows is reported by its first row's
                                ' names. The dependent-name variant is chosen only when
                                ' NOME_CONSUMIDOR is found after column position 0.
                                For i As Integer = 0 To DsValid.Tables.Count - 1
                                    If DsValid.Tables(i).Rows.Count > 0 Then
                                        If DsValid.Tables(i).Columns.IndexOf("NOME_CONSUMIDOR") > 0 Then
                                            MessageBox.Show("Cnpj Já Utilizado Pelo  Cliente " & DsValid.Tables(i).Rows(0)("nome_fantasia").ToString & " Dependente " & DsValid.Tables(i).Rows(0)("nome_consumidor") & "!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                                        Else
                                            MessageBox.Show("Cnpj Já Utilizado Pelo Cliente " & DsValid.Tables(i).Rows(0)("nome_fantasia").ToString & "!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                                        End If
                                    End If
                                Next
                                ' The field is cleared whenever the read reports success, whatever
                                ' the row counts were.
                                cpfCnpjTextbox.Text = String.Empty
                            End If
                        End If
                    Else
                        ' Always true in this branch; the warning is followed by Exit Sub, and the
                        ' Finally block still runs.
                        If cpfCnpjTextbox.Text.Length < 11 Then
                            If MessageBox.Show("Cnpj/Cpf Inválido, Continua Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                                BeginInvoke(New MethodInvoker(AddressOf cpfCnpjTextbox.Select))
                            End If
                            Exit Sub
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CnpjCpfTextBox_LostFocus", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on every exit path, including Exit Sub and exceptions.
            FechaShow(oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Puts the caret at the end on entry, matching the KeyPress handler.
    ''' </summary>
    Private Sub Limitemaskedit_focus(ByVal sender As Object, ByVal e As System.EventArgs) Handles limiteMaskEdit.GotFocus
        limiteMaskEdit.SelectionStart = limiteMaskEdit.Text.Length
    End Sub
    ''' <summary>
    ''' Converts the Brazilian-formatted text to a number for Val, which reads only a leading
    ''' numeric prefix. For example, "1.234,56" becomes "1234,56" after removing dots, then
    ''' "1234.56", which gives 1234.56, while "150,00" becomes "150.00", which gives 150.
    ''' </summary>
    Private Sub limiteMaskEdit_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles limiteMaskEdit.Validated
        Dim dLimite As Decimal
        Dim bProv As Boolean = False
        Try
            If limiteMaskEdit.Text.IndexOf(".") <> -1 Then
                dLimite = Val(limiteMaskEdit.Text.Replace(".", "").Replace(",", "."))
            Else
                dLimite = Val(limiteMaskEdit.Text.Replace(",", "."))
            End If
            ' For an existing record, the check runs only when bLimite is set, the new limit is
            ' positive and it differs from the stored vlr_limite. For a new record it always runs.
            If drPesquisar IsNot Nothing Then        'altera provisional
                If bLimite AndAlso dLimite > 0 Then
                    If Val(drPesquisar("vlr_limite").ToString.Replace(",", ".")) <> dLimite Then
                        bProv = True
                    End If
                End If
            Else                                     'insere provisional
                bProv = True
            End If

            If bProv Then
                ' Rejects when the sum of existing dependents plus the new value exceeds _dLimite.
                ' For example, with _dLimite 1000 and dependents totalling 800, a limit of 300
                ' gives 1100, so it is rejected and reset to "0,00".
                If _dLimite < ValorTDependente(sCodCli, "") + dLimite Then
                    MessageBox.Show(Me, "Valor de Limite Maior Que o Permitido!", "Atenção", MessageBoxButtons.OK,
                                            MessageBoxIcon.Asterisk)
                    limiteMaskEdit.Text = "0,00"
                    BeginInvoke(New MethodInvoker(AddressOf limiteMaskEdit.Select))
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro limiteMaskEdit_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#Region "---Botões Padroes---"

#End Region

End Class
