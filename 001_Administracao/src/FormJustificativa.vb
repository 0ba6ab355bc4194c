' A dialog that collects the justification text, and for inutilization a number range, before a
' cancellation ("C") or inutilization ("I") of fiscal documents. The caller sets _sTipo and
' _sSerie before showing it. Load resets the framework's pending event and adapts the layout to
' the type. F12 validates and confirms, then leaves the results in the public fields and, when the
' NFCe framework is active, in a new NFCeEventos object. F9 abandons and clears them. The key
' handlers route Enter, F9 and F12 to these flows and upper-case the justification as it is typed.
Imports ImpressoraFiscal
Imports Auxiliares

Public Class FormJustificativa
    ''' <summary>
    ''' _sTipo and _sSerie are inputs read on Load and on F12, where _sSerie is dereferenced.
    ''' _sJustifica, _sNumInicio and _sNumFim are outputs. A cancellation fills only _sJustifica.
    ''' </summary>
    Public _sTipo, _sJustifica, _sNumFim, _sNumInicio, _sSerie As String

    ''' <summary>
    ''' The confirmation defaults to No. On Yes, the outputs and the framework's pending event are
    ''' cleared, so the caller sees nothing to send.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If MessageBox.Show(Me, "Confirma Abandono ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then

                _sJustifica = String.Empty
                _sNumFim = String.Empty
                _sNumInicio = String.Empty

                If NFCeInvoicyFrameWork.Ativado(Nothing) Then
                    NFCeInvoicyFrameWork._oNFCeDados.oEventos = Nothing
                End If

                Me.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a summary for the confirmation prompt, validates per type, and closes the form only
    ''' after the user answers Yes. A _sTipo other than "C" or "I" never sets l_bConfirma, so the
    ''' form stays open.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            Dim l_bConfirma As Boolean = False
            Dim l_sGeral As String = ""
            If NFCeInvoicyFrameWork.Ativado(Nothing) Then
                ' The series is padded to three digits, so "1" is shown as "001".
                l_sGeral &= "Série: " & _sSerie.Trim.PadLeft(3, "0"c) & vbNewLine
            End If

            ' At least 15 characters are required after trimming. Anything shorter leaves the form
            ' open with a message.
            If JustificativaTextBox.Text.Trim.Length >= 15 Then
                If _sTipo = "C" Then
                    ' Outside the framework, a cancellation asks for no number, since Load hides
                    ' those fields.
                    If NFCeInvoicyFrameWork.Ativado(Nothing) Then
                        ' A value below 1 is rejected, and focus returns to the field so it can be
                        ' corrected.
                        If objAUX.IXROVELStrToInt(NumInicioTextBox.Text.Trim) < 1 Then
                            MessageBox.Show(Me, "Número da NFCe Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            NumInicioTextBox.Focus()
                            NumInicioTextBox.Select()
                            Return
                        End If

                        l_sGeral &= "Número: " & NumInicioTextBox.Text.Trim()

                    End If

                    If MessageBox.Show(Me, "Confirma Cancelameto ?" & vbNewLine & l_sGeral, "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        _sJustifica = objAUX.TiraAcento(JustificativaTextBox.Text.Trim)
                        l_bConfirma = True
                    End If

                ElseIf _sTipo = "I" Then
                    If objAUX.IXROVELStrToInt(NumInicioTextBox.Text.Trim) < 1 Then
                        MessageBox.Show(Me, "Número Inicial Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        NumInicioTextBox.Focus()
                        NumInicioTextBox.Select()
                        Return
                    End If

                    ' A final number below 1 defaults to the initial one, so start 10 with an
                    ' empty end becomes the range 10 to 10.
                    If objAUX.IXROVELStrToInt(NumFimTextBox.Text.Trim) < 1 Then
                        NumFimTextBox.Text = NumInicioTextBox.Text
                    End If

                    ' The numbers are compared as integers, so start 10 and end 5 is rejected.
                    If objAUX.IXROVELStrToInt(NumFimTextBox.Text.Trim) < objAUX.IXROVELStrToInt(NumInicioTextBox.Text.Trim) Then
                        MessageBox.Show(Me, "Número Final Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        NumFimTextBox.Focus()
                        NumFimTextBox.Select()
                        Return
                    End If

                    If NFCeInvoicyFrameWork.Ativado(Nothing) Then
                        ' Equal texts mean a single number, so the summary shows one "Número"
                        ' line.
                        If NumInicioTextBox.Text.Trim <> NumFimTextBox.Text.Trim Then
                            l_sGeral &= "Número Inicial: " & NumInicioTextBox.Text.Trim & vbNewLine & "Número Final: " & NumFimTextBox.Text.Trim
                        Else
                            l_sGeral &= "Número: " & NumInicioTextBox.Text.Trim
                        End If

                    End If

                    If MessageBox.Show(Me, "Confirma Inutilização ?" & vbNewLine & l_sGeral, "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        ' Accents are stripped from the stored justification. The number texts are
                        ' kept trimmed as typed.
                        _sJustifica = objAUX.TiraAcento(JustificativaTextBox.Text.Trim)
                        _sNumFim = NumFimTextBox.Text.Trim
                        _sNumInicio = NumInicioTextBox.Text.Trim
                        l_bConfirma = True
                    End If
                End If

                If l_bConfirma Then

                    If NFCeInvoicyFrameWork.Ativado(Nothing) Then
                        ' A fresh event replaces the one that Load reset. The caller reads the
                        ' justification, range, padded series, model 65 attribute name and event
                        ' type from it.
                        NFCeInvoicyFrameWork._oNFCeDados.oEventos = New NFCeEventos
                        With NFCeInvoicyFrameWork._oNFCeDados.oEventos
                            .Justificativa = objAUX.TiraAcento(JustificativaTextBox.Text.Trim)
                            .nNFI = NumInicioTextBox.Text.Trim
                            .nNFF = NumFimTextBox.Text.Trim
                            .serie = _sSerie.Trim.PadLeft(3, "0"c)
                            ' The model code comes from the XML attribute name of the enum member,
                            ' not from a literal.
                            .mod = clsEnum.ToNameXmlAttrNameFromEnum(Of Migrate.EnvioIdeMod)(Migrate.EnvioIdeMod._65_NFC_e_Nota_Fiscal_de_Consumidor_Eletronci)
                            .tpEvento = _sTipo
                        End With
                    End If

                    Me.Close()

                End If
            Else
                MessageBox.Show(Me, "Justificativa muito Pequena, ou não Informada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Clearing oEventos first means a closed form carries an event only if F12 was confirmed in
    ''' this session.
    ''' </summary>
    Private Sub FormJust_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            If NFCeInvoicyFrameWork.Ativado(Nothing) Then
                NFCeInvoicyFrameWork._oNFCeDados.oEventos = Nothing
            End If

            If _sTipo = "C" Then
                If NFCeInvoicyFrameWork.Ativado(Nothing) Then

                    Me.Text = "Cancelamento"
                    NumInicioLabel.Text = "Número"
                    NumFimLabel.Visible = False
                    NumFimTextBox.Visible = False

                Else
                    Me.Text = "Justificativa Cancelamento"
                    JustificativaTextBox.Size = New Size(411, 148)
                    NumInicioLabel.Visible = False
                    NumInicioTextBox.Visible = False
                    NumFimLabel.Visible = False
                    NumFimTextBox.Visible = False

                End If
            Else
                Me.Text = "Inutilização"
            End If

            ' Unlike in F12, _sSerie is not trimmed here before padding.
            Me.Text &= " (Série " & _sSerie.PadLeft(3, "0"c) & ")"

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormJust_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enter in the justification box submits through the F12 handler, which ignores its EventArgs,
    ''' so passing Nothing is harmless. Enter in the number boxes moves focus to the next control.
    ''' Any exception here is discarded.
    ''' </summary>
    Private Sub Enter_KeyDown(sender As Object, e As KeyEventArgs) Handles JustificativaTextBox.KeyDown, NumFimTextBox.KeyDown, NumInicioTextBox.KeyDown
        Try
            If e.KeyValue = 13 Then
                e.Handled = True

                Dim l_oControlActive As Control = Me.ActiveControl
                e.SuppressKeyPress = True

                If l_oControlActive Is JustificativaTextBox Then
                    Me.F12Button.Focus()
                    Me.F12Button.Select()
                    F12Button_Click(sender, Nothing)

                Else
                    Me.SelectNextControl(Me.ActiveControl, True, True, True, True)

                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' F9 and F12 call the same handlers as their buttons, including their confirmation prompts.
    ''' </summary>
    Private Sub FormJust_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue

                Case Keys.F9
                    F9Button_Click(sender, New EventArgs)

                Case Keys.F12
                    F12Button_Click(sender, New EventArgs)

            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormJust_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub JustificativaTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles JustificativaTextBox.KeyPress
        ' Enter is dropped here because KeyDown already acted on it.
        If (e.KeyChar = ChrW(Keys.Enter)) Then
            e.Handled = True
            Exit Sub
        End If

        ' Codes 97 to 122 are lowercase a to z, and subtracting 32 upper-cases them: 'a' (97)
        ' becomes 'A' (65).
        If Asc(e.KeyChar) > 96 AndAlso Asc(e.KeyChar) < 123 Then
            e.KeyChar = ChrW(Asc(e.KeyChar) - 32)

        ElseIf Asc(e.KeyChar) > 123 Then
            Dim x As String = e.KeyChar.ToString()
            If x <> String.Empty Then x = objSTR.SemAcento(x).ToUpper
            If x <> String.Empty Then
                Try
                    e.KeyChar = x(0)
                Catch ex As Exception

                End Try
            End If

        End If
    End Sub

End Class
