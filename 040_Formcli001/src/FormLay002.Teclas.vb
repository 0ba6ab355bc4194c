' Keyboard handlers for a form that builds field layouts. Enter and Space on the radio buttons
' drive a step-by-step flow: the user picks a section, which is the NumeroLabel number, SAIDA or
' ENTRADA, and CORPO, CABECALHO or RODAPE. It is read through objini.oldLerSecao into consu, its
' field names fill CamposListBox, and the user types a start column in InicioTextBox. The user
' then answers the zero-fill and decimal-separator questions. The handlers pass values between
' steps only through form-level state (sSecao, sCampo, sExistente, exist, consu, svalores, indice,
' sConteudo), so the order in which focus moves between controls matters. F4, F6, F9 and F12 are
' routed to their button click handlers.
Partial Public Class FormLay002
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills CamposListBox with the field names of the chosen section, then hands focus to the list
    ''' with its first entry selected. The Enter and Space branches run the same steps; only one
    ''' runs per key press, so i and p start at zero each time.
    ''' </summary>
    Private Sub consultaradiobutton_keydown(sender As Object, e As KeyEventArgs) Handles ConsultaRadioButton.KeyDown
        Dim i, p As Integer
        ' This svalores is local and shadows the form-level svalores that InicioTextBox_keydown
        ' and naoradiobutton_keydown read.
        Dim svalores As String = New String("")
        i = 0
        p = 0
        Try
            ' sExistente is set on every key press, including keys that match neither case below.
            sExistente = "CONSULTA"
            ' Keys are ignored while OpcaoPanel is disabled.
            If OpcaoPanel.Enabled = True Then
                Select Case e.KeyValue
                    Case Keys.Enter
                        ConsultaRadioButton.Checked = True
                        AlteracaoRadioButton.Checked = False
                        InclusaoRadioButton.Checked = False
                        ' If none of the three section buttons is checked, sCampo keeps the value
                        ' from an earlier call.
                        sSecao = ""
                        If CorpoRadioButton.Checked = True Then
                            sCampo = "CORPO"
                        ElseIf RodapeRadioButton.Checked = True Then
                            sCampo = "RODAPE"
                        ElseIf CabecalhoRadioButton.Checked = True Then
                            sCampo = "CABECALHO"
                        End If
                        ' Example: NumeroLabel " 3 " with Saida and Corpo checked gives the
                        ' section name "3-SAIDA-CORPO".
                        sSecao = Trim(NumeroLabel.Text) & "-" & IIf(SaidaRadioButton.Checked = True, "SAIDA", "ENTRADA") & "-" & sCampo
                        ' consu is refilled from the section of arq, and each entry is then read
                        ' as text up to its first "|".
                        objini.oldLerSecao(sSecao, consu, arq, True)
                        exist = True
                        CamposListBox.Items.Clear()
                        If SaidaRadioButton.Checked = True Then
                            ' For SAIDA the last two entries of consu are not listed; the ENTRADA
                            ' branch below leaves out only the last one.
                            Do While i < consu.Count - 2
                                ' Copies characters until the first "|" or the end of the entry.
                                Do While p < consu(i).ToString.Length
                                    If consu(i).ToString.Substring(p, 1) = "|" Then
                                        Exit Do
                                    End If
                                    svalores = svalores & consu(i).ToString.Substring(p, 1)
                                    p = p + 1
                                Loop
                                ' Drops the first three characters of the copied name. Example:
                                ' "01-CODIGO|TAMANHO=5|" is copied as "01-CODIGO" and listed as
                                ' "CODIGO". A copied name shorter than three characters raises
                                ' here, and the Catch shows the message.
                                svalores = svalores.Substring(3, svalores.Length - 3).ToString
                                CamposListBox.Items.Add(svalores)
                                svalores = String.Empty
                                i = i + 1
                                ' p must go back to zero so the next entry is scanned from its
                                ' first character.
                                p = 0
                            Loop
                        Else
                            Do While i < consu.Count - 1
                                Do While p < consu(i).ToString.Length
                                    If consu(i).ToString.Substring(p, 1) = "|" Then
                                        Exit Do
                                    End If
                                    svalores = svalores & consu(i).ToString.Substring(p, 1)
                                    p = p + 1
                                Loop
                                svalores = svalores.Substring(3, svalores.Length - 3).ToString
                                CamposListBox.Items.Add(svalores)
                                svalores = String.Empty
                                i = i + 1
                                p = 0
                            Loop
                        End If
                        CamposListBox.Enabled = True
                        CamposListBox.Focus()
                        ' Selecting index 0 raises when nothing was listed, and that error is
                        ' shown by the Catch.
                        CamposListBox.SetSelected(0, True)
                    ' Same steps as the Enter case. Space does not set SuppressKeyPress, so the
                    ' radio button still gets its normal Space handling.
                    Case Keys.Space
                        ConsultaRadioButton.Checked = True
                        AlteracaoRadioButton.Checked = False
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
                        If SaidaRadioButton.Checked = True Then
                            Do While i < consu.Count - 2
                                Do While p < consu(i).ToString.Length
                                    If consu(i).ToString.Substring(p, 1) = "|" Then
                                        Exit Do
                                    End If
                                    svalores = svalores & consu(i).ToString.Substring(p, 1)
                                    p = p + 1
                                Loop
                                svalores = svalores.Substring(3, svalores.Length - 3).ToString
                                CamposListBox.Items.Add(svalores)
                                svalores = String.Empty
                                i = i + 1
                                p = 0
                            Loop
                        Else
                            Do While i < consu.Count - 1
                                Do While p < consu(i).ToString.Length
                                    If consu(i).ToString.Substring(p, 1) = "|" Then
                                        Exit Do
                                    End If
                                    svalores = svalores & consu(i).ToString.Substring(p, 1)
                                    p = p + 1
                                Loop
                                svalores = svalores.Substring(3, svalores.Length - 3).ToString
                                CamposListBox.Items.Add(svalores)
                                svalores = String.Empty
                                i = i + 1
                                p = 0
                            Loop
                        End If
                        CamposListBox.Enabled = True
                        CamposListBox.Focus()
                        CamposListBox.SetSelected(0, True)
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro consultaradiobutton_keydown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Enter moves to InicioTextBox only when some content was typed; otherwise focus stays here.
    ''' Handled stops the carriage return from reaching the text box.
    ''' </summary>
    Private Sub conteudotextbox_keypress(sender As Object, e As KeyPressEventArgs) Handles ConteudoTextBox.KeyPress
        Select Case e.KeyChar
            Case Chr(13)
                If ConteudoTextBox.Text <> String.Empty Then
                    InicioTextBox.Focus()
                Else
                    ConteudoTextBox.Focus()
                End If
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Same rule as the content box: an empty date keeps focus on DataComboBox, and
    ''' SuppressKeyPress stops the Enter from reaching the control.
    ''' </summary>
    Private Sub datacombobox_keypdown(sender As Object, e As KeyEventArgs) Handles DataComboBox.KeyDown
        Select Case e.KeyValue
            Case Keys.Enter
                If DataComboBox.Text <> String.Empty Then
                    InicioTextBox.Focus()
                Else
                    DataComboBox.Focus()
                End If
                e.SuppressKeyPress = True
        End Select
    End Sub
    ''' <summary>
    ''' Enter leaves for ArquivoTextBox only when the drive box is both filled and enabled.
    ''' </summary>
    Private Sub drivetextbox_keydown(sender As Object, e As KeyEventArgs) Handles DriveTextBox.KeyDown
        Select Case e.KeyValue
            Case Keys.Enter
                If DriveTextBox.Text <> String.Empty AndAlso DriveTextBox.Enabled = True Then
                    ArquivoTextBox.Focus()
                Else
                    DriveTextBox.Focus()
                End If
                e.SuppressKeyPress = True
        End Select
    End Sub
    ''' <summary>
    ''' Digits are discarded. A letter replaces the whole text, so the drive is always a single
    ''' letter, and focus jumps to ArquivoTextBox. Any other key is passed through, and focus moves
    ''' only if a drive is already present.
    ''' </summary>
    Private Sub drivetextbox_keypress(sender As Object, e As KeyPressEventArgs) Handles DriveTextBox.KeyPress
        If Char.IsNumber(e.KeyChar) Then
            e.Handled = True
        ElseIf Char.IsLetter(e.KeyChar) Then
            DriveTextBox.Text = e.KeyChar
            e.Handled = True
            ArquivoTextBox.Focus()
        Else
            If DriveTextBox.Text <> String.Empty Then
                ArquivoTextBox.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Switching to ENTRADA clears the form with limpaform before Entrada is checked, then calls
    ''' entrada() to set the form up for that direction.
    ''' </summary>
    Private Sub entradaradiobutton_keydown(sender As Object, e As KeyEventArgs) Handles EntradaRadioButton.KeyDown
        Select Case e.KeyValue
            Case Keys.Enter
                If SaidaRadioButton.Checked = True Then
                    SaidaRadioButton.Checked = False
                    limpaform()
                    EntradaRadioButton.Checked = True
                Else
                    limpaform()
                    EntradaRadioButton.Checked = True
                End If
                entrada()
                e.SuppressKeyPress = True
            Case Keys.Space
                If SaidaRadioButton.Checked = True Then
                    SaidaRadioButton.Checked = False
                    limpaform()
                    EntradaRadioButton.Checked = True
                Else
                    limpaform()
                    EntradaRadioButton.Checked = True
                End If
                entrada()
        End Select
    End Sub
    ''' <summary>
    ''' Function keys call the matching button click handlers directly, with an empty EventArgs, so
    ''' the keys and the buttons share the same code.
    ''' </summary>
    Private Sub Formlay002_keydown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        'Tabela de funções de teclas no programa
        Dim voidc As EventArgs = New EventArgs()
        Try
            Select Case e.KeyValue
                Case Keys.F9
                    F9Button_Click(F9Button, voidc)
                Case Keys.F12
                    F12Button_Click(F12Button, voidc)
                Case Keys.F4
                    F4Button_Click(F4Button, voidc)
                Case Keys.F6
                    F6Button_Click(F6Button, voidc)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub FormLay002_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Replacing KeyChar turns every typed letter to upper case before the target control
            ' gets it. The field names compared in other handlers are upper case.
            e.KeyChar = Char.ToUpper(e.KeyChar)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormLay002_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Same Enter rule as DataComboBox, applied to the time value.
    ''' </summary>
    Private Sub horariocombobox_keypdown(sender As Object, e As KeyEventArgs) Handles HorarioComboBox.KeyDown
        Select Case e.KeyValue
            Case Keys.Enter
                If HorarioComboBox.Text <> String.Empty Then
                    InicioTextBox.Focus()
                Else
                    HorarioComboBox.Focus()
                End If
                e.SuppressKeyPress = True
        End Select
    End Sub
    ''' <summary>
    ''' Loads the current section into consu and opens the editor for the checked part (corpo,
    ''' cabecalho or rodape).
    ''' </summary>
    Private Sub inclusaoradiobutton_keydown(sender As Object, e As KeyEventArgs) Handles InclusaoRadioButton.KeyDown
        Try
            sExistente = "INCLUSAO"
            Select Case e.KeyValue
                Case Keys.Enter
                    ConsultaRadioButton.Checked = False
                    AlteracaoRadioButton.Checked = False
                    InclusaoRadioButton.Checked = True
                    ' sCampo is not recalculated here, so the section name uses whatever sCampo an
                    ' earlier handler left.
                    sSecao = Trim(NumeroLabel.Text) & "-" & IIf(SaidaRadioButton.Checked = True, "SAIDA", "ENTRADA") & "-" & sCampo
                    objini.oldLerSecao(sSecao, consu, arq, True)
                    exist = True
                    If CorpoRadioButton.Checked = True Then
                        corpo()
                    ElseIf CabecalhoRadioButton.Checked = True Then
                        cabecalho()
                    ElseIf RodapeRadioButton.Checked = True Then
                        rodape()
                    End If
                    e.SuppressKeyPress = True
                Case Keys.Space
                    ConsultaRadioButton.Checked = False
                    AlteracaoRadioButton.Checked = False
                    InclusaoRadioButton.Checked = True
                    sSecao = Trim(NumeroLabel.Text) & "-" & IIf(SaidaRadioButton.Checked = True, "SAIDA", "ENTRADA") & "-" & sCampo
                    objini.oldLerSecao(sSecao, consu, arq, True)
                    exist = True
                    If CorpoRadioButton.Checked = True Then
                        corpo()
                    ElseIf CabecalhoRadioButton.Checked = True Then
                        cabecalho()
                    ElseIf RodapeRadioButton.Checked = True Then
                        rodape()
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro inclusaoradiobutton_keydown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Enter places the selected field at the column typed in InicioTextBox. The line for the
    ''' checked section is padded with spaces up to that column. The value is added and its record
    ''' text is built, then focus moves to the next question, or the record is saved.
    ''' </summary>
    Public Sub InicioTextBox_keydown(sender As Object, e As KeyEventArgs) Handles InicioTextBox.KeyDown
        Dim linhas, total As Integer
        linhas = 0
        total = 0
        Try
            'Se o conteudo do Inicio for maior que o tamanho da linha
            If CabecalhoRadioButton.Checked = True Then
                ' linhas is the current length of the line for the checked section, which is also
                ' the first free zero-based column.
                linhas = CabecalhoTextBox.Text.Length
            ElseIf CorpoRadioButton.Checked = True Then
                linhas = CorpoTextBox.Text.Length
            ElseIf RodapeRadioButton.Checked = True Then
                linhas = RodapeTextBox.Text.Length
            End If
            Select Case e.KeyValue
                Case Keys.Enter
                    ' The start must be at or past the end of the line, or the line must be empty,
                    ' and the form must not be in alteration mode. Example: line length 10 accepts
                    ' Inicio 10 or more, while Inicio 5 is rejected. Val reads only a leading
                    ' number, so non-numeric text counts as 0.
                    If (Val(InicioTextBox.Text) > (linhas - 1) Or linhas = 0) AndAlso AlteracaoRadioButton.Checked = False Then
                        ' The form-level svalores takes the field name at indice.
                        ' naoradiobutton_keydown later reads it to pick its case.
                        svalores = CamposListBox.Items.Item(indice).ToString
                        ' Example: line length 10 and Inicio 15 give total 5, so five spaces are
                        ' appended and the field starts at column 15. With Inicio 10, total is 0
                        ' and nothing is padded.
                        total = Val(InicioTextBox.Text) - linhas
                        While total > 0
                            total = total - 1
                            If CorpoRadioButton.Checked = True Then
                                CorpoTextBox.Text = CorpoTextBox.Text + " "
                            ElseIf CabecalhoRadioButton.Checked = True Then
                                CabecalhoTextBox.Text = CabecalhoTextBox.Text + " "
                            ElseIf RodapeRadioButton.Checked = True Then
                                RodapeTextBox.Text = RodapeTextBox.Text + " "
                            End If
                        End While
                        ' These names only reserve space. preenchetext receives sTp and the size,
                        ' and the record holds just the size and start.
                        If svalores = "OBSERVAÇÃO" Or
                        svalores = "ENDEREÇO DO DEPENDENTE" Or
                        svalores = "MUNICÍPIO DO DEPENDENTE" Or
                        svalores = "CEP DO DEPENDENTE" Or
                        svalores = "ESTADO DO DEPENDENTE" Or
                        svalores = "TELEFONE DO DEPENDENTE" Or
                        svalores = "CPF\CNPJ DO DEPENDENTE" Or
                        svalores = "GRUPO DO DEPENDENTE" Or
                        svalores = "SETOR DO DEPENDENTE" Or
                        svalores = "DESCRIÇÃO DO DEPENDENTE" Or
                        svalores = "IDENTIFICAÇÃO" Then
                            If AlteracaoRadioButton.Checked <> True Then
                                Call preenchetext(sTp, Val(TamanhoTextBox.Text))
                                ' Val turns empty or non-numeric boxes into 0. Example: Tamanho
                                ' "8" and Inicio "15" give "TAMANHO=8|INICIO=15|".
                                sConteudo = "TAMANHO=" & Val(TamanhoTextBox.Text) & "|INICIO=" & Val(InicioTextBox.Text) & "|"
                            Else
                                sSecao = Trim(NumeroLabel.Text) & "-" & IIf(SaidaRadioButton.Checked = True, "SAIDA", "ENTRADA") & "-" & sCampo
                                Call alteracao(sSecao, svalores, indice)
                                Call desativa()
                                CamposListBox.Enabled = True
                                CamposListBox.Focus()
                                Exit Sub
                            End If
                        ElseIf svalores = "DATA DA GERAÇÃO" OrElse
                        svalores = "DATA DA COMPRA" OrElse
                        svalores = "DATA DO DEPENDENTE" OrElse
                        svalores = "DATA DE ADMISSÃO" OrElse
                        svalores = "CAMPO FIXO" OrElse
                        svalores = "HORARIO DA GERAÇÃO" Then
                            If AlteracaoRadioButton.Checked <> True Then
                                ' A fixed field appends the trimmed text of ConteudoTextBox to the
                                ' line, and the record also keeps that text under CAMPO FIXO.
                                If svalores = "CAMPO FIXO" Then
                                    If CorpoRadioButton.Checked = True Then
                                        CorpoTextBox.Text += Trim(ConteudoTextBox.Text)
                                    ElseIf CabecalhoRadioButton.Checked = True Then
                                        CabecalhoTextBox.Text += Trim(ConteudoTextBox.Text)
                                    ElseIf RodapeRadioButton.Checked = True Then
                                        RodapeTextBox.Text += Trim(ConteudoTextBox.Text)
                                    End If
                                    sConteudo = "TAMANHO=" & Val(TamanhoTextBox.Text) & "|INICIO=" & Val(InicioTextBox.Text) & "|CAMPO FIXO=" & Trim(ConteudoTextBox.Text) & "|"
                                ElseIf svalores = "HORARIO DA GERAÇÃO" Then
                                    If CorpoRadioButton.Checked = True Then
                                        CorpoTextBox.Text += Trim(HorarioComboBox.Text)
                                    ElseIf CabecalhoRadioButton.Checked = True Then
                                        CabecalhoTextBox.Text += Trim(HorarioComboBox.Text)
                                    ElseIf RodapeRadioButton.Checked = True Then
                                        RodapeTextBox.Text += Trim(HorarioComboBox.Text)
                                    End If
                                    sConteudo = "TAMANHO=" & Val(TamanhoTextBox.Text) & "|INICIO=" & Val(InicioTextBox.Text) & "|DATA=" & Trim(HorarioComboBox.Text) & "|"
                                Else
                                    If CorpoRadioButton.Checked = True Then
                                        CorpoTextBox.Text += Trim(DataComboBox.Text)
                                    ElseIf CabecalhoRadioButton.Checked = True Then
                                        CabecalhoTextBox.Text += Trim(DataComboBox.Text)
                                    ElseIf RodapeRadioButton.Checked = True Then
                                        RodapeTextBox.Text += Trim(DataComboBox.Text)
                                    End If
                                    sConteudo = "TAMANHO=" & Val(TamanhoTextBox.Text) & "|INICIO=" & Val(InicioTextBox.Text) & "|DATA=" & Trim(DataComboBox.Text) & "|"
                                End If
                            Else
                                Call alteracao(sSecao, sCampo, indice)
                                Call desativa()
                                CamposListBox.Enabled = True
                                CamposListBox.Focus()
                                Exit Sub
                            End If
                        End If
                        ' Names outside both lists leave sConteudo as it was before this key
                        ' press. When the zero-fill panel is enabled, focus goes to
                        ' SimRadioButton. When only the decimal panel is enabled, focus goes to
                        ' NadaRadioButton. This handler calls grava only when neither panel is
                        ' enabled.
                        If ZerosPanel.Enabled = True Then
                            SimRadioButton.Select()
                        ElseIf ZerosPanel.Enabled = False And CasaDecimalPanel.Enabled = True Then
                            NadaRadioButton.Select()
                        Else
                            ' The section name is rebuilt just before saving, so it matches the
                            ' Saida/Entrada choice and sCampo at this moment.
                            sSecao = Trim(NumeroLabel.Text) & "-" & IIf(SaidaRadioButton.Checked = True, "SAIDA", "ENTRADA") & "-" & sCampo
                            Call grava(sConteudo, sSecao, svalores, sChaves)
                        End If
                        e.SuppressKeyPress = True
                    Else
                        ' In alteration mode the start check is skipped. The change goes through
                        ' alteracao, the inputs are turned off with desativa, and focus goes back
                        ' to the field list.
                        If AlteracaoRadioButton.Checked = True Then
                            Call alteracao(sSecao, sCampo, indice)
                            Call desativa()
                            CamposListBox.Enabled = True
                            CamposListBox.Focus()
                        Else
                            MessageBox.Show(Me, "Início inválido", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            InicioTextBox.Focus()
                        End If
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro InicioTextbox_Keydown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Letters are discarded, so only digits, control keys and other characters reach the start
    ''' box.
    ''' </summary>
    Private Sub InicioTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles InicioTextBox.KeyPress
        If Char.IsLetter(e.KeyChar) = True Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Makes Nada the only checked separator option and passes a space to casasdecimal as the
    ''' separator. Enter also suppresses the key press; Space does not.
    ''' </summary>
    Private Sub nadaradiobutton_keydown(sender As Object, e As KeyEventArgs) Handles NadaRadioButton.KeyDown
        Select Case e.KeyValue
            Case Keys.Enter
                If PontoRadioButton.Checked = True Or VirgulaRadioButton.Checked = True Then
                    NadaRadioButton.Checked = True
                    PontoRadioButton.Checked = False
                    VirgulaRadioButton.Checked = False
                Else
                    NadaRadioButton.Checked = True
                End If
                Call casasdecimal(" ")
                e.SuppressKeyPress = True
            Case Keys.Space
                If PontoRadioButton.Checked = True Or VirgulaRadioButton.Checked = True Then
                    NadaRadioButton.Checked = True
                    PontoRadioButton.Checked = False
                    VirgulaRadioButton.Checked = False
                Else
                    NadaRadioButton.Checked = True
                End If
                Call casasdecimal(" ")
        End Select
    End Sub
    ''' <summary>
    ''' Makes Nao the only checked zero-fill option, then moves to the decimal question by focusing
    ''' NadaRadioButton.
    ''' </summary>
    Private Sub naoradiobutton_keydown(sender As Object, e As KeyEventArgs) Handles NaoRadioButton.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    If SimRadioButton.Checked = True Then
                        SimRadioButton.Checked = False
                        NaoRadioButton.Checked = True
                    Else
                        NaoRadioButton.Checked = True
                    End If
                    'Zeros antes do número no campo
                    If svalores = "TOTAL DE REGISTRO" Or
                    svalores = "TOTAL DA LINHA" Or
                    svalores = "CÓDIGO DO DEPENDENTE" Or
                    svalores = "NÚMERO DO REGISTRO" Or
                    svalores = "NÚMERO DA LINHA" Or
                    svalores = "NÚMERO DA VENDA" Then
                        ' simnao("NAO") is called only for the numeric field names listed above.
                        ' Those names are matched against svalores as it was last set in
                        ' InicioTextBox_keydown.
                        Call simnao("NAO")
                    End If
                    NadaRadioButton.Focus()
                    e.SuppressKeyPress = True
                ' Same steps as Enter, but without SuppressKeyPress, so the radio button still
                ' gets its Space handling.
                Case Keys.Space
                    If SimRadioButton.Checked = True Then
                        SimRadioButton.Checked = False
                        NaoRadioButton.Checked = True
                    Else
                        NaoRadioButton.Checked = True
                    End If
                    'Zeros antes do número no campo
                    If svalores = "TOTAL DE REGISTRO" Or
                    svalores = "TOTAL DA LINHA" Or
                    svalores = "CÓDIGO DO DEPENDENTE" Or
                    svalores = "NÚMERO DO REGISTRO" Or
                    svalores = "NÚMERO DA LINHA" Or
                    svalores = "NÚMERO DA VENDA" Then
                        Call simnao("NAO")
                    End If
                    NadaRadioButton.Focus()
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro naoradiobutton_keydown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Makes Ponto the only checked separator option and passes "." to casasdecimal. Only the Enter
    ''' case suppresses the key press.
    ''' </summary>
    Private Sub pontoradiobutton_keydown(sender As Object, e As KeyEventArgs) Handles PontoRadioButton.KeyDown
        Select Case e.KeyValue
            Case Keys.Enter
                If NadaRadioButton.Checked = True Or VirgulaRadioButton.Checked = True Then
                    NadaRadioButton.Checked = False
                    PontoRadioButton.Checked = True
                    VirgulaRadioButton.Checked = False
                Else
                    PontoRadioButton.Checked = True
                End If
                Call casasdecimal(".")
                e.SuppressKeyPress = True
            Case Keys.Space
                If NadaRadioButton.Checked = True Or VirgulaRadioButton.Checked = True Then
                    NadaRadioButton.Checked = False
                    PontoRadioButton.Checked = True
                    VirgulaRadioButton.Checked = False
                Else
                    PontoRadioButton.Checked = True
                End If
                Call casasdecimal(".")
        End Select
    End Sub
End Class
