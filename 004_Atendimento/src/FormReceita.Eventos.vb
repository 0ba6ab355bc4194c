' Code-behind event handlers for the prescription form, covering keyboard navigation, function-key
' shortcuts, input filtering and field validation. Enter_KeyDown chains focus through the
' prescriber (CR), buyer, document and prescription fields in a fixed order, ending on F5Button.
' The Validated handlers run lookups or checks once a field is left. CompradorTextBox_Validated
' and CRTextBox_Validated fill the form from the buyer and CR lookups. The _bEnter flag links the
' Enter key on CompradorTextBox to CompradorTextBox_Validated, so Enter must be handled before
' validation fires.
Imports Conexao.SqlClient
Imports TorneRia
Imports ImpressoraFiscal
Imports Auxiliares
Imports Conexao

Partial Public Class FormReceita
    Inherits System.Windows.Forms.Form

    'Enum de TIPO DE DOCUMENTO/FORMA DE IDENTIFICAÇÃO, indica o tipo do
    'Documento Supridor da Venda como Regulamanta a ANVISA
    Enum TipoDoc
        Reg_Profissional = 1
        Inscrição_Estadual = 19
        Carteira_Identidade = 2
        Inscrição_Municipal = 20
        Cad_Pessoa_Física = 3
        Autorização_Trabalho = 4
        Certidão_Nascimento = 5
        CTPS = 50
        Certidão_Casamento = 6
        Passaporte = 13
        carteira_habilitacao = 15
    End Enum


