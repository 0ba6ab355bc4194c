' Function-key buttons of a customer identification form, plus a few helpers for colours,
' anchoring and resetting the screen. F3, F5, F6 and F7 each open a child form modally and dispose
' it afterwards, with F7 passing the customer and dependent codes taken from the shared `publica`
' state. F12 copies the edited fields back into the shared customer `DataRow` and exits, or starts
' a lookup when only a code has been typed. F8 asks for confirmation and then resets the screen
' through `cancelaOperacao`. F9 raises `_bSair`, clears the shared rows only for some `_sChamada`
' values, and exits.
Imports System.Data.SqlClient
Imports Conexao.ConexaoBD
Imports Auxiliares.Publicas
Imports TorneRia

Partial Public Class FormCli010
    Inherits Form

#Region "Declarações"

#End Region

#Region "Propriedades"
    ''' <summary>
    ''' Adding the Win32 class style `CS_NOCLOSE` to the window class disables the Close command in
    ''' the window menu and the title bar. Leaving the form therefore goes through the function-key
    ''' handlers, which run `Sair()`.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Const CS_NOCLOSE As Integer = &H200
            Dim cp As CreateParams = MyBase.CreateParams
            cp.ClassStyle = cp.ClassStyle Or CS_NOCLOSE
            Return cp
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Opens `FormDch001` modally for the current user.
    ''' </summary>
    Private Sub f3Button_Click(sender As Object, e As EventArgs) Handles f3Button.Click
        Dim oForm As New FormDch001
        Try
            ' The button is disabled while the dialog is open, so a second click or key press
            ' cannot open another instance; it is enabled again once `ShowDialog` returns.
            If f3Button.Enabled = True Then
                f3Button.Enabled = False
                oForm.sUser = Almevik.ProPublicas.sUser
                oForm.ShowDialog(Me)
            End If
            f3Button.Enabled = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro f3Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Forms shown with `ShowDialog` are not disposed when they close, so the `Finally`
            ' block disposes the form on every path, including when the dialog was never shown.
            oForm.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other buttons, this one has no enable/disable guard around the dialog.
    ''' </summary>
    Private Sub f5Button_Click(sender As Object, e As EventArgs) Handles f5Button.Click
        Dim oForm As New FormAcomp002
        Try
            oForm.ShowDialog(Me)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro f5Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            oForm.Dispose()
        End Try
    End Sub

    Private Sub F6Button_Click(sender As Object, e As EventArgs) Handles F6Button.Click
        Dim oForm As New FormObs
        Try
            If F6Button.Enabled = True Then
                F6Button.Enabled = False
                ' The observation box is cleared before showing, so each opening starts with empty
                ' text.
                oForm.textObs.Text = String.Empty
                oForm.ShowDialog(Me)
            End If
            F6Button.Enabled = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro f6Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            oForm.Dispose()
        End Try
    End Sub

    Private Sub F7Button_Click(sender As Object, e As EventArgs) Handles f7Button.Click
        Dim oForm As New produtosForm
        Try
            If f7Button.Enabled = True Then
                f7Button.Enabled = False
                ' The dependent code prefers the `oDepDepDataRow` row over `oDepDataRow`. When
                ' both are Nothing, `_sCodDependente` keeps whatever value the form already holds.
                oForm._sCodCliente = publica.sCodCliente
                If publica.oDepDepDataRow IsNot Nothing Then
                    oForm._sCodDependente = CStr(publica.oDepDepDataRow("COD_CONSUMIDOR"))
                ElseIf publica.oDepDataRow IsNot Nothing Then
                    oForm._sCodDependente = CStr(publica.oDepDataRow("COD_CONSUMIDOR"))
                End If
                oForm.ShowDialog(Me)

            End If
            f7Button.Enabled = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro f7Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            oForm.Dispose()
        End Try
    End Sub

    ''chamado ao selecionar o F9=Sair
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles f9Button.Click
        Try
            If f9Button.Enabled Then
                f9Button.Enabled = False
                ' The three shared rows are cleared only when `_sChamada` is empty or "I". For any
                ' other value, the rows stay loaded after the form exits.
                If String.IsNullOrEmpty(_sChamada) OrElse _sChamada = "I" Then
                    publica.oCliDataRow = Nothing
                    publica.oDepDataRow = Nothing
                    publica.oDepDepDataRow = Nothing
                End If
                ' The flag is set before `Sair()` runs, so it is already true during the exit.
                _bSair = True

                Sair()
                f9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro f9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F8Button_Click(sender As Object, e As EventArgs) Handles f8Button.Click
        Try
            If f8Button.Enabled Then
                ' The button is disabled and enabled again at once, so it stays enabled during the
                ' prompt. If the user confirms, `cancelaOperacao` disables it together with the
                ' other function buttons.
                f8Button.Enabled = False

                f8Button.Enabled = True
                cancelaOperacao(True)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro f8Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles f12Button.Click
        Try
            If f12Button.Enabled Then
                f12Button.Enabled = False

                ' There are three cases. If a code is typed and a customer row is loaded, any
                ' edits are saved into the row and the form exits. If a code is typed but no row
                ' is loaded, a lookup is started. If no row is loaded, the form simply exits. When
                ' the box is empty but a row is loaded, nothing happens besides re-enabling the
                ' button.
                If Not clienteTextBox.Text.Trim = String.Empty AndAlso Not publica.oCliDataRow Is Nothing Then
                    ' Changes are copied only when `NeedUpdate()` reports them, and only after
                    ' `UpdateRow()` has run. `Sair()` below is reached either way.
                    If NeedUpdate() Then
                        UpdateRow()
                        Dim o As DataRow = publica.oCliDataRow
                        ' Mask characters are stripped before comparing with the stored value; for
                        ' example, "123.456.789-09" becomes "12345678909".
                        Dim sCPF As String = nr_cfcpfTextBox.Text.Replace(".", "").Replace("-", "").Replace("/", "")
                        ' The same stripping applies to the postal code, so "12.345-678" becomes
                        ' "12345678".
                        Dim sCep As String = nr_cepTextBox.Text.Replace("-", "").Replace(".", "")
                        ' A blank combo text gives "". Otherwise the result of `objSTR.RetString`
                        ' over the text with " - " and 1 is used, trimmed.
                        Dim ind_iedest = If(ComboBoxFlagindIEDest.Text.Trim = "", "", objSTR.RetString(ComboBoxFlagindIEDest.Text, " - ", 1).Trim)
                        'Verificando alterações
                        If Not Trim(sCPF) = Trim(o("CNPJ_CPF").ToString) Then o("CNPJ_CPF") = Trim(sCPF)
                        ' Each column is written only when the trimmed field text differs from the
                        ' trimmed stored value. Because `DBNull.ToString` yields "", an empty box
                        ' next to a null column leaves the column untouched.
                        If Not Trim(nr_foneTextBox.Text) = Trim(o("NRO_FONE").ToString) Then o("NRO_FONE") = Trim(nr_foneTextBox.Text)
                        If Not Trim(nr_DDDTextBox.Text) = Trim(o("NRO_DDD").ToString) Then o("NRO_DDD") = Trim(nr_DDDTextBox.Text)
                        If Not Trim(nr_celTextBox.Text) = Trim(o("NRO_CELULAR").ToString) Then o("NRO_CELULAR") = Trim(nr_celTextBox.Text)
                        If Not Trim(nr_faxTextBox.Text) = Trim(o("NRO_FAX").ToString) Then o("NRO_FAX") = Trim(nr_faxTextBox.Text)
                        If Not Trim(sCep) = Trim(o("NRO_CEP").ToString) Then o("NRO_CEP") = Trim(sCep)
                        If Not Trim(ds_endTextBox.Text) = Trim(o("NOME_LOGRADOURO").ToString) Then o("NOME_LOGRADOURO") = Trim(ds_endTextBox.Text)
                        If Not Trim(nro_imovelTextBox.Text) = Trim(o("NRO_IMOVEL").ToString) Then o("NRO_IMOVEL") = Trim(nro_imovelTextBox.Text)
                        If Not Trim(ds_complTextBox.Text) = Trim(o("COMPLEMENTO").ToString) Then o("COMPLEMENTO") = Trim(ds_complTextBox.Text)
                        If Not Trim(ds_bairTextBox.Text) = Trim(o("BAIRRO").ToString) Then o("BAIRRO") = Trim(ds_bairTextBox.Text)
                        If Not Trim(ds_municTextBox.Text) = Trim(o("MUNICIPIO").ToString) Then o("MUNICIPIO") = Trim(ds_municTextBox.Text)
                        ' The combo columns compare against what `oPub.GetValuecbo` returns for
                        ' the selected item, with "" passed as the second argument.
                        If Not Trim(CStr(oPub.GetValuecbo(CStr(ufComboBox.SelectedItem), ""))) = Trim(o("DSC_UF").ToString) Then o("DSC_UF") = Trim(CStr(oPub.GetValuecbo(CStr(ufComboBox.SelectedItem), "")))
                        If Not Trim(CStr(oPub.GetValuecbo(CStr(grupoComboBox.SelectedItem), ""))) = Trim(o("DSC_GRUPO").ToString) Then o("DSC_GRUPO") = Trim(CStr(oPub.GetValuecbo(CStr(grupoComboBox.SelectedItem), "")))
                        If Not Trim(nr_doc2TextBox.Text) = Trim(o("INSC_ESTADUAL").ToString) Then o("INSC_ESTADUAL") = Trim(nr_doc2TextBox.Text)
                        If Not Trim(nr_docTextBox.Text) = Trim(o("NRO_DOCUMENTO").ToString) Then o("NRO_DOCUMENTO") = Trim(nr_docTextBox.Text)
                        If Not Trim(contatoTextBox.Text) = Trim(o("NOME_CONTATO").ToString) Then o("NOME_CONTATO") = Trim(contatoTextBox.Text)
                        If Not Trim(CStr(oPub.GetValuecbo(CStr(tpDocComboBox.SelectedItem), ""))) = Trim(o("DSC_TIPO_DOCUMENTO").ToString) Then o("DSC_TIPO_DOCUMENTO") = Trim(CStr(oPub.GetValuecbo(CStr(tpDocComboBox.SelectedItem), "")))
                        If Not Trim(CStr(oPub.GetValuecbo(CStr(setorComboBox.SelectedItem), ""))) = Trim(o("DSC_SETOR").ToString) Then o("DSC_SETOR") = Trim(CStr(oPub.GetValuecbo(CStr(setorComboBox.SelectedItem), "")))
                        If Not Trim(CStr(oPub.GetValuecbo(CStr(tpContComboBox.SelectedItem), ""))) = Trim(o("DSC_TIPO_CONTATO").ToString) Then o("DSC_TIPO_CONTATO") = Trim(CStr(oPub.GetValuecbo(CStr(tpContComboBox.SelectedItem), "")))
                        ' The card text box is stored in the `COD_EXTERNO` column.
                        If Not Trim(CartaoTextBox.Text) = Trim(o("COD_EXTERNO").ToString) Then o("COD_EXTERNO") = Trim(CartaoTextBox.Text)
                        ''alterações da VERSÂO 2.3.5.0
                        If ind_iedest <> TorneRia.Publicas.GetValueDBNull(o("flag_indiedest"), "") Then
                            o("flag_indiedest") = ind_iedest
                        End If
                        ' Only the local reference is dropped; the edited row is still held in
                        ' `publica.oCliDataRow`.
                        o = Nothing
                    End If
                    Sair()
                ElseIf Not clienteTextBox.Text.Trim = String.Empty Then
                    ' A synthetic Enter key press is sent to the customer code box, running the
                    ' same lookup the user would trigger by pressing Enter there.
                    clienteTextBox_KeyPress(clienteTextBox, New KeyPressEventArgs(ChrW(Keys.Enter)))
                ElseIf publica.oCliDataRow Is Nothing Then
                    Sair()
                End If
                ' If any step above throws, the catch shows the message and enables the button
                ' again.
                f12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro f12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' The button is re-enabled here too, so a failed save does not leave F12 locked.
            f12Button.Enabled = True
        End Try
    End Sub


    ''' <summary>
    ''' The mileage check box turns red while checked and black when unchecked, making the option
    ''' stand out.
    ''' </summary>
    Private Sub MilhagemCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles MilhagemCheckBox.CheckedChanged
        Try
            If MilhagemCheckBox.Checked Then
                MilhagemCheckBox.ForeColor = Color.Red
            Else
                MilhagemCheckBox.ForeColor = Color.Black
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MilhagemCheckBox_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Paints the background of the editable customer fields with one colour. `Color.Empty`, the
    ''' value equal to Nothing, leaves every control unchanged.
    ''' </summary>
    Private Sub AlterarCor(oColor As Color)
        Try
            If Not oColor = Nothing Then
                nr_cfcpfTextBox.BackColor = oColor
                nr_cepTextBox.BackColor = oColor
                ds_endTextBox.BackColor = oColor
                nro_imovelTextBox.BackColor = oColor
                ds_complTextBox.BackColor = oColor
                ds_bairTextBox.BackColor = oColor
                ds_municTextBox.BackColor = oColor
                nr_foneTextBox.BackColor = oColor
                dt_nscMaskedTextBox.BackColor = oColor
                ufComboBox.BackColor = oColor
                grupoComboBox.BackColor = oColor
                setorComboBox.BackColor = oColor
                SexoComboBox.BackColor = oColor
                ComboBoxFlagindIEDest.BackColor = oColor
            End If
        Catch ex As Exception
            ' Errors are rethrown with the method name in front of the message, so the caller's
            ' message box shows where the failure happened.
            Throw New Exception("AlterarCor" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''ajusta o AnchorStyle para que no caso de Zoom do Vídeo , a tela aumente as colunas ajustando ao tamanho do video
    Private Sub AnchorControls()
        ' The divider labels stretch across the width; the last one also follows the bottom edge.
        VMeioLabel.Anchor = AnchorStyles.Left Or AnchorStyles.Right
        VMeioFimLabel.Anchor = VMeioLabel.Anchor
        VMeio2FimLabel.Anchor = VMeioLabel.Anchor Or AnchorStyles.Bottom
        clienteLabel.Anchor = AnchorStyles.Left Or AnchorStyles.Top
        clienteTextBox.Anchor = clienteLabel.Anchor Or AnchorStyles.Right
        promocaoLabel.Anchor = clienteLabel.Anchor
        nr_tabLabel.Anchor = clienteLabel.Anchor
        ds_prmLabel.Anchor = clienteLabel.Anchor Or AnchorStyles.Right
        faturarLabel.Anchor = clienteLabel.Anchor
        pc_pgtdpLabel.Anchor = clienteLabel.Anchor
        percent2Label.Anchor = clienteLabel.Anchor
        LabelCartao.Anchor = clienteLabel.Anchor
        CartaoTextBox.Anchor = clienteLabel.Anchor Or AnchorStyles.Right
        ' The left column of fields stays attached to the left edge; only the longer boxes stretch
        ' to the right.
        dispDpnLabel.Anchor = AnchorStyles.Left
        dependTextBox.Anchor = dispDpnLabel.Anchor Or AnchorStyles.Right
        cpfCnpjLabel.Anchor = AnchorStyles.Left
        nr_cfcpfTextBox.Anchor = cpfCnpjLabel.Anchor
        cepLabel.Anchor = cpfCnpjLabel.Anchor
        nr_cepTextBox.Anchor = cpfCnpjLabel.Anchor
        complementoLabel.Anchor = cpfCnpjLabel.Anchor
        ds_complTextBox.Anchor = cpfCnpjLabel.Anchor
        cidadeLabel.Anchor = cpfCnpjLabel.Anchor
        ds_municTextBox.Anchor = cpfCnpjLabel.Anchor Or AnchorStyles.Right
        inscr_estLabel.Anchor = cpfCnpjLabel.Anchor
        nr_doc2TextBox.Anchor = cpfCnpjLabel.Anchor
        LabelTracoIE.Anchor = cpfCnpjLabel.Anchor
        ComboBoxFlagindIEDest.Anchor = cpfCnpjLabel.Anchor
        LabelTipoContato.Anchor = cpfCnpjLabel.Anchor
        tpContComboBox.Anchor = cpfCnpjLabel.Anchor
        contatoLabel.Anchor = cpfCnpjLabel.Anchor
        contatoTextBox.Anchor = cpfCnpjLabel.Anchor Or AnchorStyles.Right
        docLabel.Anchor = cpfCnpjLabel.Anchor
        nr_docTextBox.Anchor = cpfCnpjLabel.Anchor
        tipoLabel.Anchor = cpfCnpjLabel.Anchor
        tpDocComboBox.Anchor = cpfCnpjLabel.Anchor
        ' These date and grace-period labels have no horizontal anchor, so they shift by half of
        ' any width change.
        dspFecLabel.Anchor = AnchorStyles.Top
        dt_vencLabel.Anchor = dspFecLabel.Anchor
        dspcarLabel.Anchor = dspFecLabel.Anchor
        nr_carencLabel.Anchor = dspFecLabel.Anchor
        enderecoLabel.Anchor = AnchorStyles.Left
        ds_endTextBox.Anchor = enderecoLabel.Anchor Or AnchorStyles.Right
        ' The balance and limit figures are pinned to the top-right corner.
        debitoLabel.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        empDebLabel.Anchor = debitoLabel.Anchor
        saldoLabel.Anchor = debitoLabel.Anchor
        empSldLabel.Anchor = debitoLabel.Anchor
        descontoLabel.Anchor = debitoLabel.Anchor
        pc_dscLabel.Anchor = debitoLabel.Anchor
        percentLabel.Anchor = debitoLabel.Anchor
        id_dscLabel.Anchor = debitoLabel.Anchor
        limiteLabel.Anchor = debitoLabel.Anchor
        empLimLabel.Anchor = debitoLabel.Anchor
        jurosdiaLabel.Anchor = debitoLabel.Anchor
        pc_acrescLabel.Anchor = debitoLabel.Anchor
        percent3Label.Anchor = debitoLabel.Anchor
        dspDiaLabel.Anchor = debitoLabel.Anchor
        ' The right-hand column, including the mileage check box and the state, group and sector
        ' combos, moves with the right edge without resizing.
        dpnDebitoLabel.Anchor = AnchorStyles.Right
        funDebLabel.Anchor = dpnDebitoLabel.Anchor
        dpnSldLabel.Anchor = dpnDebitoLabel.Anchor
        funSldLabel.Anchor = dpnDebitoLabel.Anchor
        celularLabel.Anchor = AnchorStyles.Right
        nr_celTextBox.Anchor = celularLabel.Anchor
        LabelNumero.Anchor = celularLabel.Anchor
        nro_imovelTextBox.Anchor = celularLabel.Anchor
        bairroLabel.Anchor = celularLabel.Anchor
        ds_bairTextBox.Anchor = celularLabel.Anchor
        estadoLabel.Anchor = celularLabel.Anchor
        ufComboBox.Anchor = celularLabel.Anchor
        grupoLabel.Anchor = celularLabel.Anchor
        grupoComboBox.Anchor = celularLabel.Anchor
        MilhagemCheckBox.Anchor = celularLabel.Anchor
        setorLabel.Anchor = celularLabel.Anchor
        setorComboBox.Anchor = celularLabel.Anchor

    End Sub

    ''cancela a operação e ira verificar se ira limpar a tela
    Public Sub cancelaOperacao(bDisplayMsg As Boolean)
        Try
            If bDisplayMsg Then
                ' The parameter is reused as the go-ahead: it stays true only if the user answers
                ' Yes. No is the default button, so pressing Enter does not cancel.
                bDisplayMsg = MessageBox.Show(Me, "Cancela Operação ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes
            Else
                ' Called with False, the reset runs without asking.
                bDisplayMsg = True
            End If

            If bDisplayMsg Then
                ' The local code and all shared customer and dependent state are cleared.
                ' Afterwards no other handler sees the previous customer.
                codClienteString = String.Empty
                publica.oCliDataRow = Nothing
                publica.sCodCliente = String.Empty
                publica.oDepDataRow = Nothing
                publica.sCodDependente = String.Empty

                publica.oDepDepDataRow = Nothing
                oPub.StructureManager("D"c, "I"c)
                LimpaForm()
                HabilitaDesabilitaCampo(False)
                _bNovoCliente = False
                ' After the reset, F12 is the only function button still enabled. The dependent
                ' box is locked, and focus returns to the customer code box for a new entry.
                f3Button.Enabled = False
                f5Button.Enabled = False
                F6Button.Enabled = False
                f7Button.Enabled = False
                f8Button.Enabled = False
                f12Button.Enabled = True
                dependTextBox.Enabled = False
                clienteTextBox.Enabled = True
                clienteTextBox.Focus()
            End If
        Catch ex As Exception
            ' As in `AlterarCor`, the error is rethrown with the method name prefixed. The F8
            ' handler shows it in its own message box.
            Throw New Exception("CancelaOperacao" & vbNewLine & ex.Message)
        End Try
    End Sub

End Class
