' Handles the function-key buttons and focus events of a form that defines text-file layouts. Each
' layout is split into CORPO, CABECALHO and RODAPE parts and stored through objini as sections and
' keys, under section names of the form number-SAIDA-part or number-ENTRADA-part. F6 deletes all
' three sections of the current layout. F9 steps back one level of the pfase/sfase/tfase flags, or
' closes the form when none is set. F12 saves the external-file parameter to the database and
' rewrites the section of the current part from the shared armazena list, then adds the part's own
' key. Mouse clicks reuse the KeyDown handlers, and the focus handlers keep required fields filled
' and derive Inicio and Tamanho from the text built so far.
Imports System.Data.SqlClient
Imports Conexao.ADOSeven
Imports Conexao.ADOFactory
Imports Auxiliares.StrFunction
Imports Auxiliares.CriptografiaCS
Imports Auxiliares.Utilidades
Imports Formcli001.ClassComando
Partial Public Class FormLay002
    Inherits System.Windows.Forms.Form

#Region "Nova logica de fase"
    ''' <summary>
    ''' Deletes the layout for the chosen direction, after a Yes/No prompt whose default button is
    ''' No. Section names follow number-direction-part. For example, label "7" with Saida checked
    ''' removes 7-SAIDA-CORPO, 7-SAIDA-CABECALHO and 7-SAIDA-RODAPE from arq. The form is then
    ''' cleared and all three phase flags are reset, so the next action starts from the first level.
    ''' </summary>
    Private Sub F6Button_Click(sender As System.Object, e As System.EventArgs) Handles F6Button.Click
        Try
            Dim sTeste As String = "Confirma Exclusão do Layout " & IIf(SaidaRadioButton.Checked = True, "de Saida ?", " de Entrada ?")
            Dim s As MsgBoxResult = MessageBox.Show(Me, sTeste, "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
            ' MsgBoxResult.Yes and DialogResult.Yes share the same numeric value, so this
            ' comparison is true exactly when the user answers Yes.
            If s = Windows.Forms.DialogResult.Yes Then
                sSecao = Trim(NumeroLabel.Text) & "-" & IIf(SaidaRadioButton.Checked = True, "SAIDA", "ENTRADA") & "-" & "CORPO"
                objini.oldDelSecao(sSecao, arq)

                sSecao = Trim(NumeroLabel.Text) & "-" & IIf(SaidaRadioButton.Checked = True, "SAIDA", "ENTRADA") & "-" & "CABECALHO"
                objini.oldDelSecao(sSecao, arq)

                sSecao = Trim(NumeroLabel.Text) & "-" & IIf(SaidaRadioButton.Checked = True, "SAIDA", "ENTRADA") & "-" & "RODAPE"
                objini.oldDelSecao(sSecao, arq)

                limpaform()
                desativa()
                pfase = False
                sfase = False
                tfase = False
                SaidaRadioButton.Focus()
                e = Nothing
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F6Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
    End Sub
    ''' <summary>
    ''' Acts as a back key over three nested flags. With all three set, it clears tfase and reopens
    ''' the chosen part through corpo, cabecalho or rodape. With tfase clear, it reopens the
    ''' direction through entrada or saida and clears sfase. With only pfase set, it disables the
    ''' form and clears pfase. With pfase clear, it closes the form.
    ''' </summary>
    Private Sub F9Button_Click(sender As System.Object, e As System.EventArgs) Handles F9Button.Click
        Try
            If pfase = True Then
                If sfase = True Then
                    If tfase = True Then
                        If CorpoRadioButton.Checked = True Then
                            tfase = False
                            corpo()
                        ElseIf CabecalhoRadioButton.Checked = True Then
                            tfase = False
                            cabecalho()
                        ElseIf RodapeRadioButton.Checked = True Then
                            tfase = False
                            rodape()
                        End If
                    Else
                        If EntradaRadioButton.Checked = True Then
                            entrada()
                            sfase = False
                        ElseIf SaidaRadioButton.Checked = True Then
                            saida()
                            sfase = False
                        End If
                    End If
                Else
                    desativa()
                    SaidaRadioButton.Focus()
                    pfase = False
                End If
            Else
                ' fecha is set before Close so that the ArquivoTextBox LostFocus handler, which
                ' acts only while fecha is False, does not validate or move focus as the form
                ' closes.
                fecha = True
                Close()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
    End Sub
    ''' <summary>
    ''' Saves in two independent steps. The first writes the external-file parameter to the database
    ''' when Sim is chosen for the external option. The second runs only while CamposListBox is
    ''' enabled and the user confirms, and rewrites the layout section of the current part. The form
    ''' is reloaded at the end whenever the button is enabled, even if the user answered No.
    ''' </summary>
    Private Sub F12Button_Click(sender As System.Object, e As System.EventArgs) Handles F12Button.Click
        Try
            Dim i, z, tam, pos As Integer
            Dim tf As String = New String(String.Empty)
            Dim valor As String = New String(String.Empty)
            Dim hold As New ArrayList()
            sSecao = String.Empty
            sChaves = String.Empty
            svalores = String.Empty
            If F12Button.Enabled = True Then
                ' The external parameter is sent with the client code from drClien, and all three
                ' values are trimmed. If the command reports failure, a message is shown and the
                ' method returns before any layout data is touched.
                If SimExtRadioButton.Checked = True Then
                    oComando.Parameters.Clear()
                    With oComando.Parameters
                        .AddWithValue("@CODCLIENTE", Trim(CStr(drClien("COD_CLIENTE"))))
                        .AddWithValue("@DSCPARAMETRO", Trim(ParametroTextBox.Text))
                        .AddWithValue("@DSCEXTERNO", Trim(ArquivoExternoTextBox.Text))
                    End With
                    oComando.Connection = Conexao.GenericCommand.GenericConnection
                    oComando.CommandText = ClassComando.AtualizaExterno
                    If oADOGeneric.GenericExecSqlNonQuery(oComando, False, False, True, True) = False Then
                        MessageBox.Show(Me, "Não Foi Possível Grava Dados .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                End If
                If CamposListBox.Enabled = True Then
                    Dim s As MsgBoxResult = MessageBox.Show(Me, "Confirma Cadastrar Layout " & IIf(SaidaRadioButton.Checked = True, " de Saida ?", " de Entrada ?"), "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
                    If s = Windows.Forms.DialogResult.Yes Then
                        ' The section name joins the layout number, the direction and sCampo, for
                        ' example "7-SAIDA-CORPO". oldLerSecao reports whether this section
                        ' already exists in arq.
                        sSecao = Trim(NumeroLabel.Text) & "-" & _
                            IIf(SaidaRadioButton.Checked = True, "SAIDA", "ENTRADA") & "-" & _
                            sCampo
                        exist = objini.oldLerSecao(sSecao, hold, arq, True)
                        ' When the section exists and nothing is queued in armazena, each consu
                        ' entry is turned into "section/key/value/arq/W". The key is the first two
                        ' characters, character three is dropped, and the value is the rest. For
                        ' example, "05=ABC|" becomes "7-SAIDA-CORPO/05/ABC|/arq/W".
                        If exist = True AndAlso armazena.Count = 0 Then
                            If consu.Count > 0 Then
                                Dim y As Integer = 0
                                armazena = New ArrayList()
                                ' Saida skips the last two consu entries and Entrada skips the
                                ' last one. These counts match the keys this method writes after
                                ' the replay: the part key plus CAMINHO for Saida, and the part
                                ' key alone for Entrada.
                                If SaidaRadioButton.Checked = True Then
                                    While y < (consu.Count - 2)
                                        armazena.Add(sSecao & "/" & consu(y).ToString.Substring(0, 2) & "/" & consu(y).ToString.Substring(3, consu(y).ToString.Length - 3) & "/" & arq & "/" & "W")
                                        y += 1
                                    End While
                                Else
                                    While y < (consu.Count - 1)
                                        armazena.Add(sSecao & "/" & consu(y).ToString.Substring(0, 2) & "/" & consu(y).ToString.Substring(3, consu(y).ToString.Length - 3) & "/" & arq & "/" & "W")
                                        y += 1
                                    End While
                                End If
                            End If
                            ' The old section is removed once its entries are held in armazena, so
                            ' the replay below rebuilds it from the queued entries only. sSecao
                            ' and arq are cleared because each replayed entry carries its own
                            ' values.
                            objini.oldDelSecao(sSecao, arq)
                            sSecao = String.Empty
                            arq = String.Empty
                            exist = False
                        ElseIf exist = True Then
                            If armazena.Count > 0 Then
                                objini.oldDelSecao(sSecao, arq)
                                sSecao = String.Empty
                                arq = String.Empty
                                exist = False
                            End If
                        End If
                        ' Replays each queued entry by splitting it on "/". Field 0 goes to
                        ' sSecao, field 1 to sChaves, field 2 to svalores, field 3 to arq, and any
                        ' further fields to valor. The entry is then written with VarIni in mode
                        ' "W". For example, "7-SAIDA-CORPO/05/ABC|/arq/W" writes key 05 = "ABC|"
                        ' into section 7-SAIDA-CORPO of arq. i starts at zero because it is a
                        ' local declared without a value.
                        While i < armazena.Count
                            pos = 0
                            z = 0
                            sSecao = String.Empty
                            sChaves = String.Empty
                            svalores = String.Empty
                            arq = String.Empty
                            While pos < armazena(i).ToString.Length
                                If armazena(i).ToString.Substring(pos, 1) <> "/" Then
                                    If z = 0 Then
                                        sSecao &= armazena(i).ToString.Substring(pos, 1)
                                        pos += 1
                                    ElseIf z = 1 Then
                                        sChaves &= armazena(i).ToString.Substring(pos, 1)
                                        pos += 1
                                    ElseIf z = 2 Then
                                        ' Once the value read so far ends in "DATA=" or "CAMPO FIXO=",
                                        ' everything up to the next "|" is copied as is, so a date
                                        ' format or fixed content that contains "/" is not split
                                        ' into separate fields. The closing "|" is appended here
                                        ' and then skipped by the pos += 1 below.
                                        svalores &= armazena(i).ToString.Substring(pos, 1)
                                        If svalores.Length > 5 Then
                                            If svalores.Substring(svalores.Length - 5, 5).ToString = "DATA=" OrElse svalores.EndsWith("CAMPO FIXO=") Then
                                                pos += 1
                                                While armazena(i).ToString.Substring(pos, 1) <> "|"
                                                    svalores &= armazena(i).ToString.Substring(pos, 1)
                                                    pos += 1
                                                End While
                                                If armazena(i).ToString.Substring(pos, 1) = "|" Then
                                                    svalores &= armazena(i).ToString.Substring(pos, 1)
                                                End If
                                            End If
                                        End If
                                        pos += 1
                                    ElseIf z = 3 Then
                                        arq &= armazena(i).ToString.Substring(pos, 1)
                                        pos += 1
                                    ElseIf z >= 4 Then
                                        valor &= armazena(i).ToString.Substring(pos, 1)
                                        pos += 1
                                    End If
                                Else
                                    z += 1
                                    pos += 1
                                End If
                            End While
                            i += 1
                            objini.VarIni(sSecao, sChaves, svalores, arq, "W")
                        End While
                        ' The part key stores the built text followed by DRIVE, ARQUIVO and
                        ' TOTALIZA entries, each ended by "|". For example, body text "XYZ", drive
                        ' C, file OUT and Sim checked give CORPO =
                        ' "XYZ|DRIVE=C|ARQUIVO=OUT|TOTALIZA=S|".
                        If CorpoRadioButton.Checked = True Then
                            svalores = CorpoTextBox.Text & "|DRIVE=" & DriveTextBox.Text & "|ARQUIVO=" & ArquivoTextBox.Text & "|TOTALIZA=" & _
                              IIf(RespostasimRadioButton.Checked = True, "S", "N") & "|"
                            sChaves = "CORPO"
                        ElseIf CabecalhoRadioButton.Checked = True Then
                            svalores = CabecalhoTextBox.Text & "|DRIVE=" & DriveTextBox.Text & "|ARQUIVO=" & _ArquivoTextBox.Text & "|TOTALIZA=" & _
                                IIf(RespostasimRadioButton.Checked = True, "S", "N") & "|"
                            sChaves = "CABECALHO"
                        ElseIf RodapeRadioButton.Checked = True Then
                            svalores = RodapeTextBox.Text & "|DRIVE=" & DriveTextBox.Text & "|ARQUIVO=" & ArquivoTextBox.Text & "|TOTALIZA=" & _
                              IIf(RespostasimRadioButton.Checked = True, "S", "N") & "|"
                            sChaves = "RODAPE"
                        End If
                        ' When totals are requested, sTotaliza is appended after the TOTALIZA flag
                        ' as one more "|"-terminated entry.
                        If RespostasimRadioButton.Checked = True Then
                            svalores &= sTotaliza & "|"
                        End If

                        ' The section and file used here are whatever sSecao and arq hold now.
                        ' That is the name built above when no replay ran, or the values parsed
                        ' from the last replayed entry.
                        objini.VarIni(sSecao, sChaves, svalores, arq, "W")
                        ' Extracts the text between the first and second "-" of the section name,
                        ' using the field cont as a dash counter. For example, "7-SAIDA-CORPO"
                        ' yields tf = "SAIDA", and the loop stops at the second dash.
                        cont = 0
                        tam = 0
                        tf = String.Empty
                        While tam < sSecao.Length
                            If sSecao.Substring(tam, 1) <> "-" And cont = 0 Then
                                tam += 1
                            ElseIf sSecao.Substring(tam, 1) <> "-" And cont = 1 Then
                                tf &= sSecao.Substring(tam, 1)
                                tam += 1
                            ElseIf sSecao.Substring(tam, 1) = "-" Then
                                cont += 1
                                tam += 1
                            End If
                            If cont = 2 Then
                                Exit While
                            End If
                        End While
                        ' Only output layouts receive a CAMINHO key, built as drive, colon,
                        ' backslash, file name and ".TXT". For example, C and OUT give
                        ' "C:\OUT.TXT|".
                        If tf = "SAIDA" Then
                            sChaves = "CAMINHO"
                            svalores = DriveTextBox.Text & ":\" & ArquivoTextBox.Text & ".TXT" & "|"
                            objini.VarIni(sSecao, sChaves, svalores, arq, "W")
                        End If
                        ' armazena is emptied so the next save starts from the section read from
                        ' the file, not from entries left over from this save.
                        armazena = New ArrayList()
                        limpaform()
                        desativa()
                        pfase = False
                        sfase = False
                        tfase = False
                        SaidaRadioButton.Focus()
                    End If
                End If
                FormLay002_Load(sender, New System.EventArgs())
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
    End Sub
#End Region
#Region "MOUSECLICK"
    ''' <summary>
    ''' Clicking a radio button runs the same code as pressing Enter on it, so mouse and keyboard
    ''' follow one path.
    ''' </summary>
    Private Sub inclusaoRadioButton_mouseclick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles InclusaoRadioButton.MouseClick
        inclusaoradiobutton_keydown(sender, New System.Windows.Forms.KeyEventArgs(Windows.Forms.Keys.Enter))
    End Sub

    Private Sub nadaRadioButton_mouseclick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles NadaRadioButton.MouseClick
        nadaradiobutton_keydown(sender, New System.Windows.Forms.KeyEventArgs(Keys.Enter))
    End Sub
    ''' <summary>
    ''' Choosing No for the external file disables the external-file fields through AtivaExterno.
    ''' </summary>
    Private Sub NaoExtRadioButton_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles NaoExtRadioButton.CheckedChanged
        Try
            If NaoExtRadioButton.Checked = True Then
                AtivaExterno(False)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro NaoExtRadioButton_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
    End Sub
    Private Sub NaoRadioButton_mouseclick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles NaoRadioButton.MouseClick
        naoradiobutton_keydown(sender, New System.Windows.Forms.KeyEventArgs(Keys.Enter))
    End Sub

    Private Sub pontoRadioButton_mouseclick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PontoRadioButton.MouseClick
        pontoradiobutton_keydown(sender, New System.Windows.Forms.KeyEventArgs(Windows.Forms.Keys.Enter))
    End Sub
    Private Sub RespostasimRadioButton_mouseclick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles RespostasimRadioButton.MouseClick
        RespostasimRadioButton_keydown(sender, New System.Windows.Forms.KeyEventArgs(Windows.Forms.Keys.Enter))
    End Sub
    Private Sub RespostanaoRadioButton_mouseclick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles RespostanaoRadioButton.MouseClick
        RespostanaoRadioButton_keydown(sender, New System.Windows.Forms.KeyEventArgs(Windows.Forms.Keys.Enter))
    End Sub
    Private Sub rodapeRadioButton_mouseclick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles RodapeRadioButton.MouseClick
        rodaperadiobutton_keydown(sender, New System.Windows.Forms.KeyEventArgs(Windows.Forms.Keys.Enter))
    End Sub

    Private Sub SaidaRadioButton_mouseclick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles SaidaRadioButton.MouseClick
        SaidaRadioButton_KeyDown(sender, New System.Windows.Forms.KeyEventArgs(Windows.Forms.Keys.Enter))
    End Sub
    ''' <summary>
    ''' Choosing Sim enables the external fields and also F12, because F12 saves the external
    ''' parameter before, and independently of, any layout change.
    ''' </summary>
    Private Sub SimExtRadioButton_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles SimExtRadioButton.CheckedChanged
        Try
            If SimExtRadioButton.Checked = True Then
                AtivaExterno(True)
                F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro SimExtRadioButton_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
    End Sub

    Private Sub SimRadioButton_mouseclick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles SimRadioButton.MouseClick
        simradiobutton_keydown(sender, New System.Windows.Forms.KeyEventArgs(Windows.Forms.Keys.Enter))
    End Sub
    Private Sub virgulaRadioButton_mouseclick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles VirgulaRadioButton.MouseClick
        virgularadiobutton_keyDOWN(sender, New System.Windows.Forms.KeyEventArgs(Windows.Forms.Keys.Enter))
    End Sub
#End Region
#Region "LOSTFOCUS"
    ''' <summary>
    ''' After a file name is entered, focus moves on. If TabelaPanel is enabled, the totals answer
    ''' defaults to Sim unless Nao is already checked. Otherwise Cabecalho is checked and focused.
    ''' </summary>
    Private Sub arquivotextbox_lostfocus(sender As System.Object, e As System.EventArgs) Handles ArquivoTextBox.LostFocus
        If ArquivoTextBox.Text <> string.empty and ArquivoTextBox.Text <> "" and fecha = False and ArquivoTextBox.Enabled = True Then
            If TabelaPanel.Enabled = True Then
                If RespostanaoRadioButton.Checked = False Then
                    RespostasimRadioButton.Focus()
                    RespostasimRadioButton.Checked = True
                Else
                    RespostanaoRadioButton.Focus()
                    RespostanaoRadioButton.Checked = True
                End If
            Else
                CabecalhoRadioButton.Checked = True
                CabecalhoRadioButton.Focus()
            End If
        ElseIf DriveTextBox.Text <> string.empty andalso
               ArquivoTextBox.Text = string.empty andalso 
               DriveTextBox.Enabled = True andalso 
               ArquivoTextBox.Enabled = True andalso 
               F9Button.Focused = False Then
            MessageBox.Show(Me, "Arquivo inválido", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ArquivoTextBox.Focus()
        End If
    End Sub
    ''' <summary>
    ''' The header panel cannot be entered until Sim or Nao has been chosen. Focus is sent back to
    ''' TabelaPanel instead.
    ''' </summary>
    Private Sub cabecalhopanel_gotfocus(sender As System.Object, e As System.EventArgs) Handles CabecalhoPanel.GotFocus
        If SimRadioButton.Checked = False And NaoRadioButton.Checked = False Then
            TabelaPanel.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Delete and save are enabled only once any of the three part texts has content. limparcial
    ''' runs in both branches whenever neither Alteracao nor Consulta is checked.
    ''' </summary>
    Private Sub camposlistbox_gotfocus(sender As System.Object, e As System.EventArgs) Handles CamposListBox.GotFocus
        If CorpoTextBox.Text <> string.empty Or CabecalhoTextBox.Text <> string.empty Or RodapeTextBox.Text <> string.empty Then
            F12Button.Enabled = True
            F6Button.Enabled = True
            If AlteracaoRadioButton.Checked = False Then
                If ConsultaRadioButton.Checked = False Then
                    limparcial()
                End If
            End If
        Else
            If AlteracaoRadioButton.Checked = False Then
                If ConsultaRadioButton.Checked = False Then
                    limparcial()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' An enabled content box cannot be left empty. Focus returns to it until text is typed, then
    ''' moves on to InicioTextBox.
    ''' </summary>
    Private Sub conteudotextbox_lostfocus(sender As System.Object, e As System.EventArgs) Handles ConteudoTextBox.LostFocus
        If ConteudoTextBox.Enabled = True Then
            If ConteudoTextBox.Text <> string.empty Then
                InicioTextBox.Focus()
            Else
                ConteudoTextBox.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same rule for the date format: focus stays on DataComboBox until it has text, then moves to
    ''' InicioTextBox.
    ''' </summary>
    Private Sub datacombobox_lostfocus(sender As System.Object, e As System.EventArgs) Handles DataComboBox.LostFocus
        If DataComboBox.Text <> string.empty Then
            InicioTextBox.Focus()
        Else
            DataComboBox.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Fills the size from the chosen item at position indice of CamposListBox. A fixed field takes
    ''' the length of its content. The date items take the trimmed length of the date format, so
    ''' "dd/MM/yyyy" gives 10. The time item takes the trimmed length of the time format.
    ''' </summary>
    Private Sub iniciotextbox_gotfocus(sender As System.Object, e As System.EventArgs) Handles InicioTextBox.GotFocus
        If CamposListBox.Items(indice).ToString = "CAMPO FIXO" Then
            TamanhoTextBox.Text = ConteudoTextBox.Text.Length
        ElseIf CamposListBox.Items(indice).ToString = "DATA DA COMPRA" Or CamposListBox.Items(indice).ToString = "DATA DA GERAÇÃO" Or _
            CamposListBox.Items(indice).ToString = "DATA DO DEPENDENTE" Or CamposListBox.Items(indice).ToString = "DATA DE ADMISSÃO" Then
            TamanhoTextBox.Text = Trim(DataComboBox.Text).Length
        ElseIf CamposListBox.Items(indice).ToString = "HORARIO DA GERAÇÃO" Then
            TamanhoTextBox.Text = Trim(HorarioComboBox.Text).Length
        End If
        ' Outside Alteracao, the start position defaults to the current length of the selected
        ' part text, so a new field begins right after the text built so far. For example, a
        ' 25-character body gives Inicio = 25.
        If AlteracaoRadioButton.Checked = False Then
            If CorpoRadioButton.Checked = True Then
                InicioTextBox.Text = CorpoTextBox.Text.Length
            ElseIf CabecalhoRadioButton.Checked = True Then
                InicioTextBox.Text = CabecalhoTextBox.Text.Length
            ElseIf RodapeRadioButton.Checked = True Then
                InicioTextBox.Text = RodapeTextBox.Text.Length
            End If
        End If
    End Sub

    ''' <summary>
    ''' Outside Alteracao, a start lower than the part's current length is raised to that length, so
    ''' a new field cannot begin inside the existing text. For example, typing 12 against a
    ''' 30-character body resets Inicio to 30. An empty box also ends at that length, because Val of
    ''' an empty string is 0.
    ''' </summary>
    Private Sub iniciotextbox_LOSTfocus(sender As System.Object, e As System.EventArgs) Handles InicioTextBox.LostFocus
        If InicioTextBox.Text = String.Empty Then
            InicioTextBox.Focus()
        End If
        If AlteracaoRadioButton.Checked = False Then
            If CorpoRadioButton.Checked = True Then
                If Val(InicioTextBox.Text) < CorpoTextBox.Text.Length Then
                    InicioTextBox.Text = CorpoTextBox.Text.Length
                End If
            ElseIf CabecalhoRadioButton.Checked = True Then
                If Val(InicioTextBox.Text) < CabecalhoTextBox.Text.Length Then
                    InicioTextBox.Text = CabecalhoTextBox.Text.Length
                End If
            ElseIf RodapeRadioButton.Checked = True Then
                If Val(InicioTextBox.Text) < RodapeTextBox.Text.Length Then
                    InicioTextBox.Text = RodapeTextBox.Text.Length
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' While ZerosPanel is enabled, the separator options cannot be entered before Sim or Nao is
    ''' chosen. Focus is sent to SimRadioButton. The Ponto and Virgula handlers below apply the same
    ''' rule.
    ''' </summary>
    Private Sub nadaradiobutton_gotfocus(sender As System.Object, e As System.EventArgs) Handles NadaRadioButton.GotFocus
        If ZerosPanel.Enabled = True Then
            If SimRadioButton.Checked = False And NaoRadioButton.Checked = False Then
                SimRadioButton.Focus()
            End If
        End If
    End Sub
    Private Sub pontoradiobutton_gotfocus(sender As System.Object, e As System.EventArgs) Handles PontoRadioButton.GotFocus
        If ZerosPanel.Enabled = True Then
            If SimRadioButton.Checked = False And NaoRadioButton.Checked = False Then
                SimRadioButton.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Select makes Saida the active control whenever it receives focus, including from the Focus
    ''' calls in the F6, F9 and F12 handlers.
    ''' </summary>
    Private Sub saidaradiobutton_gotfocus(sender As System.Object, e As System.EventArgs) Handles SaidaRadioButton.GotFocus
        SaidaRadioButton.Select()
    End Sub
    Private Sub virgularadiobutton_gotfocus(sender As System.Object, e As System.EventArgs) Handles VirgulaRadioButton.GotFocus
        If ZerosPanel.Enabled = True Then
            If SimRadioButton.Checked = False And NaoRadioButton.Checked = False Then
                SimRadioButton.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Leaving TabelaPanel with no totals answer chosen sends focus to RespostasimRadioButton, so
    ''' the question must be answered before moving on.
    ''' </summary>
    Private Sub tabelapanel_lostfocus(sender As System.Object, e As System.EventArgs) Handles TabelaPanel.LostFocus
        If RespostasimRadioButton.Checked = False And RespostanaoRadioButton.Checked = False Then
            RespostasimRadioButton.Focus()
        End If
    End Sub
#End Region

End Class
