' A form for choosing a plan from _oPlanos and then entering a card number, birth date and a
' yes/no program flag, which are sent through clsPrevSaudeWS.WC_ValidarProdutos. It runs in two
' phases, and ComboBoxPlanos.Enabled is the phase flag: while the combo is enabled the user picks
' a plan, and while it is disabled the beneficiary fields are editable. F12 (or Enter) moves
' forward, first loading the plan's card image and then validating and closing with OK, while F9
' steps back or cancels. The caller must set _oPlanos, _strEnvio, _strResposta and _oAguarde
' before the form loads, because Load reads them immediately and prefills the screen from
' _strEnvio.
Option Explicit On
Imports System.ComponentModel

Public Class FormPSBuscarClienteExibir

    Public _oAguarde As FormAguarde
    Public _oAutorizacoes As clsPSWS_AUTORIZACOES_RET.Rootobject
    Public _oBeneficiario As clsPSWS_PLANOS_RET.Rootobject
    ''' <summary>
    ''' Backs the combo one-to-one in the same order, so ComboBoxPlanos.SelectedIndex is used
    ''' directly as an index into this list.
    ''' </summary>
    Public _oPlanos As List(Of clsPSWS_PLANOS_RET.Rootobject)
    ''' <summary>
    ''' Request data, read on Load to prefill the fields and written back from the fields by
    ''' ConsultarProdutos before the service call.
    ''' </summary>
    Public _strEnvio As ClassPBM.Solicitacao
    ''' <summary>
    ''' Receives the service result; the cancel path in F9Button_Click fills it with bTrnOk False
    ''' and a "-2" message.
    ''' </summary>
    Public _strResposta As ClassPBM.ConfirmacaoAutorizacao

    ''' <summary>
    ''' In the plan phase this cancels the whole form; in the data phase it clears the entered
    ''' fields and returns to plan selection with the buttons re-enabled.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        ' The Enabled test matters because the form's KeyDown handler calls this method directly
        ' on F9, even while the buttons are disabled during a call.
        If Me.F9Button.Enabled = True Then
            Call Habilitar("1", False)
            If Me.ComboBoxPlanos.Enabled Then
                '------------------------------------------
                '-> SE TELA COM PLANO(S)
                _strResposta.bTrnOk = False
                _strResposta.sMsg = "-2 - Abandonado Pelo Usuário"
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
                '------------------------------------------
            Else
                Me.PictureBoxCarteirinha.Image = Nothing
                Me.TextBoxIdentificacao.Text = ""
                Me.RadioButtonDscFolhaNao.Checked = True
                Me.MaskedTextBoxDtNascto.Text = ""
                Call Habilitar("0", True)
                Call Habilitar("1", True)
                Me.ComboBoxPlanos.Select()
            End If
        End If
    End Sub

    ''' <summary>
    ''' In the plan phase this loads the card image and switches to data entry; in the data phase it
    ''' validates through the service and, on success, stores the chosen plan in _oBeneficiario and
    ''' closes with OK.
    ''' </summary>
    Private Sub F12Button_Click(sender As System.Object, e As System.EventArgs) Handles F12Button.Click
        If Me.F12Button.Enabled = True Then
            Call Habilitar("1", False)
            Try
                If Me.ComboBoxPlanos.Enabled Then
                    Call ConsultarCarteirinha(Me.ComboBoxPlanos.SelectedIndex)
                ElseIf ConsultarProdutos() Then
                    _oBeneficiario = _oPlanos.Item(Me.ComboBoxPlanos.SelectedIndex)
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                End If
            Catch ex As Exception
                MessageBox.Show("F12Button_Click" & Chr(13) & ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                Call Habilitar("1", True)
                If Not Me.ComboBoxPlanos.Enabled Then
                    Me.TextBoxIdentificacao.Select()
                    Me.TextBoxIdentificacao.Focus()
                End If
            End Try
        End If
    End Sub

    Private Sub ComboBoxPlanos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxPlanos.SelectedIndexChanged
        Call PreencherTela(Me.ComboBoxPlanos.SelectedIndex)
    End Sub

    Private Sub ComponentesPropriedades()

        Me.ComboBoxPlanos.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
        Me.PictureBoxCarteirinha.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
        Me.lblComunicado.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.rtbComunicado.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.F9Button.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Me.F12Button.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left

        Me.PictureBoxCarteirinha.SizeMode = PictureBoxSizeMode.StretchImage
        Me.PictureBoxCarteirinha.BorderStyle = BorderStyle.Fixed3D
        Me.PictureBoxCarteirinha.Image = Nothing

        Me.TextBoxIdentificacao.Text = ""
        Me.RadioButtonDscFolhaNao.Checked = True
        Me.MaskedTextBoxDtNascto.Text = ""

        Me.MaskedTextBoxDtNascto.InsertKeyMode = InsertKeyMode.Overwrite

        Me.rtbComunicado.Clear()
        Me.rtbComunicado.BackColor = Me.BackColor
        Me.rtbComunicado.ForeColor = System.Drawing.Color.Maroon
        Me.rtbComunicado.ReadOnly = True

    End Sub

    ''' <summary>
    ''' Points the picture box at the plan's carteirinha location and switches to the data phase
    ''' even when there is no image. Any exception, such as an index of -1, is swallowed before
    ''' Habilitar runs, so the form stays in the plan phase.
    ''' </summary>
    Private Sub ConsultarCarteirinha(iPos As Integer)
        Try
            If Not String.IsNullOrEmpty(_oPlanos.Item(iPos).carteirinha) Then
                Me.PictureBoxCarteirinha.ImageLocation = _oPlanos.Item(iPos).carteirinha
            End If
            Call Habilitar("0", False)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies the screen into _strEnvio and calls the service, returning its result.
    ''' </summary>
    Private Function ConsultarProdutos() As Boolean
        ConsultarProdutos = False
        Try
            _strEnvio.sCartao = Me.TextBoxIdentificacao.Text.Trim

            _strEnvio.strDadosPadrao.sDtNascto_Beneficiario = Me.MaskedTextBoxDtNascto.Text
            _strEnvio.strDadosPadrao.sCOD_CONVENIO = _oPlanos.Item(Me.ComboBoxPlanos.SelectedIndex).codigo

            ' The program flag is sent as "n" when No is checked and as "s" otherwise.
            If Me.RadioButtonDscFolhaNao.Checked Then
                _strEnvio.strDadosPadrao.sFLG_PROGRAMA = "n"
            Else
                _strEnvio.strDadosPadrao.sFLG_PROGRAMA = "s"
            End If
            ' The form is hidden and pending paint messages are processed before the blocking
            ' service call. On failure the message is shown only when bTrnOk is False or a message
            ' exists, and Finally shows the form again. On success it stays hidden while
            ' F12Button_Click sets DialogResult.
            Me.Hide()
            Application.DoEvents()
            ConsultarProdutos = clsPrevSaudeWS.WC_ValidarProdutos(_strEnvio, _strResposta, _oAguarde)
            If Not ConsultarProdutos Then
                If Not _strResposta.bTrnOk OrElse Not String.IsNullOrEmpty(_strResposta.sMsg) Then
                    Call clsPrevSaudeWS.DisplayMsgPBM(Me, _strResposta.sMsg, "")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("ConsultarProdutos" & Chr(13) & ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            If Not ConsultarProdutos Then
                Me.Show()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Prefills the fields from an incoming request, skipping empty values, and returns the index
    ''' in _oPlanos whose codigo equals sCOD_CONVENIO. The result is -1 when the code is empty,
    ''' unmatched or an exception occurs.
    ''' </summary>
    Private Function ContemDadosBeneficiario(strDados As ClassPBM.Solicitacao) As Integer
        '-------------------------------------------------------------
        '-> DADOS DBENEFICIARIO
        '-------------------------------------------------------------
        ContemDadosBeneficiario = -1
        Try
            If Not String.IsNullOrEmpty(strDados.sCartao) Then
                '----------------------------------------------------------------------------------
                Me.TextBoxIdentificacao.Text = strDados.sCartao
                '----------------------------------------------------------------------------------
            End If
            If Not String.IsNullOrEmpty(strDados.strDadosPadrao.sDtNascto_Beneficiario) Then
                '----------------------------------------------------------------------------------
                Me.MaskedTextBoxDtNascto.Text = strDados.strDadosPadrao.sDtNascto_Beneficiario
                '----------------------------------------------------------------------------------
            End If
            ' "n", or "false" in any letter case, checks No; any other non-empty value checks Sim.
            If Not String.IsNullOrEmpty(strDados.strDadosPadrao.sFLG_PROGRAMA) Then
                '----------------------------------------------------------------------------------
                Me.RadioButtonDscFolhaNao.Checked = (strDados.strDadosPadrao.sFLG_PROGRAMA = "n" OrElse strDados.strDadosPadrao.sFLG_PROGRAMA.ToLower = "false")
                Me.RadioButtonDscFolhaSim.Checked = Not Me.RadioButtonDscFolhaNao.Checked
                '----------------------------------------------------------------------------------
            End If
            If Not String.IsNullOrEmpty(strDados.strDadosPadrao.sCOD_CONVENIO) Then
                '----------------------------------------------------------------------------------
                ContemDadosBeneficiario = _oPlanos.FindIndex(Function(lstkey) lstkey.codigo = strDados.strDadosPadrao.sCOD_CONVENIO)
                '----------------------------------------------------------------------------------
            End If
        Catch ex As Exception
            MessageBox.Show("ContemDadosBeneficiario" & Chr(13) & ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Function

    ''' <summary>
    ''' The order matters here: ComponentesPropriedades clears the fields before
    ''' ContemDadosBeneficiario fills them, and PreencherCombo must populate the items before
    ''' SelectedIndex is set. Setting SelectedIndex also raises SelectedIndexChanged, which loads
    ''' the notice text.
    ''' </summary>
    Private Sub FormPSBuscarClienteExibir_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.KeyPreview = True
        Me.DialogResult = Windows.Forms.DialogResult.None

        Me.ComboBoxPlanos.Font = New System.Drawing.Font("Courier New", 9.0!)
        Me.ComboBoxPlanos.DropDownStyle = ComboBoxStyle.DropDownList

        Call ComponentesPropriedades()
        Call PreencherCombo()

        Me.Visible = True
        Call Habilitar("0", True)
        ' A matching plan code from the request skips manual plan choice. The combo is still
        ' enabled at this point, so the direct F12 call only loads the card and moves to the data
        ' phase; without a match the first plan is selected.
        Me.ComboBoxPlanos.SelectedIndex = ContemDadosBeneficiario(_strEnvio)
        If Me.ComboBoxPlanos.SelectedIndex < 0 Then
            Me.ComboBoxPlanos.SelectedIndex = 0
            Me.ActiveControl = Me.ComboBoxPlanos
        Else
            Call Me.F12Button_Click(sender, e)
            Me.ActiveControl = Me.TextBoxIdentificacao
            Me.TextBoxIdentificacao.Select()
            Me.TextBoxIdentificacao.SelectAll()
        End If
        SendKeys.Send("%")
        SendKeys.Send("%")

    End Sub

    ''' <summary>
    ''' Code "0" switches phase, so True enables the combo and disables the four data inputs, and
    ''' False does the reverse. Any other code enables or disables both function buttons together.
    ''' </summary>
    Private Sub Habilitar(ByVal sFuncao As String, ByVal bHabilita As Boolean)

        If sFuncao = "0" Then
            Me.ComboBoxPlanos.Enabled = bHabilita
            Me.TextBoxIdentificacao.Enabled = Not bHabilita
            Me.RadioButtonDscFolhaNao.Enabled = Not bHabilita
            Me.RadioButtonDscFolhaSim.Enabled = Not bHabilita
            Me.MaskedTextBoxDtNascto.Enabled = Not bHabilita
        Else
            Me.F12Button.Enabled = bHabilita
            Me.F9Button.Enabled = bHabilita
        End If
    End Sub

    ''' <summary>
    ''' Each entry is shown as codigo, a hyphen and nome; for example, codigo 12 with nome "ABC"
    ''' becomes "12-ABC".
    ''' </summary>
    Private Sub PreencherCombo()

        Me.ComboBoxPlanos.Items.Clear()
        For Each Reg As clsPSWS_PLANOS_RET.Rootobject In _oPlanos
            Me.ComboBoxPlanos.Items.Add(Reg.codigo.ToString & "-" & Reg.nome)
        Next

    End Sub

    ''' <summary>
    ''' The bounds check covers SelectedIndexChanged firing with -1. The notice box is cleared first
    ''' and stays empty when the plan has no comunicado.
    ''' </summary>
    Private Sub PreencherTela(iIndex As Integer)

        If iIndex >= 0 AndAlso Me.ComboBoxPlanos.Items IsNot Nothing AndAlso iIndex <= Me.ComboBoxPlanos.Items.Count - 1 Then
            Me.rtbComunicado.Clear()
            If _oPlanos.Item(iIndex).comunicado IsNot Nothing Then
                Me.rtbComunicado.Text = _oPlanos.Item(iIndex).comunicado.descricao & vbCrLf
            End If

        End If

    End Sub

    ''' <summary>
    ''' An empty date, or one with only slashes and spaces, counts as valid and comes back as "". A
    ''' non-empty date is checked by ValidaData. Whenever the result is False, including after an
    ''' exception, sData is cleared through ByRef.
    ''' </summary>
    Private Function VerificarData(ByVal sFuncao As String, ByRef sData As String) As Boolean

        VerificarData = False

        Try
            If Not String.IsNullOrEmpty(sData.Replace("/", "").Trim) Then
                VerificarData = clsUltraCard._oData.ValidaData(sData)
            Else
                VerificarData = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificarData", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        Finally
            If VerificarData And Not String.IsNullOrEmpty(sData.Replace("/", "").Trim) Then
                ' With "S", a valid dd/MM/yyyy date is rearranged to yyyyMMdd: for "25/12/1980",
                ' Substring(6,4) gives "1980", Substring(3,2) gives "12" and Substring(0,2) gives
                ' "25", which yields "19801225".
                If sFuncao = "S" Then
                    sData = sData.Substring(6, 4) & sData.Substring(3, 2) & sData.Substring(0, 2)
                End If
            Else
                sData = ""
            End If
        End Try

    End Function

    ''' <summary>
    ''' KeyPreview makes this see keys before the focused control. Only unmodified keys are handled:
    ''' F9 and F12 are routed to the button handlers, Enter is handled below, and every other key is
    ''' ignored.
    ''' </summary>
    Private Sub FormPSBuscarClienteExibir_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.Modifiers = Nothing Then
            Select Case e.KeyCode
                Case Keys.F9
                    Call Me.F9Button_Click(sender, Nothing)
                    Return
                Case Keys.F12
                    Call Me.F12Button_Click(sender, Nothing)
                    Return
                Case Keys.Enter
                Case Else
                    Return
            End Select

            If sender.GetType Is GetType(FormPSBuscarClienteExibir) Then
                ' Enter is left alone while the combo is active, since ComboBoxPlanos_KeyDown
                ' handles it there. Everywhere else the key is suppressed and replaced by a focus
                ' move or a submit.
                If DirectCast(sender, FormPSBuscarClienteExibir).ActiveControl.GetType IsNot GetType(ComboBox) Then
                    e.Handled = True
                    e.SuppressKeyPress = True
                    If DirectCast(sender, FormPSBuscarClienteExibir).ActiveControl.GetType Is GetType(MaskedTextBox) Then
                        If DirectCast(DirectCast(sender, FormPSBuscarClienteExibir).ActiveControl, MaskedTextBox).Name = Me.MaskedTextBoxDtNascto.Name Then
                            ' Passing the Text property ByRef copies the result back into the
                            ' control, so an invalid date empties the box and focus stays there,
                            ' while a valid date submits through F12.
                            If VerificarData("C", DirectCast(DirectCast(sender, FormPSBuscarClienteExibir).ActiveControl, MaskedTextBox).Text) Then
                                If DirectCast(DirectCast(sender, FormPSBuscarClienteExibir).ActiveControl, MaskedTextBox).Name = Me.MaskedTextBoxDtNascto.Name Then
                                    Call Me.F12Button_Click(sender, New System.EventArgs)
                                    Exit Sub
                                End If
                                Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                            End If
                        Else
                            Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                        End If
                    ElseIf DirectCast(sender, FormPSBuscarClienteExibir).ActiveControl.GetType Is GetType(TextBox) Then
                        If DirectCast(DirectCast(sender, FormPSBuscarClienteExibir).ActiveControl, TextBox).Name = Me.TextBoxIdentificacao.Name Then
                            SendKeys.Send("{TAB}")
                        Else
                            Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                        End If
                    ElseIf DirectCast(sender, FormPSBuscarClienteExibir).ActiveControl.GetType Is GetType(RadioButton) Then
                        ' From either radio button, Enter jumps straight to the birth date box
                        ' with its content selected.
                        Me.MaskedTextBoxDtNascto.Select()
                        Me.MaskedTextBoxDtNascto.SelectAll()
                    Else
                        Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Enter here acts like F12 in the plan phase, loading the card, switching phase and focusing
    ''' the identification box. This happens only when there are at least two plans; with one plan
    ''' or none, Enter is left unhandled.
    ''' </summary>
    Private Sub ComboBoxPlanos_KeyDown(sender As Object, e As KeyEventArgs) Handles ComboBoxPlanos.KeyDown
        If e.Modifiers = Nothing Then
            Select Case e.KeyCode
                Case Keys.Enter
                    If Me.ComboBoxPlanos.Items.Count > 1 Then
                        Call ConsultarCarteirinha(Me.ComboBoxPlanos.SelectedIndex)
                        Me.TextBoxIdentificacao.Select()
                        Me.TextBoxIdentificacao.Focus()
                        e.Handled = True
                    End If
            End Select
        End If
    End Sub


End Class
