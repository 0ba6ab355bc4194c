' Event handlers for the fiscal operation form. Enter moves focus through the fields in a fixed
' chain, function keys call the button click handlers, and entry fields are highlighted while
' focused. Combo selections look up PIS, COFINS and MVA percentages in the database and show them
' in labels. The lookups share the form's _oComando command and _oAdo reader. The Entrada/Saida
' radio buttons pick the E/S flag used by those lookups and by the PIS/COFINS add dialog.
' VerificaComboAberta runs before each function-key action so that an open dropdown is closed
' first.
Imports System.ComponentModel
Imports Conexao
Imports Auxiliares
Imports Almevik

Partial Public Class FormFiscal001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Moves focus to the next field when Enter is pressed. Each control's case picks the next
    ''' control, so the route is Descricao, then Cnpj/Cpf, then Fora/Dentro, then Entrada/Saida,
    ''' then Pis, Cofins, Tributacao, Situacao, Desonerado, Origem, Ipi, CFOP and Mva. After Mva,
    ''' focus goes to Principal or Tipo if enabled, otherwise back to Descricao. Other keys are
    ''' ignored.
    ''' </summary>
    Private Sub Enter_KeyDown(sender As Object, e As KeyEventArgs) Handles OrigemcomboBox.KeyDown, _
                                                                           OperacaocomboBox.KeyDown, _
                                                                           TributacaotextBox.KeyDown, _
                                                                           SituacaocomboBox.KeyDown, _
                                                                           SituacaoTextBox.KeyDown, _
                                                                           DentroradioButton.KeyDown, _
                                                                           SaidaradioButton.KeyDown, _
                                                                           CpfradioButton.KeyDown, _
                                                                           CnpjradioButton.KeyDown, _
                                                                           TributacaocomboBox.KeyDown, _
                                                                           PiscomboBox.KeyDown, _
                                                                           PrincipalcheckBox.KeyDown, _
                                                                           CofinscomboBox.KeyDown, _
                                                                           MvacomboBox.KeyDown, _
                                                                           DescricaotextBox.KeyDown, _
                                                                           CFOPcomboBox.KeyDown, _
                                                                           EntradaradioButton.KeyDown, _
                                                                           DesoneradoTextBox.KeyDown, _
                                                                           ForaradioButton.KeyDown, _
                                                                           IpitextBox.KeyDown, _
                                                                           TipoComboBox.KeyDown, _
                                                                           DesoneradoComboBox.KeyDown
        Dim sControle As String = String.Empty
        Try
            If e.KeyValue = Keys.Enter Then
                ' The match uses the sender's Name string through late binding. A renamed control
                ' no longer matches any case, and Enter then does nothing for it.
                Select Case sender.name
                    Case "CFOPcomboBox"
                        MvacomboBox.Select()
                    Case "CnpjradioButton"
                        ' Of each radio pair, focus goes to the button that is already checked, so
                        ' the current choice keeps focus rather than the other option.
                        If ForaradioButton.Checked Then
                            ForaradioButton.Select()
                        Else
                            DentroradioButton.Select()
                        End If
                    Case "CofinscomboBox"
                        ' The "Adicionar" entry opens FormPisCOFIS modally in COFINS mode ("C"),
                        ' with the flag S when Saida is checked and E otherwise. After the dialog
                        ' closes, the list is reloaded and focus stays on the combo so the new
                        ' code can be chosen.
                        If CofinscomboBox.Text = "Adicionar" Then
                            _frmPisCofins = New FormPisCOFIS
                            _frmPisCofins._bF4 = True
                            _frmPisCofins._sTipo = "C"
                            If SaidaradioButton.Checked Then
                                _frmPisCofins._sFlag = "S"
                            Else
                                _frmPisCofins._sFlag = "E"
                            End If
                            _frmPisCofins.ShowDialog()
                            Call CarregaCofins()
                            CofinscomboBox.Select()
                        Else
                            TributacaocomboBox.Select()
                        End If
                    Case "CpfradioButton"
                        If ForaradioButton.Checked Then
                            ForaradioButton.Select()
                        Else
                            DentroradioButton.Select()
                        End If
                    Case "DentroradioButton"
                        If EntradaradioButton.Checked Then
                            EntradaradioButton.Select()
                        Else
                            SaidaradioButton.Select()
                        End If
                    Case "DescricaotextBox"
                        ' TiraSel runs on the description box before focus leaves it.
                        Call TiraSel(DescricaotextBox)
                        If CnpjradioButton.Checked Then
                            CnpjradioButton.Select()
                        Else
                            CpfradioButton.Select()
                        End If
                    Case "DesoneradoComboBox"
                        DesoneradoTextBox.Select()
                    Case "DesoneradoTextBox"
                        OrigemcomboBox.Select()
                    Case "EntradaradioButton"
                        PiscomboBox.Select()
                    Case "ForaradioButton"
                        If EntradaradioButton.Checked Then
                            EntradaradioButton.Select()
                        Else
                            SaidaradioButton.Select()
                        End If
                    Case "IpitextBox"
                        CFOPcomboBox.Select()
                    Case "MvacomboBox"
                        ' Mva goes to the first enabled of Principal and Tipo. If both are
                        ' disabled it falls back to the description.
                        If PrincipalcheckBox.Enabled Then
                            PrincipalcheckBox.Select()
                        ElseIf TipoComboBox.Enabled Then
                            TipoComboBox.Select()
                        Else
                            DescricaotextBox.Select()
                        End If
                    Case "OperacaocomboBox"
                        ' Closes any open dropdown first; for this combo that also runs the
                        ' committed-selection handler. VerificaOperacao runs only while Tipo is
                        ' still disabled, and Tipo is tested again afterwards because the earlier
                        ' calls may enable it. If it stays disabled, focus does not move.
                        Call VerificaComboAberta()
                        If Not TipoComboBox.Enabled Then
                            Call VerificaOperacao()
                        End If
                        If TipoComboBox.Enabled Then
                            TipoComboBox.Select()
                            TipoComboBox.SelectAll()
                        End If
                    Case "OrigemcomboBox"
                        IpitextBox.Select()
                    Case "PiscomboBox"
                        ' Same flow as the COFINS case, but in PIS mode ("P"), reloading the PIS
                        ' list afterwards.
                        If PiscomboBox.Text = "Adicionar" Then
                            _frmPisCofins = New FormPisCOFIS
                            _frmPisCofins._bF4 = True
                            _frmPisCofins._sTipo = "P"
                            If SaidaradioButton.Checked Then
                                _frmPisCofins._sFlag = "S"
                            Else
                                _frmPisCofins._sFlag = "E"
                            End If
                            _frmPisCofins.ShowDialog()
                            Call CarregaPis()
                            PiscomboBox.Select()
                        Else
                            CofinscomboBox.Select()
                        End If
                    Case "PrincipalcheckBox"
                        ' Enter on the Principal checkbox acts like F12, passing the checkbox as
                        ' the sender.
                        Call F12button_Click(sender, New System.EventArgs())
                    Case "SaidaradioButton"
                        PiscomboBox.Select()
                    Case "SituacaocomboBox"
                        SituacaoTextBox.Select()
                    Case "SituacaoTextBox"
                        DesoneradoComboBox.Select()
                    Case "TipoComboBox"
                        ' The chosen operation type text is kept in sControle before focus moves
                        ' to the description.
                        sControle = TipoComboBox.Text
                        DescricaotextBox.Select()
                    Case "TributacaocomboBox"
                        TributacaotextBox.Select()
                    Case "TributacaotextBox"
                        SituacaocomboBox.Select()
                        SituacaocomboBox.SelectAll()
                End Select
            End If
        Catch ex As Exception
            ' The caption carries the sender's name, so the error shows which control's Enter step
            ' failed.
            MessageBox.Show(Me, ex.Message, "Enter_KeyDown - " & sender.name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Form-level shortcuts, matched on raw key codes. Ctrl+D and Ctrl+R need Control to be the
    ''' only modifier held, so Ctrl+Shift+D does nothing, and both run only for admins. Every action
    ''' first closes an open dropdown. Exceptions here are discarded without a message.
    ''' </summary>
    Private Sub FormFiscal001_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyCode
                Case 68 'D   - Deletar Operação no Keydown
                    If Control.ModifierKeys = Keys.Control Then
                        If _bAdmin Then
                            Call VerificaComboAberta()
                            ProPublicas.DeletaOperacao(Me, GenericCommand.GenericConnection, String.Empty)
                        End If
                    End If
                Case 115 'F4  - Incluir Nova Empresa
                    Call VerificaComboAberta()
                    Call F4button_Click(sender, New System.EventArgs())
                Case 117 'F6 - Cadastro Condição de Pagamento
                    Call VerificaComboAberta()
                    Call F6Button_Click(sender, New System.EventArgs())
                Case 120 'F9  - Posta Informacoes no Banco
                    Call VerificaComboAberta()
                    Call F9button_Click(sender, New System.EventArgs())
                Case 123 'F12  - Posta Principal
                    Call VerificaComboAberta()
                    Call F12button_Click(sender, New System.EventArgs())
                Case 82  'R
                    If Control.ModifierKeys = Keys.Control Then
                        If _bAdmin Then
                            Call VerificaComboAberta()
                            ReplicarOPeracao()
                        End If
                    End If
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Keystrokes in these value fields are passed to FormatVal.Valor with the same 2 that is used
    ''' when the value is reformatted on Validated. Errors are ignored.
    ''' </summary>
    Private Sub TributacaotextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles SituacaoTextBox.KeyPress, TributacaotextBox.KeyPress, DesoneradoTextBox.KeyPress
        Try
            Call FormatVal.Valor(e, sender, False, 2)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same filtering for the IPI field, but the textbox is named directly instead of taken from
    ''' sender.
    ''' </summary>
    Private Sub IpitextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles IpitextBox.KeyPress
        Try
            Call FormatVal.Valor(e, IpitextBox, False, 2)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Turns every typed character into upper case by rewriting e.KeyChar, so the uppercase
    ''' character is what the receiving control gets.
    ''' </summary>
    Private Sub FormOperacao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        e.KeyChar = Char.ToUpper(e.KeyChar)
    End Sub
    ''' <summary>
    ''' Closes whichever combo is active and dropped down. Closing the Operacao dropdown in code
    ''' does not raise SelectionChangeCommitted, so that handler is called directly with Nothing
    ''' arguments, which it does not read. This keeps a half-made operation choice from being
    ''' skipped before F4/F6/F9/F12 or the Ctrl shortcuts act.
    ''' </summary>
    Private Sub VerificaComboAberta()
        If TypeOf Me.ActiveControl Is ComboBox Then
            If Me.ActiveControl Is OperacaocomboBox Then
                If OperacaocomboBox.DroppedDown Then
                    OperacaocomboBox.DroppedDown = False
                    OperacaocomboBox_SelectionChangeCommitted(Nothing, Nothing)
                End If
            Else
                If DirectCast(Me.ActiveControl, ComboBox).DroppedDown Then
                    DirectCast(Me.ActiveControl, ComboBox).DroppedDown = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Marks the focused entry field in CornflowerBlue. Campos_Validating sets it back to white
    ''' when focus leaves.
    ''' </summary>
    Private Sub Campos_GotFocus(sender As Object, e As EventArgs) Handles ClassificacaotextBox.GotFocus, _
                                                                    DescricaotextBox.GotFocus, _
                                                                    TributacaotextBox.GotFocus, _
                                                                    DesoneradoTextBox.GotFocus, _
                                                                    SituacaoTextBox.GotFocus, _
                                                                    IpitextBox.GotFocus
        Try
            ' BackColor is set through late binding on sender, so any control wired here must have
            ' that property.
            sender.BackColor = System.Drawing.Color.CornflowerBlue
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_GotFocus", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The EventArgs parameter lets this handler take the CancelEventArgs of Validating. It never
    ''' cancels, so focus is not held.
    ''' </summary>
    Private Sub Campos_Validating(sender As Object, e As EventArgs) Handles ClassificacaotextBox.Validating,
                                                                     DescricaotextBox.Validating,
                                                                     TributacaotextBox.Validating,
                                                                     DesoneradoTextBox.Validating,
                                                                     SituacaoTextBox.Validating,
                                                                     IpitextBox.Validating
        Try
            sender.BackColor = System.Drawing.Color.White
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_Validating", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' When the classification box loses focus, it repeats its Enter-key handling by sending a
    ''' synthetic Enter to ClassificacaotextBox_KeyDown. This is skipped when focus is moving to
    ''' F9button.
    ''' </summary>
    Private Sub ClassificacaotextBox_Validated(sender As Object, e As EventArgs) Handles ClassificacaotextBox.Validated
        Try
            If Not F9button.Focused Then
                ClassificacaotextBox_KeyDown(sender, New KeyEventArgs(Keys.Enter))
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CofinscomboBox_SelectedIndexChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the COFINS percentage for the chosen code. The lookup is skipped for an empty text or
    ''' the "Adicionar" entry, and the label then keeps its old value.
    ''' </summary>
    Private Sub CofinscomboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CofinscomboBox.SelectedIndexChanged
        Dim txtTexto As New TextBox
        Dim tbTabela As New DataTable
        Dim sFlagCofins As String = String.Empty

        Try
            ' The E/S flag comes from Entrada, so a COFINS code can have a different rate for
            ' entry and exit.
            If CofinscomboBox.Text <> String.Empty AndAlso CofinscomboBox.Text <> "Adicionar" Then

                If EntradaradioButton.Checked Then
                    sFlagCofins = "E"
                Else
                    sFlagCofins = "S"
                End If

                _oComando.CommandText = Almevik.StringConexao.SelecionaCofins()
                ' Parameters are cleared because _oComando is shared with the other lookups and
                ' may still hold their parameters.
                _oComando.Parameters.Clear()
                _oComando.Parameters.AddWithValue("@CODCOFINS", CofinscomboBox.Text)
                _oComando.Parameters.AddWithValue("@FLAGCOFINS", sFlagCofins)

                ' Only the first returned row is used. PER_COFINS is formatted through a throwaway
                ' TextBox because FormatVal.Valor works on a control here, with 4 to match the
                ' "0,0000" fallback. That fallback is shown when the read fails or returns no
                ' rows.
                If _oAdo.GenericReadSql(tbTabela, _oComando, "Cofins", Nothing, True) AndAlso tbTabela.Rows.Count > 0 Then
                    txtTexto.Text = Convert.ToString(tbTabela.Rows(0).Item("PER_COFINS"))
                    Call FormatVal.Valor(Nothing, txtTexto, True, 4)
                    Cofinslabel.Text = txtTexto.Text
                Else
                    Cofinslabel.Text = "0,0000"
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CofinscomboBox_SelectedIndexChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Sub EntradaradioButton_CheckedChanged(sender As Object, e As EventArgs) Handles EntradaradioButton.CheckedChanged, SaidaradioButton.CheckedChanged

    End Sub

    ''' <summary>
    ''' Clicking Entrada or Saida reloads both the COFINS and the PIS lists, since both depend on
    ''' the direction. A non-modal wait notice is shown while the lists reload.
    ''' </summary>
    Private Sub EntradaradioButton_Click(sender As Object, e As EventArgs) Handles EntradaradioButton.Click, SaidaradioButton.Click
        _oMsg = New FrmShowAlert
        Try
            _oMsg.lblMSG.Text = "Aguarde, Atualizando Dados !"
            _oMsg.Show(Me)
            ' Both Refresh calls paint the notice right away, because the reloads that follow
            ' block the UI thread.
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            Call CarregaCofins()
            Call CarregaPis()
        Catch ex As Exception
        Finally
            ' The notice is closed in Finally, so it goes away even when a reload throws. The
            ' error itself is discarded.
            Auxiliar.FechaShowAndNull(_oMsg)
        End Try
    End Sub


    ''' <summary>
    ''' Reformats the IPI value once focus has left the field, using the formatting overload (True,
    ''' 2).
    ''' </summary>
    Private Sub IpitextBox_Validated(sender As Object, e As EventArgs) Handles IpitextBox.Validated
        Try
            Call FormatVal.Valor(Nothing, IpitextBox, True, 2)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Campos_Validating(sender As Object, e As CancelEventArgs)

    End Sub

    ''' <summary>
    ''' Shows the state and interstate MVA percentages for the chosen entry. The MVA code is the
    ''' "-"-delimited piece at index 1 of the combo text, combined with the current store code
    ''' ProPublicas.sCodLoja.
    ''' </summary>
    Private Sub MvacomboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles MvacomboBox.SelectedIndexChanged
        Dim sPerMva As String = String.Empty
        Dim tbContatos As New DataTable

        Try
            If Me.MvacomboBox.Text <> String.Empty Then
                _oComando.CommandText = Almevik.StringConexao.Mva(ProPublicas.sCodLoja, Publicas.objSTR.RetString(MvacomboBox.Text, "-", 1))
                ' When no row comes back, both labels keep their previous values.
                If _oAdo.GenericReadSql(tbContatos, _oComando, "MVA", Nothing, True) AndAlso tbContatos.Rows.Count > 0 Then
                    MvaEstlabel.Text = Convert.ToString(tbContatos.Rows(0).Item("PER_ESTADUAL"))
                    sPerMva = MvaEstlabel.Text
                    ' Each percentage is copied into a string, formatted with FormatVal.Valor(…,
                    ' 5, 2), and written back to its label.
                    Call FormatVal.Valor(Nothing, sPerMva, 5, 2)
                    MvaEstlabel.Text = sPerMva
                    MvaIntlabel.Text = Convert.ToString(tbContatos.Rows(0).Item("PER_INTER_ESTADUAL"))
                    sPerMva = MvaIntlabel.Text
                    Call FormatVal.Valor(Nothing, sPerMva, 5, 2)
                    MvaIntlabel.Text = sPerMva
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MvacomboBox_SelectedIndexChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Validates the operation only on a real selection change. It is suppressed while _bSelOper is
    ''' set or when focus is on F4button or F9button. VerificaComboAberta also calls this method
    ''' directly.
    ''' </summary>
    Private Sub OperacaocomboBox_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles OperacaocomboBox.SelectionChangeCommitted
        Try
            If Not _bSelOper AndAlso Not F4button.Focused AndAlso Not F9button.Focused Then
                Call ValidaOperacao(True)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro OperacaocomboBox_SelectedIndexChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#Region "Cofins e Pis"
    Private Sub PiscomboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PiscomboBox.SelectedIndexChanged
        Dim txtTexto As New TextBox
        Dim tbTabela As New DataTable
        Dim sFlagPis As String = String.Empty

        Try
            If PiscomboBox.Text <> String.Empty AndAlso PiscomboBox.Text <> "Adicionar" Then

                If EntradaradioButton.Checked Then
                    sFlagPis = "E"
                Else
                    sFlagPis = "S"
                End If

                _oComando.CommandText = Almevik.StringConexao.SelecionaPis()
                _oComando.Parameters.Clear()
                _oComando.Parameters.AddWithValue("@CODPIS", PiscomboBox.Text)
                _oComando.Parameters.AddWithValue("@FLAGPIS", sFlagPis)

                If _oAdo.GenericReadSql(tbTabela, _oComando, "Pis", Nothing, True) AndAlso tbTabela.Rows.Count > 0 Then
                    txtTexto.Text = Convert.ToString(tbTabela.Rows(0).Item("PER_PIS"))
                    Call FormatVal.Valor(Nothing, txtTexto, True, 4)
                    Pislabel.Text = txtTexto.Text
                Else
                    Pislabel.Text = "0,0000"
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PiscomboBox_SelectedIndexChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' The Principal flag is allowed only when the TIPO_OPERACAO code for the type text is "V", and
    ''' it is shown in red while set. For any other type the user is warned and the box is
    ''' unchecked. That unchecking raises this event again, which runs the Else branch and turns the
    ''' text back to black.
    ''' </summary>
    Private Sub PrincipalcheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles PrincipalcheckBox.CheckedChanged
        Try
            If PrincipalcheckBox.Checked Then
                If ProPublicas.GetCodTab(Me.TipoComboBox.Text, "TIPO_OPERACAO", DBNull.Value, Nothing) = "V" Then
                    PrincipalcheckBox.ForeColor = Color.Red
                Else
                    MessageBox.Show(Me, "Cadastro Principal é Somente Válido Para a Operação 'Venda' !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    PrincipalcheckBox.Checked = False
                End If
            Else
                PrincipalcheckBox.ForeColor = Color.Black
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PrincipalcheckBox_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' After Tributacao, Situacao or Desonerado loses focus, its value is reformatted with the same
    ''' (True, 2) call used for IPI. Errors are ignored.
    ''' </summary>
    Private Sub TributacaotextBox_Validated(sender As Object, e As EventArgs) Handles TributacaotextBox.Validated, SituacaoTextBox.Validated, DesoneradoTextBox.Validated
        Try
            Call FormatVal.Valor(Nothing, sender, True, 2)
        Catch ex As Exception
        End Try
    End Sub
End Class
