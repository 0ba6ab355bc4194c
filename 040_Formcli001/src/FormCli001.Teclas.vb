' Filters keystrokes, maps function keys to the form's buttons, switches editing controls on, and
' checks field values when focus leaves them on the customer form. Money fields hand each key to
' oFuncao.Valor with a pair of limits and move the caret to the end. On leaving a field they
' default empty text to "0,00" or run Valor again without a key event. The CNPJ/CPF check runs a
' two-query duplicate lookup through the shared oComando and _oADO objects. It shows a progress
' alert kept in the form-level oMsg, which is closed both after the lookup and when the form
' closes.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Conexao
Imports AuxLib = Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Microsoft.Reporting.WinForms
Imports TorneRia
Partial Public Class FormCli001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Limits 9 and 2 match the pair passed by ComissaodeentregaMaskedTextBox_Validated, so a
    ''' change to one should be mirrored in the other.
    ''' </summary>
    Private Sub ComissaodeEntregaMaskedTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComissaodeEntregaMaskedTextBox.KeyPress

        ' The KeyPressEventArgs is passed through so Valor can act on the pending key before the
        ' box inserts it.
        oFuncao.Valor(e, ComissaodeEntregaMaskedTextBox.Text, 9, 2)
        ' KeyPress fires before the character is inserted, so moving the caret to the current
        ' length makes the accepted key land at the end of the text.
        ComissaodeEntregaMaskedTextBox.SelectionStart = ComissaodeEntregaMaskedTextBox.Text.Length

    End Sub

    Private Sub ComissaodevendaMaskedTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComissaodevendaMaskedTextBox.KeyPress

        Try

            ' Keystrokes use the pair 4, 2, while ComissaodevendaMaskedTextBox_Validated passes 5,
            ' 2 for the same box.
            oFuncao.Valor(e, ComissaodevendaMaskedTextBox.Text, 4, 2)
            ComissaodevendaMaskedTextBox.SelectionStart = ComissaodevendaMaskedTextBox.Text.Length

        Catch ex As Exception
            MessageBox.Show(DirectCast(Me, IWin32Window), ex.Message, "Erro ComissaodevendaMaskedTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub CnpjCpfTextBox_keyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CnpjCpfTextBox.KeyPress

        Try
            ' Control characters such as Backspace pass this test, and any other non-digit is
            ' swallowed. For example, '7' is kept, 'x' is dropped and Backspace still deletes.
            If (Not Char.IsControl(e.KeyChar)) AndAlso (Not Char.IsDigit(e.KeyChar)) Then
                e.Handled = True
            End If
            ' Enter is a control character and survives the first test, so it needs this separate
            ' check to be suppressed as well.
            If e.KeyChar = Convert.ToChar(13) Then
                e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(DirectCast(Me, IWin32Window), ex.Message, "Erro CnpjCpfTextBox_keyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Sub DatamaskedtextBox_keyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataMaskedTextBox.KeyPress
        Try
            ' A letter is not marked handled here. Instead its KeyChar is rewritten to the null
            ' character, and digits, symbols and control keys pass through unchanged.
            If Char.IsLetter(e.KeyChar) Then

                e.KeyChar = Chr(0)
            End If

            DDDTextBox.SelectionStart = DDDTextBox.Text.Length
        Catch ex As Exception
            MessageBox.Show(DirectCast(Me, IWin32Window), ex.Message, "Erro DatamaskedtextBox_keyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub DDDTextBox_keypress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DDDTextBox.KeyPress
        Try
            ' Same letter-to-null rewrite as the date box, so DDD accepts digits and punctuation
            ' but no letters.
            If Char.IsLetter(e.KeyChar) Then

                e.KeyChar = Chr(0)
            End If

            DDDTextBox.SelectionStart = DDDTextBox.Text.Length
        Catch ex As Exception
            MessageBox.Show(DirectCast(Me, IWin32Window), ex.Message, "Erro DDDTextBox_keypress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub DescontoMaskedTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DescontoMaskedTextBox.KeyPress
        Try

            ' Discount keystrokes go through Valor with limits 4 and 2.
            oFuncao.Valor(e, DescontoMaskedTextBox.Text, 4, 2)

            DescontoMaskedTextBox.SelectionStart = DescontoMaskedTextBox.Text.Length

        Catch ex As Exception
            MessageBox.Show(DirectCast(Me, IWin32Window), ex.Message, "Erro DescontoMaskedTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Diasdecarenciatextbox_keypress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DiasdeCarenciaTextBox.KeyPress
        Try
            ' Carência days accept only digits plus control keys, so the value can never contain a
            ' sign or decimal separator.
            If (Not Char.IsControl(e.KeyChar)) AndAlso (Not Char.IsDigit(e.KeyChar)) Then
                e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(DirectCast(Me, IWin32Window), ex.Message, "Erro Diasdecarenciatextbox_keypress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Diasbackuptextbox_keypress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DiasBackupTextBox.KeyPress
        Try
            ' Same digit-only rule as the carência field, applied to the backup days count.
            If (Not Char.IsControl(e.KeyChar)) AndAlso (Not Char.IsDigit(e.KeyChar)) Then
                e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(DirectCast(Me, IWin32Window), ex.Message, "Erro Diasbackuptextbox_keypress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub EncargosMaskedTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles EncargosMaskedTextBox.KeyPress
        Try

            ' Encargos uses limits 5 and 2, the same pair passed by
            ' EncargosMaskedTextBox_Validated.
            oFuncao.Valor(e, EncargosMaskedTextBox.Text, 5, 2)

            EncargosMaskedTextBox.SelectionStart = EncargosMaskedTextBox.Text.Length

        Catch ex As Exception
            MessageBox.Show(DirectCast(Me, IWin32Window), ex.Message, "Erro EncargosMaskedTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FaturaMaskedTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FaturaMaskedTextBox.KeyPress
        Try

            ' Fatura uses limits 5 and 2 and moves the caret to the end like the other money
            ' fields.
            oFuncao.Valor(e, FaturaMaskedTextBox.Text, 5, 2)

            FaturaMaskedTextBox.SelectionStart = FaturaMaskedTextBox.Text.Length

        Catch ex As Exception
            MessageBox.Show(DirectCast(Me, IWin32Window), ex.Message, "Erro FaturaMaskedTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FaxtextBox_keyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FaxTextBox.KeyPress
        Try

            ' Fax accepts digits and control keys only. Unlike the CNPJ box, Enter is not
            ' suppressed here.
            If (Not Char.IsControl(e.KeyChar)) AndAlso (Not Char.IsDigit(e.KeyChar)) Then
                e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(DirectCast(Me, IWin32Window), ex.Message, "Erro FaxtextBox_keyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormCli001_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' A single empty EventArgs instance is shared by every click handler invoked below, since
        ' none of them receives real click data.
        Dim oDevVen As New System.EventArgs
        Dim oFornecedor As FormFornecedor

        ' Most branches call VerificaComboAberta before running the button handler, so a combo
        ' left open is dealt with before the action starts.
        Select Case e.KeyCode

            Case Keys.F

                ' ModifierKeys is compared for equality with Keys.Alt, so only Alt alone
                ' qualifies. Ctrl+Alt+F or Shift+Alt+F do nothing.
                If Control.ModifierKeys = Keys.Alt Then
                    ' Alt+F is refused while F4Button is disabled, tying the supplier dialog to
                    ' the same state as the F4 action.
                    If Me.F4Button.Enabled = False Then
                        Exit Sub
                    Else

                        VerificaComboAberta()

                        oFornecedor = New FormFornecedor
                        ' The supplier form receives the trimmed customer code before it is shown,
                        ' so it can work on the current record.
                        oFornecedor._sCodCli = Me.CodigoTextBox.Text.Trim
                        ' A form shown with ShowDialog is not disposed when it closes, so Dispose
                        ' sits in Finally and runs even if the dialog throws.
                        Try
                            oFornecedor.ShowDialog(DirectCast(Me, IWin32Window))
                        Finally
                            oFornecedor.Dispose()
                        End Try

                    End If
                End If

            Case Keys.F9

                VerificaComboAberta()

                ' F9 is the only key that moves focus to its button before clicking.
                ' CnpjCpfTextBox_Validated skips its checks while F9Button has focus.
                F9Button.Focus()
                F9Button_Click(F9Button, oDevVen)

            Case Keys.F3

                VerificaComboAberta()
                F3Button_Click(F3Button, oDevVen)

            Case Keys.F4

                VerificaComboAberta()
                F4Button_Click(F4Button, oDevVen)

            Case Keys.F5

                VerificaComboAberta()
                F5Button_Click(F5Button, oDevVen)

            Case Keys.F6

                VerificaComboAberta()
                F6Button_Click(F6Button, oDevVen)

            Case Keys.F7

                VerificaComboAberta()
                F7Button_Click(F7Button, oDevVen)

            Case Keys.F8

                VerificaComboAberta()
                F8Button_Click(F8Button, oDevVen)

            Case Keys.F12

                VerificaComboAberta()
                F12Button_Click(F12Button, oDevVen)

            ' F10 is the one function key that calls its handler without VerificaComboAberta
            ' first.
            Case Keys.F10

                F10Button_Click(F10Button, oDevVen)

            Case Keys.F11

                VerificaComboAberta()
                F11Button_Click(F11Button, oDevVen)

            ' PageDown and PageUp share VerificaCliente and differ only in the second argument,
            ' False for PageDown and True for PageUp.
            Case Keys.PageDown
                VerificaComboAberta()
                VerificaCliente(False, False)

            Case Keys.PageUp
                VerificaComboAberta()
                VerificaCliente(False, True)


        End Select


    End Sub

    Private Sub FormCli001_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        ' Every key that reaches the form-level KeyPress is passed through Maiusculo before any
        ' further handling.
        Maiusculo(e)

    End Sub

    Private Sub FoneTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FoneTextBox.KeyPress

        ' Phone accepts digits and control keys only, and this handler has no Try block.
        If (Not Char.IsControl(e.KeyChar)) AndAlso (Not Char.IsDigit(e.KeyChar)) Then
            e.Handled = True
        End If

    End Sub

    Private Sub FormCli001_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Errors from closing the alert are swallowed by the empty Catch, so the CultureChange
        ' call in Finally still runs on every close.
        Try

            AuxLib.FechaShow(oMsg)

        Catch ex As Exception

        Finally
            ' oData.CultureChange is called with 'V' each time the form closes.
            oData.CultureChange("V"c)

        End Try


    End Sub


    ''' <summary>
    ''' The argument sets Enabled on Excluir, F5, F6 and F10 directly. F8 and F11 follow it only
    ''' when the customer type allows.
    ''' </summary>
    Public Sub habilitabotao(ByVal falso As Boolean)

        Me.ExcluirButton.Enabled = falso
        Me.F5Button.Enabled = falso
        Me.F6Button.Enabled = falso
        Me.F10Button.Enabled = falso

        ' For COD_TIPO_CLIENTE 1 or 2, F8 and F11 stay disabled even when True is passed. For
        ' example, True with type 3 enables all six buttons, while True with type 2 leaves F8 and
        ' F11 off.
        If drpesquisar("COD_TIPO_CLIENTE") = 1 OrElse drpesquisar("COD_TIPO_CLIENTE") = 2 Then
            Me.F8Button.Enabled = False
            Me.F11Button.Enabled = False
        Else
            Me.F8Button.Enabled = falso
            Me.F11Button.Enabled = falso
        End If

    End Sub

    ''' <summary>
    ''' Turns every editing control and the F5, F8, F9, F10, F11 and F12 buttons on, so it overrides
    ''' any earlier habilitabotao restriction on F8 and F11.
    ''' </summary>
    Public Sub HabilitaForm()

        Me.ClienteTextBox.Enabled = True
        Me.CidadeTextBox.Enabled = True
        Me.CnpjCpfTextBox.Enabled = True
        Me.DescontoMaskedTextBox.Enabled = True
        Me.FaturaMaskedTextBox.Enabled = True
        Me.DiasdeCarenciaTextBox.Enabled = True
        Me.PromocaoTextBox.Enabled = True
        Me.DiasdeCarenciaTextBox.Enabled = True
        Me.EncargosMaskedTextBox.Enabled = True
        Me.LimiteMaskedTextBox.Enabled = True
        Me.ResponsavelTextBox.Enabled = True
        Me.ComissaodevendaMaskedTextBox.Enabled = True
        Me.JurosdiaMaskedTextBox.Enabled = True
        Me.FoneTextBox.Enabled = True
        Me.CepTextBox.Enabled = True
        Me.EnderecoTextBox.Enabled = True
        Me.ComplementoTextBox.Enabled = True
        Me.BairroTextBox.Enabled = True
        Me.CelularTextBox.Enabled = True
        Me.FaxTextBox.Enabled = True
        Me.ContatoTextBox.Enabled = True
        Me.InscricaoTextBox.Enabled = True
        Me.DocumentoTextBox.Enabled = True
        Me.DiasBackupTextBox.Enabled = True
        Me.VencimentoMaskedTextBox.Enabled = True
        Me.DataMaskedTextBox.Enabled = True
        Me.DDDTextBox.Enabled = True
        Me.NumeroTextBox.Enabled = True
        Me.ComissaodeEntregaMaskedTextBox.Enabled = True
        Me.BloqueadoCheckBox.Enabled = True
        Me.DebitonoCupomCheckBox.Enabled = True
        Me.LimiteCreditoCheckBox.Enabled = True
        Me.TicketSimplificadoCheckBox.Enabled = True
        Me.ValorCorrigidoCheckBox.Enabled = True
        Me.OnLineTextBox.Enabled = True
        Me.F12Button.Enabled = True
        Me.F5Button.Enabled = True
        Me.F8Button.Enabled = True
        Me.F10Button.Enabled = True
        Me.F11Button.Enabled = True
        Me.F9Button.Enabled = True
        Me.MilhagemCheckBox.Enabled = True
        Me.TipoClienteComboBox.Enabled = True
        ' DropDownList style means the combo accepts only items from its list and no free text.
        TipoClienteComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        Me.SobreComboBox.Enabled = True
        SobreComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        Me.EstadoComboBox.Enabled = True
        EstadoComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        Me.SetorComboBox.Enabled = True
        SetorComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        Me.GrupoComboBox.Enabled = True
        GrupoComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        Me.TipoContatoComboBox.Enabled = True
        TipoContatoComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        Me.TipoDocumentoComboBox.Enabled = True
        TipoDocumentoComboBox.DropDownStyle = ComboBoxStyle.DropDownList

        ' In VB, comparing a string with Nothing treats it as empty, so an empty customer name
        ' sends focus to CodigoTextBox and any name sends it to ClienteTextBox.
        If ClienteTextBox.Text <> Nothing Then
            ClienteTextBox.Focus()
        Else
            CodigoTextBox.Focus()
        End If

        Me.TransportadorTextBox.Enabled = True

        Me.SuframaTextBox.Enabled = True

        ' These two combos are enabled only when they have items. For example, ComboBoxRisco with
        ' zero items ends disabled, hidden, and with LabelRisco hidden.
        Me.ComboBoxCondicao.Enabled = Me.ComboBoxCondicao.Items.Count > 0
        Me.ComboBoxRisco.Enabled = Me.ComboBoxRisco.Items.Count > 0
        Me.ComboBoxFlagindIEDest.Enabled = True

        ' Visibility is copied from Enabled, and each label then copies its combo, so all four
        ' follow the item counts above.
        Me.ComboBoxCondicao.Visible = ComboBoxCondicao.Enabled
        Me.ComboBoxRisco.Visible = ComboBoxRisco.Enabled
        Me.LabelCondicao.Visible = ComboBoxCondicao.Visible
        Me.LabelRisco.Visible = ComboBoxRisco.Visible

    End Sub

    Private Sub JurosdiaMaskedTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles JurosdiaMaskedTextBox.KeyPress
        Try

            ' Juros per day uses limits 5 and 2.
            oFuncao.Valor(e, JurosdiaMaskedTextBox.Text, 5, 2)

            JurosdiaMaskedTextBox.SelectionStart = JurosdiaMaskedTextBox.Text.Length

        Catch ex As Exception
            MessageBox.Show(DirectCast(Me, IWin32Window), ex.Message, "Erro JurosdiaMaskedTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub LimiteMaskedTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles LimiteMaskedTextBox.KeyPress
        Try


            ' Limite uses limits 9 and 2, the same pair as Comissão de Entrega.
            oFuncao.Valor(e, LimiteMaskedTextBox.Text, 9, 2)

            LimiteMaskedTextBox.SelectionStart = LimiteMaskedTextBox.Text.Length

        Catch ex As Exception
            MessageBox.Show(DirectCast(Me, IWin32Window), ex.Message, "Erro LimiteMaskedTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Responsaveltextbox_keyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ResponsavelTextBox.KeyPress
        Try
            ' Digits and control keys pass, other characters are dropped, and Enter is dropped
            ' separately below.
            If (Not Char.IsDigit(e.KeyChar)) AndAlso (Not Char.IsControl(e.KeyChar)) Then
                e.Handled = True
            End If
            If e.KeyChar = Convert.ToChar(13) Then
                e.Handled = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Vencimentomaskedtextbox_keyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles VencimentoMaskedTextBox.KeyPress

        Try
            ' Same letter-to-null rewrite as the date box, applied to the due-date field.
            If Char.IsLetter(e.KeyChar) Then

                e.KeyChar = Chr(0)
            End If

            Me.DDDTextBox.SelectionStart = DDDTextBox.Text.Length
        Catch ex As Exception
            MessageBox.Show(DirectCast(Me, IWin32Window), ex.Message, "Erro Vencimentomaskedtextbox_keyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ContatoTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContatoTextBox.Validated

        Try
            ' Only a non-blank contact with a blank contact type triggers the notice. It warns but
            ' neither clears the text nor returns focus.
            If Trim(Me.ContatoTextBox.Text) <> String.Empty Then
                If Trim(Me.TipoContatoComboBox.Text) = String.Empty Then
                    MessageBox.Show("É Necessário Selecionar Tipo de Contato Para Cadastrar Contato/Email !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ContatoTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub ComissaodeentregaMaskedTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComissaodeEntregaMaskedTextBox.Validated
        ' An emptied box is reset to "0,00" and the method stops, so Valor only runs on non-empty
        ' text.
        If Me.ComissaodeEntregaMaskedTextBox.Text = String.Empty Then
            ComissaodeEntregaMaskedTextBox.Text = "0,00"
            Exit Sub
        End If

        ' Valor is called with Nothing in place of the key event, using the same 9, 2 pair as the
        ' KeyPress handler.
        oFuncao.Valor(Nothing, ComissaodeEntregaMaskedTextBox.Text, 9, 2)

    End Sub

    Private Sub ComissaodevendaMaskedTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComissaodevendaMaskedTextBox.Validated
        If Me.ComissaodevendaMaskedTextBox.Text = String.Empty Then
            ComissaodevendaMaskedTextBox.Text = "0,00"
            Exit Sub
        End If

        ' An empty value is reset to "0,00" here as well, and otherwise the text is passed to
        ' Valor with 5, 2.
        oFuncao.Valor(Nothing, ComissaodevendaMaskedTextBox.Text, 5, 2)

    End Sub

    Private Sub CnpjCpfTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles CnpjCpfTextBox.Validated

        Dim dtsNovo As New DataSet

        Try

            ' The whole check is skipped while F9Button has focus, which the F9 key path sets
            ' before clicking.
            If Not Me.F9Button.Focused = True Then

                If Me.CnpjCpfTextBox.Text <> String.Empty Then

                    ' At 11 or more characters the number goes through ValidCGCPF. Shorter text
                    ' skips the checksum and goes straight to the same prompt.
                    If Me.CnpjCpfTextBox.Text.Length >= 11 Then

                        If objAUX.ValidCGCPF(Trim(Me.CnpjCpfTextBox.Text)) = False Then
                            ' No is the default button. Answering No queues Select through
                            ' BeginInvoke so focus returns to the box after the validation event
                            ' finishes, and the duplicate lookup is skipped.
                            If MessageBox.Show("Cnpj/Cpf Inválido,  Continua Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.No Then
                                BeginInvoke(New MethodInvoker(AddressOf Me.CnpjCpfTextBox.Select))
                                Exit Sub

                            End If

                        End If

                    Else

                        If Me.CnpjCpfTextBox.Text.Length < 11 Then

                            ' For example, "123" (3 characters) raises this prompt. Answering Yes
                            ' lets the lookup below run anyway.
                            If MessageBox.Show("Cnpj/Cpf Inválido, Continua Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.No Then
                                BeginInvoke(New MethodInvoker(AddressOf Me.CnpjCpfTextBox.Select))
                                Exit Sub
                            End If

                        End If

                    End If

                    ' The alert is stored in oMsg so the Finally block and FormClosed can both
                    ' close it. The Refresh calls paint it before the blocking query starts.
                    oMsg = New Auxiliares.FrmShowAlert
                    oMsg.lblMSG.Text = "Verificando Cnpj..."
                    DirectCast(oMsg, System.Windows.Forms.Form).Show(DirectCast(Me, IWin32Window))
                    oMsg.lblMSG.Refresh()
                    DirectCast(oMsg, System.Windows.Forms.Control).Refresh()

                    ' Both SELECTs are appended to one command text. Quotes are doubled so the
                    ' typed values stay inside their SQL literals.
                    oComando.CommandText = _
                      " SELECT " & _
                             " NOME_FANTASIA, " & _
                             " COD_CLIENTE " & _
                        " FROM TB_CLIENTE " & _
                      " WHERE " & _
                             " CNPJ_CPF = '" & Trim(CnpjCpfTextBox.Text).Replace("'", "''") & "' AND " & _
                             " COD_CLIENTE <> '" & CodigoTextBox.Text.Replace("'", "''") & "'"


                    ' The second query looks for the same number among TB_CONSUMIDOR_PRINC CPFs of
                    ' other customers. It joins in the customer name and the matching
                    ' TB_CONSUMIDOR_SEC name.
                    oComando.CommandText &= " SELECT  TB_CLIENTE.NOME_FANTASIA , TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR,  TB_CONSUMIDOR_PRINC.CPF " & _
                                                " FROM TB_CONSUMIDOR_PRINC " & _
                                                " LEFT OUTER JOIN TB_CLIENTE ON " & _
                                                " TB_CLIENTE.COD_CLIENTE = TB_CONSUMIDOR_PRINC.COD_CLIENTE " & _
                                                " LEFT OUTER JOIN TB_CONSUMIDOR_SEC ON " & _
                                                " TB_CONSUMIDOR_SEC.COD_CLIENTE = TB_CONSUMIDOR_PRINC.COD_CLIENTE AND " & _
                                                " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR = TB_CONSUMIDOR_PRINC.COD_CONSUMIDOR AND " & _
                                                " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR_RELAC = TB_CONSUMIDOR_SEC.COD_CONSUMIDOR " & _
                                               " WHERE  TB_CONSUMIDOR_PRINC.CPF = '" & Trim(CnpjCpfTextBox.Text).Replace("'", "''") & "' AND " & vbCrLf & _
                                               " TB_CONSUMIDOR_PRINC.COD_CLIENTE <> '" & CodigoTextBox.Text.Replace("'", "''") & "' " & vbCrLf


                    If Me._oADO.GenericReadSql(dtsNovo, oComando, "Cliente", Nothing, True) Then

                        For itb As Integer = 0 To dtsNovo.Tables.Count - 1

                            If dtsNovo.Tables(itb).Rows.Count > 0 Then
                                ' NOME_CONSUMIDOR is the second column of the second query, so
                                ' IndexOf returns 1 for that table and -1 for the first. This
                                ' picks which message to show.
                                If dtsNovo.Tables(itb).Columns.IndexOf("NOME_CONSUMIDOR") > 0 Then
                                    ' Only the first row of each table is reported, so several
                                    ' matches in one table produce a single message.
                                    MessageBox.Show("Cnpj Já Utilizado Para o Cliente " & _
                                                    dtsNovo.Tables(itb).Rows(0).Item("nome_fantasia").ToString & " Dependente " & _
                                                    dtsNovo.Tables(itb).Rows(0).Item("nome_consumidor") & ".", _
                                                    "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                Else
                                    MessageBox.Show("Cnpj Já Utilizado Para o Cliente " & _
                                                    dtsNovo.Tables(itb).Rows(0).Item("nome_fantasia").ToString & ".", _
                                                    "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                End If

                            End If

                        Next

                        Me.CnpjCpfTextBox.Text = String.Empty

                    End If

                End If

            End If

        Catch ex As Exception
            MessageBox.Show(DirectCast(Me, IWin32Window), ex.Message, "Erro CnpjCpfTextBox_LostFocus", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Finally also runs on the early Exit Sub paths above, where no alert was created
            ' during this call.
            AuxLib.FechaShow(oMsg)
        End Try

    End Sub

    Private Sub DataMaskedTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataMaskedTextBox.Validated

        Try

            ' Removing the slashes and trimming detects an untouched mask. For example, "  /  /
            ' " becomes empty and is not tested.
            If DataMaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then

                ' An invalid date shows a notice and queues reselection of the box through
                ' BeginInvoke, but the text is left as typed.
                If Not objAUX.TestData(Me.DataMaskedTextBox.Text) Then

                    MessageBox.Show("Data Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    BeginInvoke(New MethodInvoker(AddressOf Me.DataMaskedTextBox.Select))
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(DirectCast(Me, IWin32Window), ex.Message, "Erro DataMaskedTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    Private Sub Descontomaskedtextbox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles DescontoMaskedTextBox.Validated

        Try

            ' LimitadorLabel "N" disables SobreComboBox. Any other value enables it and moves
            ' focus to it before Desconto runs.
            If Me.LimitadorLabel.Text = "N" Then
                Me.SobreComboBox.Enabled = False
            Else
                Me.SobreComboBox.Enabled = True
                Me.SobreComboBox.Focus()
            End If

            Desconto()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro DescontoMaskedTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    Private Sub EncargosMaskedTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles EncargosMaskedTextBox.Validated
        ' Same empty-to-"0,00" default as the commission boxes. Non-empty text is passed to Valor
        ' with 5, 2.
        If Me.EncargosMaskedTextBox.Text = String.Empty Then
            EncargosMaskedTextBox.Text = "0,00"
            Exit Sub
        End If

        oFuncao.Valor(Nothing, EncargosMaskedTextBox.Text, 5, 2)
    End Sub


End Class