#Region "Declarações Formulario"
#End Region


    ''' <summary>
    ''' Enter follows this focus chain: CR, OrgaoCR, UfCR, NomeCR, DDDCR, TelefoneCR, EnderecoCr,
    ''' CEPCR, CidadeCR, BairroCR, Especialidade, UfCrEndereco, Comprador, Telefone, Endereco, Nro,
    ''' Bairro, Cidade, Cep, UF, Documento, TipoDoc, Orgao, Prescricao, Notificacao, Obs, Paciente,
    ''' CID, Idade, Sexo, Uso, then F5Button. IdReceitaComboBox is wired in but has no case, so
    ''' Enter does nothing there.
    ''' </summary>
    Private Sub Enter_KeyDown(ByVal sender As System.Object, ByVal e As KeyEventArgs) Handles OrgaoCRComboBox.KeyDown, IdReceitaComboBox.KeyDown, UfCRComboBox.KeyDown, UsoComboBox.KeyDown, SexoComboBox.KeyDown, IdadeTextBox.KeyDown, CIDTextBox.KeyDown, PacienteTextBox.KeyDown, EspecialidadeTextBox.KeyDown, UfCrEnderecoComboBox.KeyDown, BairroCRTextBox.KeyDown, CidadeCRTextBox.KeyDown, EnderecoCrTextBox.KeyDown, CEPCRTextBox.KeyDown, CRTextBox.KeyDown, DDDCRTextBox.KeyDown, TelefoneCRTextBox.KeyDown, CompradorTextBox.KeyDown, EnderecoTextBox.KeyDown, DocumentoTextBox.KeyDown, NotificacaoTextBox.KeyDown, PrescricaoMaskedTextBox.KeyDown, UFComboBox.KeyDown, TipoDocComboBox.KeyDown, OrgaoComboBox.KeyDown, NroTextBox.KeyDown, BairroTextBox.KeyDown, CidadeTextBox.KeyDown, CepTextBox.KeyDown, TelefoneTextBox.KeyDown, ObsTextBox.KeyDown, NomeCRTextBox.KeyDown
        Try
            If e.KeyValue = 13 Then
                ' Cases match the upper-cased control name, so renaming a control silently drops
                ' it from the chain.
                Select Case sender.name.ToString.ToUpper
                    Case "BAIRROCRTEXTBOX"
                        EspecialidadeTextBox.Select()
                    Case "BAIRROTEXTBOX"
                        CidadeTextBox.Select()
                    Case "CEPCRTEXTBOX"
                        CidadeCRTextBox.Select()
                    Case "CEPTEXTBOX"
                        UFComboBox.Select()
                    Case "CIDTEXTBOX"
                        IdadeTextBox.Select()
                    Case "CIDADECRTEXTBOX"
                        BairroCRTextBox.Select()
                    Case "CIDADETEXTBOX"
                        CepTextBox.Select()
                    Case "COMPRADORTEXTBOX"
                        ' Tells CompradorTextBox_Validated, which runs after focus leaves, that
                        ' Enter caused the exit. Only that path offers a search when the box is
                        ' empty.
                        _bEnter = True
                        ' When the phone field is disabled, the chain skips the phone and address
                        ' fields and goes straight to the document.
                        If TelefoneTextBox.Enabled Then
                            TelefoneTextBox.Select()
                        Else
                            DocumentoTextBox.Select()
                        End If
                    Case "CRTEXTBOX"
                        ' An empty CR keeps focus, so the prescriber block cannot be skipped with
                        ' Enter.
                        If Trim(CRTextBox.Text) <> String.Empty Then OrgaoCRComboBox.Select()
                    Case "DDDCRTEXTBOX"
                        TelefoneCRTextBox.Select()
                    Case "DOCUMENTOTEXTBOX"
                        TipoDocComboBox.Select()
                    Case "ENDERECOCRTEXTBOX"
                        CEPCRTextBox.Select()
                    Case "ENDERECOTEXTBOX"
                        NroTextBox.Select()
                    Case "ESPECIALIDADETEXTBOX"
                        UfCrEnderecoComboBox.Select()
                    Case "IDADETEXTBOX"
                        SexoComboBox.Select()
                    Case "NOMECRTEXTBOX"
                        DDDCRTextBox.Select()
                    Case "NOTIFICACAOTEXTBOX"
                        ObsTextBox.Select()
                    Case "NROTEXTBOX"
                        BairroTextBox.Select()
                    Case "OBSTEXTBOX"
                        PacienteTextBox.Select()
                    Case "ORGAOCRCOMBOBOX"
                        UfCRComboBox.Select()
                    Case "ORGAOCOMBOBOX"
                        PrescricaoMaskedTextBox.Select()
                    Case "PACIENTETEXTBOX"
                        CIDTextBox.Select()
                    Case "PRESCRICAOMASKEDTEXTBOX"
                        ' An empty date, with only slashes or blanks, is filled by PreencheData
                        ' before moving on.
                        If Trim(PrescricaoMaskedTextBox.Text.Replace("/", "")) = String.Empty Then PreencheData()
                        NotificacaoTextBox.Select()
                    Case "SEXOCOMBOBOX"
                        UsoComboBox.Select()
                    Case "TELEFONECRTEXTBOX"
                        EnderecoCrTextBox.Select()
                    Case "TELEFONETEXTBOX"
                        EnderecoTextBox.Select()
                    Case "TIPODOCCOMBOBOX"
                        OrgaoComboBox.Select()
                    Case "UFCRCOMBOBOX"
                        NomeCRTextBox.Select()
                    Case "UFCRENDERECOCOMBOBOX"
                        CompradorTextBox.Select()
                    Case "UFCOMBOBOX"
                        DocumentoTextBox.Select()
                    Case "USOCOMBOBOX"
                        F5Button.Select()

                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Enter_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Maps function keys to their button handlers: 116 is F5, 117 F6, 118 F7, 120 F9 and 123 F12.
    ''' F8, F10 and F11 are not mapped. The sender passed on is the form, not the button.
    ''' </summary>
    Private Sub FormReceita_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case 116
                    F5Button_Click(sender, New System.EventArgs)
                Case 117
                    F6Button_Click(sender, New System.EventArgs)
                Case 118
                    F7Button_Click(sender, New System.EventArgs)
                Case 120
                    F9Button_Click(sender, New System.EventArgs)
                Case 123
                    F12Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormReceita_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Typed characters are limited to digits, backspace (8) and '.' (46). Setting Handled discards
    ''' any other key.
    ''' </summary>
    Private Sub IdadeTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles IdadeTextBox.KeyPress
        Try
            If Not Char.IsDigit(e.KeyChar) And Convert.ToInt32(e.KeyChar) <> 8 And Convert.ToInt32(e.KeyChar) <> 46 Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro IdadeTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Searches for a buyer when the field is left. A non-empty text always searches. An empty text
    ''' searches only if it was left with Enter and the user confirms the slow unfiltered search;
    ''' the default answer is No.
    ''' </summary>
    Private Sub CompradorTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles CompradorTextBox.Validated
        Dim bLocaliza As Boolean = False
        Dim _oComando As New GenericCommand
        Try
            ' Both rows are reset first, so a failed or skipped search leaves no stale buyer data.
            ' Only _drCliente is refilled here.
            _drCliente = Nothing
            _drDep = Nothing
            ' The search runs on the online connection or the local one, depending on _bOnline.
            If _bOnline = True Then
                _oComando.Connection = _oComandoOn.Connection
            Else
                _oComando.Connection = _oComandoLocal.Connection
            End If

            If CompradorTextBox.Text.Trim = String.Empty Then
                If _bEnter Then
                    _bEnter = False

                    If MessageBox.Show(Me, "ESTA OPERAÇÃO PODE DEMORAR ALGUNS MINUTOS. DESEJA EXECUTA-LÁ ASSIM MESMO ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        bLocaliza = True
                    End If
                End If
            Else
                ' Typing a name clears any pending Enter flag, so a later empty exit does not
                ' reuse it.
                _bEnter = False
                bLocaliza = True
            End If

            If bLocaliza = True Then
                ' The found row is read from _drCliente afterwards. A True return with no row
                ' still leaves the form unchanged.
                bLocaliza = Diversos.PesquisaCliente(Me, CompradorTextBox.Text.Trim, _drCliente, _oComando.Connection)

                If bLocaliza = True AndAlso Not _drCliente Is Nothing Then
                    ' The buyer fields are cleared before being filled, so values from an earlier
                    ' buyer do not survive into the new one.
                    LimpaComprador()
                    PreencheComprador()
                    TelefoneTextBox.Select()
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CompradorTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' PreencheCR returns False when the form was not filled. bAchou separates the cases: False
    ''' means the CR is unknown, True means it was found but not usable, and then the CR text is
    ''' cleared.
    ''' </summary>
    Private Sub CRTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles CRTextBox.Validated
        Dim bAchou As Boolean

        Try
            If Trim(CRTextBox.Text) <> String.Empty Then
                If PreencheCR(bAchou) = False Then
                    Dim iRet As DialogResult

                    If bAchou = False Then

                        ' A new CR can be registered only online. Offline, the user is just told
                        ' that registration is unavailable.
                        If _bOnline Then
                            iRet = MessageBox.Show(Me, "Registro/CR Não Localizado, Inclui?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

                            If iRet = Windows.Forms.DialogResult.Yes Then
                                ' Yes clears the prescriber fields without clearing the CR, so the
                                ' typed number is kept for the new record.
                                LimpaMedico(False)
                            Else
                                ' The focus change is queued with BeginInvoke, so it runs after
                                ' the focus move that raised Validated has finished instead of
                                ' being overridden by it.
                                BeginInvoke(New MethodInvoker(AddressOf CRTextBox.Select))
                                CRTextBox.SelectAll()
                            End If
                        Else
                            MessageBox.Show(Me, "Registro/CR Não Localizado .Sistema Trabalhando Off-Line, Não é Possível Cadastrar Registro/CR !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                    Else
                        CRTextBox.Text = String.Empty
                        CRTextBox.SelectAll()
                    End If

                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CRMTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub OrgaoCRComboBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles OrgaoCRComboBox.Validated
        Try

            ' Choosing CRMV disables the patient name, age and sex fields. Any other body enables
            ' them again.
            PacienteTextBox.Enabled = Not OrgaoCRComboBox.SelectedValue = "CRMV"
            IdadeTextBox.Enabled = Not OrgaoCRComboBox.SelectedValue = "CRMV"
            SexoComboBox.Enabled = Not OrgaoCRComboBox.SelectedValue = "CRMV"

            ' Disabled patient fields are also emptied, so no leftover values are saved with a
            ' CRMV prescription.
            If PacienteTextBox.Enabled = False Then PacienteTextBox.Text = String.Empty
            If IdadeTextBox.Enabled = False Then IdadeTextBox.Text = String.Empty
            If SexoComboBox.Enabled = False Then SexoComboBox.Text = String.Empty

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro OrgaoCRComboBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub PrescricaoMaskedTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrescricaoMaskedTextBox.Validated
        Try

            ' Only slashes and blanks means no date was typed, and no check is made. Enter_KeyDown
            ' fills such a date instead.
            If Trim(PrescricaoMaskedTextBox.Text.Replace("/", "")) <> String.Empty Then

                ' An invalid date shows a message and sends focus back through BeginInvoke, for
                ' the same timing reason as in CRTextBox_Validated.
                If Auxiliares.Publicas.objAUX.TestData(PrescricaoMaskedTextBox.Text) = False Then
                    MessageBox.Show(Me, "Informe uma Data Válida .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    BeginInvoke(New MethodInvoker(AddressOf PrescricaoMaskedTextBox.Select))
                Else
                    ' A prescription dated even one day after the company's billing date
                    ' (DTA_FATURAMENTO) needs confirmation. The default answer is No, which
                    ' returns focus to the date.
                    If _oData.CToDT(PrescricaoMaskedTextBox.Text) > Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO") Then
                        If MessageBox.Show(Me, "Data da Prescrição Maior que Data do Faturamento ." & vbCrLf & "Continua Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then BeginInvoke(New MethodInvoker(AddressOf PrescricaoMaskedTextBox.Select))
                    End If
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PrescricaoMaskedTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Picks the issuing body that matches the chosen document type. All three guards are needed
    ''' because this event can fire while the lists are still empty or being bound.
    ''' </summary>
    Private Sub TipoDocComboBox_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TipoDocComboBox.SelectedValueChanged
        Try
            If TipoDocComboBox.Items.Count > 0 Then
                If TipoDocComboBox.Text <> String.Empty Then
                    If OrgaoComboBox.Items.Count > 0 Then
                        ' Only six types have a default body. Inscrição_Estadual,
                        ' Inscrição_Municipal, Autorização_Trabalho and both certidão types leave
                        ' OrgaoComboBox unchanged.
                        Select Case TipoDocComboBox.SelectedValue
                            Case TipoDoc.Carteira_Identidade
                                OrgaoComboBox.SelectedValue = "SSP"
                            Case TipoDoc.Cad_Pessoa_Física
                                OrgaoComboBox.SelectedValue = "SRF"
                            Case TipoDoc.CTPS
                                OrgaoComboBox.SelectedValue = "MT"
                            Case TipoDoc.Reg_Profissional
                                OrgaoComboBox.SelectedValue = "CRM"
                            Case TipoDoc.Passaporte
                                OrgaoComboBox.SelectedValue = "DPF"
                            Case TipoDoc.carteira_habilitacao
                                OrgaoComboBox.SelectedValue = "DIC"
                        End Select
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TipoDocComboBox_SelectedValueChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
