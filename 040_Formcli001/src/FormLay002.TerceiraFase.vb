' Runs the part of this form where the user picks a section, loads its field list and picks a
' field to set up. Keyboard handlers on the header, body and footer radio buttons choose the
' section. The alteration handler builds a section name, reads its entries through objini and
' fills CamposListBox with the field names. Pressing Enter on the list passes the chosen name to
' terceirafase, which enables only the inputs that kind of field uses, and then to tipo, which
' writes a one-character code into sTp. The handlers share form-level state such as exist, sSecao,
' sCampo, consu, indice and sTp, so the list has to be loaded before a field can be chosen.
Partial Public Class FormLay002
    Inherits System.Windows.Forms.Form

#Region "Variaveis"
#End Region

#Region "Metodos"

    ''' <summary>
    ''' Sets which entry controls are usable and which gets focus, based on the exact field name
    ''' from CamposListBox. The match is case- and accent-sensitive, so a name that matches no
    ''' branch leaves every control's Enabled state as it was and only the clearing step below runs.
    ''' </summary>
    Private Sub terceirafase(tpchar As String)

        Try
            ' Free-text and identifier fields need only a length and a start position. Zero
            ' padding and decimal places are turned off for them.
            If tpchar = "OBSERVAÇÃO" OrElse
                  tpchar = "ENDEREÇO DO DEPENDENTE" OrElse
                  tpchar = "MUNICÍPIO DO DEPENDENTE" OrElse
                  tpchar = "CEP DO DEPENDENTE" OrElse
                  tpchar = "ESTADO DO DEPENDENTE" OrElse
                  tpchar = "TELEFONE DO DEPENDENTE" OrElse
                  tpchar = "CPF\CNPJ DO DEPENDENTE" OrElse
                  tpchar = "GRUPO DO DEPENDENTE" OrElse
                  tpchar = "SETOR DO DEPENDENTE" OrElse
                  tpchar = "DESCRIÇÃO DO DEPENDENTE" OrElse
                  tpchar = "IDENTIFICAÇÃO" Then

                ' The content, date and time inputs are only meaningful for fixed, date and time
                ' fields, so every non-matching branch disables them.
                ConteudoTextBox.Enabled = False
                DataComboBox.Enabled = False
                HorarioComboBox.Enabled = False

                TamanhoTextBox.Enabled = True
                InicioTextBox.Enabled = True
                ZerosPanel.Enabled = False
                CasaDecimalPanel.Enabled = False

                TamanhoTextBox.Focus()

            ElseIf tpchar = "DESPREZAR LINHAS" Then

                ' Skipping lines takes only a length, so even the start position is disabled here,
                ' unlike every other branch.
                ConteudoTextBox.Enabled = False
                DataComboBox.Enabled = False
                HorarioComboBox.Enabled = False

                TamanhoTextBox.Enabled = True
                InicioTextBox.Enabled = False
                ZerosPanel.Enabled = False
                CasaDecimalPanel.Enabled = False

                TamanhoTextBox.Focus()

            ElseIf tpchar = "DATA DA COMPRA" OrElse
                tpchar = "DATA DA GERAÇÃO" OrElse
                tpchar = "DATA DO DEPENDENTE" OrElse
                tpchar = "DATA DE ADMISSÃO" Then

                ' Date fields take their format from DataComboBox and do not let the user type a
                ' length.
                ConteudoTextBox.Enabled = False
                DataComboBox.Enabled = True
                HorarioComboBox.Enabled = False

                TamanhoTextBox.Enabled = False
                If AlteracaoRadioButton.Checked = False Then TamanhoTextBox.Text = sTp.Length
                InicioTextBox.Enabled = True
                ZerosPanel.Enabled = False
                CasaDecimalPanel.Enabled = False

                DataComboBox.Focus()

            ElseIf tpchar = "HORARIO DA GERAÇÃO" Then

                ' Time fields work the same way as date fields, but use HorarioComboBox for the
                ' format.
                ConteudoTextBox.Enabled = False
                DataComboBox.Enabled = False
                HorarioComboBox.Enabled = True

                TamanhoTextBox.Enabled = False
                If AlteracaoRadioButton.Checked = False Then TamanhoTextBox.Text = sTp.Length
                InicioTextBox.Enabled = True
                ZerosPanel.Enabled = False
                CasaDecimalPanel.Enabled = False

                HorarioComboBox.Focus()

            ElseIf tpchar = "TOTAL BRUTO DA COMPRA" OrElse
       tpchar = "TOTAL DE DESCONTO" OrElse
       tpchar = "TOTAL LÍQUIDO DA COMPRA" OrElse
       tpchar = "VALOR DO LIMITE" OrElse
       tpchar = "VALOR BRUTO DA COMPRA" OrElse
       tpchar = "VALOR DO DESCONTO" OrElse
       tpchar = "VALOR LÍQUIDO DA COMPRA" Then

                ' Monetary totals and values are the only group that enables both zero padding and
                ' decimal places.
                ConteudoTextBox.Enabled = False
                DataComboBox.Enabled = False
                HorarioComboBox.Enabled = False

                TamanhoTextBox.Enabled = True
                InicioTextBox.Enabled = True
                ZerosPanel.Enabled = True
                CasaDecimalPanel.Enabled = True

                TamanhoTextBox.Focus()


            ElseIf tpchar = "TOTAL DE REGISTRO" OrElse
                   tpchar = "TOTAL DA LINHA" OrElse
                   tpchar = "CÓDIGO DO DEPENDENTE" OrElse
                   tpchar = "NÚMERO DO REGISTRO" OrElse
                   tpchar = "NÚMERO DA LINHA" OrElse
                   tpchar = "NÚMERO DA VENDA" Then

                ' Counters and codes may be zero-padded but take no decimals. "CÓDIGO DO
                ' DEPENDENTE" is in this group even though tipo gives it the code "c" rather than
                ' "n".
                ConteudoTextBox.Enabled = False
                DataComboBox.Enabled = False
                HorarioComboBox.Enabled = False

                TamanhoTextBox.Enabled = True
                InicioTextBox.Enabled = True
                ZerosPanel.Enabled = True
                CasaDecimalPanel.Enabled = False

                TamanhoTextBox.Focus()

            ElseIf tpchar = "CAMPO FIXO" Then

                ' A fixed field takes its literal text from ConteudoTextBox, so that box gets
                ' focus and the length is not typed.
                ConteudoTextBox.Enabled = True
                DataComboBox.Enabled = False
                HorarioComboBox.Enabled = False

                TamanhoTextBox.Enabled = False
                If AlteracaoRadioButton.Checked = False Then TamanhoTextBox.Text = sTp.Length
                InicioTextBox.Enabled = True
                ZerosPanel.Enabled = False
                CasaDecimalPanel.Enabled = False

                ConteudoTextBox.Focus()

            End If


            ' Outside alteration mode all five inputs are blanked after the branch, so a newly
            ' chosen field never keeps text from the previous one. In alteration mode the loaded
            ' values are left in place.
            If AlteracaoRadioButton.Checked = False Then
                ConteudoTextBox.Text = String.Empty
                DataComboBox.Text = String.Empty
                HorarioComboBox.Text = String.Empty
                TamanhoTextBox.Text = String.Empty
                InicioTextBox.Text = String.Empty
            End If
        Catch ex As Exception
            ' Rethrows with "TerceiraFase" and a line break in front of the original message. The
            ' caller's message box then shows where the failure came from.
            Throw New Exception("TerceiraFase" & vbNewLine & ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Maps a field name to a one-character code returned through the ByRef tp. Callers pass sTp,
    ''' so the code ends up in the shared field.
    ''' </summary>
    Private Sub tipo(texto As String, ByRef tp As String)
        Try
            ' The groups here do not match terceirafase's groups exactly. For example, "CEP DO
            ' DEPENDENTE" is treated as free text there but gets "n" here, and "ESTADO DO
            ' DEPENDENTE" gets "c".
            If (texto = "TOTAL BRUTO DA COMPRA" OrElse
                texto = "TOTAL DE DESCONTO" OrElse
                texto = "TOTAL LÍQUIDO DA COMPRA" OrElse
                texto = "VALOR DO LIMITE" OrElse
                texto = "VALOR BRUTO DA COMPRA" OrElse
                texto = "VALOR DO DESCONTO" OrElse
                texto = "VALOR LÍQUIDO DA COMPRA") Then
                tp = "9"
            ElseIf (texto = "TOTAL DE REGISTRO" OrElse
                    texto = "TOTAL DA LINHA" OrElse
                    texto = "CEP DO DEPENDENTE" OrElse
                    texto = "TELEFONE DO DEPENDENTE" OrElse
                    texto = "CPF\CNPJ DO DEPENDENTE" OrElse
                    texto = "NÚMERO DO REGISTRO" OrElse
                    texto = "NÚMERO DA LINHA" OrElse
                    texto = "NÚMERO DA VENDA") Then
                tp = "n"
            ElseIf (texto = "DATA DA COMPRA" OrElse
                    texto = "DATA DA GERAÇÃO" OrElse
                    texto = "DATA DO DEPENDENTE" OrElse
                    texto = "DATA DE ADMISSÃO") Then
                tp = "d"
            ElseIf (texto = "OBSERVAÇÃO" OrElse
                    texto = "ENDEREÇO DO DEPENDENTE" OrElse
                    texto = "MUNICÍPIO DO DEPENDENTE" OrElse
                    texto = "DESCRIÇÃO DO DEPENDENTE") Then
                tp = "S"
            ElseIf (texto = "CÓDIGO DO DEPENDENTE" OrElse
                   texto = "ESTADO DO DEPENDENTE" OrElse
                   texto = "SETOR DO DEPENDENTE") Then
                tp = "c"
            ElseIf texto = "HORARIO DA GERAÇÃO" Then
                tp = "h"
            Else
                ' Any unlisted name, including "CAMPO FIXO", "IDENTIFICAÇÃO" and "DESPREZAR
                ' LINHAS", gets a single space rather than an empty string.
                tp = " "
            End If
        Catch ex As Exception
            Throw New Exception("Tipo" & vbNewLine & ex.Message)
        End Try

    End Sub

#End Region

#Region "Timer"
    ''' <summary>
    ''' Calls the helper once, passing the window handle as an Integer.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' The timer is turned off before the call, so a slow call cannot be re-entered by the next
        ' tick.
        Timer1.Enabled = False

        Try
            Auxiliares.Publicas.objAUX.WinTop000(CInt(Me.Handle))
        Catch EX As Exception
            ' On failure the timer is switched back on, so the call is retried on each tick until
            ' one succeeds. The exception itself is discarded.
            Timer1.Enabled = True
        End Try
    End Sub
#End Region

#Region "Keydown"
    ''' <summary>
    ''' Enter or Space on the alteration option loads the chosen section's field names into
    ''' CamposListBox for editing.
    ''' </summary>
    Private Sub alteracaoradiobutton_keydown(sender As Object, e As KeyEventArgs) Handles AlteracaoRadioButton.KeyDown
        Dim i As Integer
        Dim j As Integer = 0
        Dim s As New String("")

        Try
            ' sExistente is set on every key press, before the OpcaoPanel check, even when the key
            ' is neither Enter nor Space.
            sExistente = "ALTERACAO"

            If OpcaoPanel.Enabled = True Then


                Select Case e.KeyValue

                    Case Keys.Enter
                        ConsultaRadioButton.Checked = False
                        AlteracaoRadioButton.Checked = True
                        InclusaoRadioButton.Checked = False

                        ' sCampo keeps its previous value if none of the three section buttons is
                        ' checked.
                        sSecao = ""
                        If CorpoRadioButton.Checked = True Then
                            sCampo = "CORPO"
                        ElseIf RodapeRadioButton.Checked = True Then
                            sCampo = "RODAPE"
                        ElseIf CabecalhoRadioButton.Checked = True Then
                            sCampo = "CABECALHO"
                        End If
                        ' Builds the section name from the trimmed number, the direction and the
                        ' section. For example, " 12 " with output and body checked gives
                        ' "12-SAIDA-CORPO".
                        sSecao = Trim(NumeroLabel.Text) & "-" & IIf(SaidaRadioButton.Checked = True, "SAIDA", "ENTRADA") & "-" & sCampo
                        ' objini.oldLerSecao receives the section name together with consu and
                        ' arq. The loops below then read the section's entries from consu.
                        objini.oldLerSecao(sSecao, consu, arq, True)
                        ' exist tells Camposlistbox_keydown that a section has been loaded.
                        exist = True

                        ' Clearing first means a repeated key press rebuilds the list instead of
                        ' appending duplicates.
                        CamposListBox.Items.Clear()
                        If Me.SaidaRadioButton.Checked = True Then
                            For i = 0 To consu.Count - 3

                                ' Copies characters until the first "|", so s holds only the part
                                ' of the entry before the separator.
                                For j = 0 To consu(i).ToString.Length - 1
                                    If consu(i).ToString.Substring(j, 1) = "|" Then
                                        Exit For
                                    End If
                                    s = s & consu(i).ToString.Substring(j, 1)
                                Next
                                ' Drops the first three characters of that part. For example,
                                ' "ABCDEF|xyz" becomes "ABCDEF" and then "DEF". A part shorter
                                ' than three characters makes Substring throw, and the message box
                                ' below reports it.
                                s = s.Substring(3, s.Length - 3).ToString
                                CamposListBox.Items.Add(s)
                                s = String.Empty
                                j = 0
                            Next
                        Else
                            For i = 0 To consu.Count - 2
                                For j = 0 To consu(i).ToString.Length - 1
                                    If consu(i).ToString.Substring(j, 1) = "|" Then
                                        Exit For
                                    End If
                                    s = s & consu(i).ToString.Substring(j, 1)
                                Next
                                s = s.Substring(3, s.Length - 3).ToString
                                CamposListBox.Items.Add(s)
                                s = String.Empty
                                j = 0
                            Next
                        End If
                        CamposListBox.Enabled = True
                        CamposListBox.Focus()
                        ' Selects the first name so the user can press Enter at once. If the list
                        ' is empty, SetSelected(0) throws and the error box is shown.
                        CamposListBox.SetSelected(0, True)
                        ' Suppressing the key stops Enter from also acting on the radio button.
                        ' The Space branch below does not suppress the key.
                        e.SuppressKeyPress = True
                    ' Space repeats the Enter handling line for line, so a change to one branch
                    ' has to be copied into the other.
                    Case Keys.Space

                        ConsultaRadioButton.Checked = False
                        AlteracaoRadioButton.Checked = True
                        InclusaoRadioButton.Checked = False

                        sSecao = ""
                        If CorpoRadioButton.Checked = True Then
                            sCampo = "CORPO"
                        ElseIf RodapeRadioButton.Checked = True Then
                            sCampo = "RODAPE"
                        ElseIf CabecalhoRadioButton.Checked = True Then
                            sCampo = "CABECALHO"
                        End If
                        sSecao = Trim(NumeroLabel.Text) & "-" & IIf(SaidaRadioButton.Checked = True, "SAIDA", "ENTRADA") & "-" & sCampo
                        objini.oldLerSecao(sSecao, consu, arq, True)
                        exist = True


                        CamposListBox.Items.Clear()
                        If Me.SaidaRadioButton.Checked = True Then
                            For i = 0 To consu.Count - 3

                                For j = 0 To consu(i).ToString.Length - 1
                                    If consu(i).ToString.Substring(j, 1) = "|" Then
                                        Exit For
                                    End If
                                    s = s & consu(i).ToString.Substring(j, 1)
                                Next
                                s = s.Substring(3, s.Length - 3).ToString
                                CamposListBox.Items.Add(s)
                                s = String.Empty
                                j = 0
                            Next
                        Else
                            For i = 0 To consu.Count - 2
                                For j = 0 To consu(i).ToString.Length - 1
                                    If consu(i).ToString.Substring(j, 1) = "|" Then
                                        Exit For
                                    End If
                                    s = s & consu(i).ToString.Substring(j, 1)
                                Next
                                s = s.Substring(3, s.Length - 3).ToString
                                CamposListBox.Items.Add(s)
                                s = String.Empty
                                j = 0
                            Next
                        End If
                        CamposListBox.Enabled = True
                        CamposListBox.Focus()
                        CamposListBox.SetSelected(0, True)
                End Select
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro alteracaoradiobutton_keydown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus on from the file name box, but only once it holds text. Which control
    ''' comes next depends on whether TabelaPanel is enabled.
    ''' </summary>
    Private Sub arquivotextbox_keyDown(sender As Object, e As KeyEventArgs) Handles ArquivoTextBox.KeyDown
        Select Case e.KeyValue
            Case Keys.Enter
                If TabelaPanel.Enabled = True AndAlso ArquivoTextBox.Text.ToString <> "" Then
                    RespostasimRadioButton.Focus()
                ElseIf TabelaPanel.Enabled = False AndAlso ArquivoTextBox.Text.ToString <> "" Then
                    CorpoRadioButton.Focus()
                ElseIf ArquivoTextBox.Text.ToString = "" Then
                    ArquivoTextBox.Focus()
                End If
                ' Suppressed on every Enter, including the empty-text case where focus stays, so
                ' the key causes no beep or other default action.
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' Enter or Space checks the header option and clears the body and footer options, then either
    ''' opens the option panel or calls cabecalho().
    ''' </summary>
    Private Sub cabecalhoradiobutton_keydown(sender As Object, e As KeyEventArgs) Handles CabecalhoRadioButton.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    If CorpoRadioButton.Checked = True Or RodapeRadioButton.Checked = True Then
                        CorpoRadioButton.Checked = False
                        CabecalhoRadioButton.Checked = True
                        RodapeRadioButton.Checked = False
                    Else
                        CabecalhoRadioButton.Checked = True
                    End If

                    ' If CabecalhoTextBox already has text, the option panel is enabled and
                    ' consultation is preselected. If it is empty, cabecalho() is called instead.
                    Select Case CabecalhoTextBox.Text
                        Case Is <> String.Empty
                            OpcaoPanel.Enabled = True
                            ConsultaRadioButton.Select()
                            ' Only the header handler sets sfase. The body handler does the same
                            ' steps without it.
                            sfase = True
                        Case String.Empty
                            cabecalho()
                    End Select
                    e.SuppressKeyPress = True
                Case Keys.Space
                    If CorpoRadioButton.Checked = True Or RodapeRadioButton.Checked = True Then
                        CorpoRadioButton.Checked = False
                        CabecalhoRadioButton.Checked = True
                        RodapeRadioButton.Checked = False
                    Else
                        CabecalhoRadioButton.Checked = True
                    End If

                    Select Case CabecalhoTextBox.Text
                        Case Is <> String.Empty
                            OpcaoPanel.Enabled = True
                            ConsultaRadioButton.Select()
                            sfase = True
                        Case String.Empty
                            cabecalho()
                    End Select
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Cabecalhoradiobutton_keydown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enter on a field name stores its position in indice, then configures the entry controls and
    ''' the type code for that field.
    ''' </summary>
    Private Sub Camposlistbox_keydown(sender As Object, e As KeyEventArgs) Handles CamposListBox.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    ' The alteration branch and the final Else run the same steps. Only a loaded
                    ' section in consultation mode takes the other path.
                    If exist = True AndAlso (AlteracaoRadioButton.Checked = True AndAlso AlteracaoRadioButton.Enabled = True) Then
                        ' sTp is cleared before terceirafase runs, so terceirafase sees an empty
                        ' sTp. tipo then fills it in afterwards.
                        sTp = String.Empty
                        ' SelectedIndex is -1 when nothing is selected, and Items(-1) then throws
                        ' into the error box.
                        indice = CamposListBox.SelectedIndex
                        terceirafase(CamposListBox.Items(indice).ToString)
                        tipo(CamposListBox.Items(indice).ToString, sTp)
                        ' Disabling the list locks in the choice while the entry controls are
                        ' being filled.
                        CamposListBox.Enabled = False
                    ElseIf exist = True AndAlso (ConsultaRadioButton.Checked = True AndAlso ConsultaRadioButton.Enabled = True) Then
                        ' Exit Try leaves before SuppressKeyPress, so in consultation mode the
                        ' Enter key keeps its default handling and nothing is configured.
                        Exit Try
                    Else
                        sTp = String.Empty
                        indice = CamposListBox.SelectedIndex
                        terceirafase(CamposListBox.Items(indice).ToString)
                        tipo(CamposListBox.Items(indice).ToString, sTp)
                        CamposListBox.Enabled = False
                    End If

                    e.SuppressKeyPress = True
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Camposlistbox_keydown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Body-section counterpart of the header handler. It checks the body option, clears the other
    ''' two, then either opens the option panel or calls corpo().
    ''' </summary>
    Private Sub corporadiobutton_keydown(sender As Object, e As KeyEventArgs) Handles CorpoRadioButton.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    If CabecalhoRadioButton.Checked = True Or RodapeRadioButton.Checked = True Then
                        CorpoRadioButton.Checked = True
                        CabecalhoRadioButton.Checked = False
                        RodapeRadioButton.Checked = False
                    Else
                        CorpoRadioButton.Checked = True
                    End If

                    ' If CorpoTextBox has text, the option panel is enabled with consultation
                    ' preselected. If it is empty, corpo() is called.
                    Select Case CorpoTextBox.Text
                        Case Is <> String.Empty
                            OpcaoPanel.Enabled = True
                            ConsultaRadioButton.Select()
                        Case String.Empty
                            corpo()
                    End Select
                    e.SuppressKeyPress = True
                Case Keys.Space
                    If CabecalhoRadioButton.Checked = True Or RodapeRadioButton.Checked = True Then
                        CorpoRadioButton.Checked = True
                        CabecalhoRadioButton.Checked = False
                        RodapeRadioButton.Checked = False
                    Else
                        CorpoRadioButton.Checked = True
                    End If

                    Select Case CorpoTextBox.Text
                        Case Is <> String.Empty
                            OpcaoPanel.Enabled = True
                            ConsultaRadioButton.Select()
                        Case String.Empty
                            corpo()
                    End Select
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Corporadiobutton_keydown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

End Class
