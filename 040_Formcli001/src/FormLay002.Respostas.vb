' Keyboard handlers for FormLay002's option buttons and size box, driven by Enter (key value 13)
' and the space bar (32). Each radio-button handler checks its own button and clears its siblings
' in code. It then calls a form routine (rodape, saida, simnao, casasdecimal) or moves focus to
' the next control, so data entry follows a fixed keyboard sequence. The handlers share form-level
' fields: sTotaliza holds the totals answer, svalores holds the CamposListBox entry at indice, and
' sConteudo, sSecao, sCampo and sChaves feed the Grava call. In the KeyDown handlers Enter sets
' SuppressKeyPress, and space never does.
Imports System.Windows.Forms.TextBox
Imports System.Windows.Forms
Imports Auxiliares.SMessages

Partial Public Class FormLay002
    Inherits System.Windows.Forms.Form


#Region "#Botões de opções de resgistro respostasimradiobutton"


    ''' <summary>
    ''' Handles Enter and space on the Sim answer option. Both keys need ArquivoTextBox to hold
    ''' text, and otherwise send focus back to it. When the answer ends up as Sim, the user chooses
    ''' how to total (Dependente or Identificação). The choice goes into sTotaliza and focus moves
    ''' to CabecalhoRadioButton.
    ''' </summary>
    Private Sub RespostasimRadioButton_keydown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles RespostasimRadioButton.KeyDown

        Dim msgBox_Renamed As New Auxiliares.SMessages()

        ' Any exception raised while handling the key, including one from the dialog, is shown in
        ' an error box titled with this handler's name instead of propagating.
        Try
            Select Case e.KeyValue

                'ENTER
                Case 13

                    ' Enter with Nao checked switches the pair to Sim by hand and asks. If the
                    ' file box is filled but neither option is checked, no branch below matches
                    ' and Enter is only suppressed.
                    If RespostanaoRadioButton.Checked = True AndAlso ArquivoTextBox.Text <> String.Empty Then

                        RespostasimRadioButton.Checked = True
                        RespostanaoRadioButton.Checked = False


                        ' SvMsgBox shows Yes and No buttons captioned Dependente and
                        ' Identificação, with Yes as the default. A Yes result stores Dependente,
                        ' and any other result stores Identificação.
                        If (New Auxiliares.SMessages()).SvMsgBox("Atenção", "Totaliza por", MessageBoxIcon.Question, "Yes;No;", "Dependente;Identificação;", Me, System.Windows.Forms.DialogResult.Yes, System.Drawing.ContentAlignment.MiddleCenter) = Windows.Forms.DialogResult.Yes Then

                            sTotaliza = "Dependente"

                        Else
                            sTotaliza = "Identificação"

                        End If
                        CabecalhoRadioButton.Select()

                    ElseIf RespostasimRadioButton.Checked = True AndAlso ArquivoTextBox.Text <> String.Empty Then

                        ' Sim is already checked, so the question is asked again and sTotaliza is
                        ' overwritten with the new answer.
                        RespostasimRadioButton.Checked = True

                        If (New Auxiliares.SMessages()).SvMsgBox("Atenção", "Totaliza por", MessageBoxIcon.Question, "Yes;No;", "Dependente;Identificação;", Me, System.Windows.Forms.DialogResult.Yes, System.Drawing.ContentAlignment.MiddleCenter) = Windows.Forms.DialogResult.Yes Then

                            sTotaliza = "Dependente"

                        Else
                            sTotaliza = "Identificação"

                        End If
                        CabecalhoRadioButton.Select()

                    ElseIf ArquivoTextBox.Text = String.Empty Then

                        ' An empty file box blocks the answer change, and focus returns to it so
                        ' the file is filled first.
                        ArquivoTextBox.Focus()

                    End If

                    ' Suppressing the key press keeps Enter from being processed further after
                    ' this handler.
                    e.SuppressKeyPress = True

                ' Space orders its branches differently from Enter. The neither-checked case is
                ' taken by the second branch, and the Sim-already-checked case falls to the final
                ' Else. So with a filled file box, space always ends in the totals question.
                Case 32

                    If RespostanaoRadioButton.Checked = True AndAlso ArquivoTextBox.Text <> String.Empty Then

                        RespostasimRadioButton.Checked = True
                        RespostanaoRadioButton.Checked = False


                        If (New Auxiliares.SMessages()).SvMsgBox("Atenção", "Totaliza por", MessageBoxIcon.Question, "Yes;No;", "Dependente;Identificação;", Me, System.Windows.Forms.DialogResult.Yes, System.Drawing.ContentAlignment.MiddleCenter) = Windows.Forms.DialogResult.Yes Then

                            sTotaliza = "Dependente"

                        Else
                            sTotaliza = "Identificação"

                        End If
                        CabecalhoRadioButton.Select()


                    ElseIf RespostasimRadioButton.Checked = False AndAlso ArquivoTextBox.Text <> String.Empty Then

                        RespostasimRadioButton.Checked = True

                        If (New Auxiliares.SMessages()).SvMsgBox("Atenção", "Totaliza por", MessageBoxIcon.Question, "Yes;No;", "Dependente;Identificação;", Me, System.Windows.Forms.DialogResult.Yes, System.Drawing.ContentAlignment.MiddleCenter) = Windows.Forms.DialogResult.Yes Then

                            sTotaliza = "Dependente"

                        Else
                            sTotaliza = "Identificação"

                        End If
                        CabecalhoRadioButton.Select()

                    ElseIf ArquivoTextBox.Text = String.Empty Then

                        ArquivoTextBox.Focus()

                    Else

                        If (New Auxiliares.SMessages()).SvMsgBox("Atenção", "Totaliza por", MessageBoxIcon.Question, "Yes;No;", "Dependente;Identificação;", Me, System.Windows.Forms.DialogResult.Yes, System.Drawing.ContentAlignment.MiddleCenter) = Windows.Forms.DialogResult.Yes Then

                            sTotaliza = "Dependente"

                        Else
                            sTotaliza = "Identificação"

                        End If
                        CabecalhoRadioButton.Select()
                    End If

            End Select
        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro RespostasimRadioButton_keydown", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub
#End Region


#Region "#Botões de opções de resgistro respostanaoradioButton"


    ''' <summary>
    ''' Handles Enter and space on the Nao answer option. With a filled file box it leaves Nao
    ''' checked and Sim cleared, then moves to CabecalhoRadioButton. Unlike the Sim handler it asks
    ''' nothing and leaves sTotaliza unchanged. With an empty file box, focus goes back to
    ''' ArquivoTextBox.
    ''' </summary>
    Private Sub RespostanaoRadioButton_keydown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles RespostanaoRadioButton.KeyDown
        Select Case e.KeyValue

            'ENTER
            Case 13
                If RespostasimRadioButton.Checked = True AndAlso ArquivoTextBox.Text <> String.Empty Then
                    RespostasimRadioButton.Checked = False
                    RespostanaoRadioButton.Checked = True
                    CabecalhoRadioButton.Focus()
                ElseIf RespostanaoRadioButton.Checked = False AndAlso ArquivoTextBox.Text <> String.Empty Then
                    RespostanaoRadioButton.Checked = True
                    CabecalhoRadioButton.Focus()
                ElseIf ArquivoTextBox.Text = String.Empty Then
                    ArquivoTextBox.Focus()
                Else
                    CabecalhoRadioButton.Focus()

                End If

                e.SuppressKeyPress = True

                'BARRADE ESPAÇO
            Case 32

                ' Space takes the same branches as Enter, but it uses Select instead of Focus and
                ' does not suppress the key.
                If RespostasimRadioButton.Checked = True AndAlso ArquivoTextBox.Text <> String.Empty Then

                    RespostasimRadioButton.Checked = False
                    RespostanaoRadioButton.Checked = True

                    CabecalhoRadioButton.Select()


                ElseIf RespostanaoRadioButton.Checked = False AndAlso ArquivoTextBox.Text <> String.Empty Then
                    RespostanaoRadioButton.Checked = True
                    CabecalhoRadioButton.Select()

                ElseIf ArquivoTextBox.Text = String.Empty Then
                    ArquivoTextBox.Focus()
                Else
                    CabecalhoRadioButton.Select()

                End If


        End Select
    End Sub
#End Region

#Region "#Botão de opções rodaperadiobutton"


    ''' <summary>
    ''' Handles Enter and space on the Rodape section option, leaving it as the only one checked
    ''' among Cabecalho, Corpo and Rodape.
    ''' </summary>
    Private Sub rodaperadiobutton_keydown(ByVal ssender As Object, ByVal e As KeyEventArgs) Handles RodapeRadioButton.KeyDown

        Select Case e.KeyValue

            'ENTER 13
            Case 13

                If CorpoRadioButton.Checked = True Or CabecalhoRadioButton.Checked = True Then

                    CorpoRadioButton.Checked = False
                    CabecalhoRadioButton.Checked = False

                    RodapeRadioButton.Checked = True
                Else
                    RodapeRadioButton.Checked = True
                End If

                ' Enter always runs rodape(), whatever RodapeTextBox already holds.
                rodape()

                e.SuppressKeyPress = True

                'BARRADE ESPAÇO
            Case 32

                If CorpoRadioButton.Checked = True Or CabecalhoRadioButton.Checked = True Then

                    CorpoRadioButton.Checked = False
                    CabecalhoRadioButton.Checked = False

                    RodapeRadioButton.Checked = True
                Else
                    RodapeRadioButton.Checked = True
                End If

                ' Space runs rodape() only when no footer text exists yet. If RodapeTextBox
                ' already has content, OpcaoPanel is enabled and focus jumps to
                ' ConsultaRadioButton instead.
                Select Case RodapeTextBox.Text

                    Case Is <> String.Empty

                        OpcaoPanel.Enabled = True
                        ConsultaRadioButton.Select()

                    Case String.Empty
                        rodape()

                End Select

        End Select

    End Sub
#End Region

#Region "#Botões de opções saidaradiobutton"

    ''' <summary>
    ''' Handles Enter and space on the Saida option. limpaform() runs first, then Saida is checked
    ''' and Entrada cleared, and saida() runs with Saida as the current selection. Both keys follow
    ''' this sequence, and the form is cleared even when Saida was already checked.
    ''' </summary>
    Private Sub SaidaRadioButton_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles SaidaRadioButton.KeyDown
        Select Case e.KeyValue
            'ENTER
            Case 13

                If EntradaRadioButton.Checked Then
                    limpaform()
                    SaidaRadioButton.Checked = True
                    EntradaRadioButton.Checked = False

                Else
                    limpaform()
                    SaidaRadioButton.Checked = True
                End If

                saida()

                e.SuppressKeyPress = True

                'BARRADE ESPAÇO
            Case 32

                If EntradaRadioButton.Checked Then

                    limpaform()
                    SaidaRadioButton.Checked = True
                    EntradaRadioButton.Checked = False


                Else
                    limpaform()
                    SaidaRadioButton.Checked = True
                End If

                saida()

        End Select
    End Sub
#End Region

#Region "#Botões de opções simradiobutton"

    ''' <summary>
    ''' Handles Enter and space on the Sim option of the field being edited. The field name is read
    ''' from CamposListBox at indice on every key down, not only on Enter and space. So indice must
    ''' be a valid index into the list items or the indexer throws, and no Try catches it here.
    ''' </summary>
    Private Sub simradiobutton_keydown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles SimRadioButton.KeyDown
        svalores = Me.CamposListBox.Items(indice).ToString

        Select Case e.KeyValue

            'ENTER 13
            Case 13
                If NaoRadioButton.Checked = True Then

                    SimRadioButton.Checked = True
                    NaoRadioButton.Checked = False
                Else

                    SimRadioButton.Checked = True
                End If

                ' Only these six field names trigger simnao("SIM"); for any other field, Sim is
                ' just checked. In both cases focus moves on to NadaRadioButton.
                If svalores = "TOTAL DE REGISTRO" OrElse svalores = "TOTAL DA LINHA" OrElse svalores = "CÓDIGO DO DEPENDENTE" OrElse svalores = "NÚMERO DO REGISTRO" OrElse svalores = "NÚMERO DA LINHA" OrElse svalores = "NÚMERO DA VENDA" Then

                    simnao("SIM")
                End If

                NadaRadioButton.Focus()

                e.SuppressKeyPress = True

                'BARRADE ESPAÇO
            Case 32
                If NaoRadioButton.Checked = True Then

                    SimRadioButton.Checked = True
                    NaoRadioButton.Checked = False
                Else

                    SimRadioButton.Checked = True
                End If

                If svalores = "TOTAL DE REGISTRO" Or svalores = "TOTAL DA LINHA" Or svalores = "CÓDIGO DO DEPENDENTE" Or svalores = "NÚMERO DO REGISTRO" Or svalores = "NÚMERO DA LINHA" Or svalores = "NÚMERO DA VENDA" Then

                    simnao("SIM")

                End If

                NadaRadioButton.Focus()

        End Select

    End Sub

#End Region

#Region "#Botões de opções virgularadiobutton"

    ''' <summary>
    ''' Handles Enter and space on the Virgula option. It clears Ponto and Nada, checks Virgula and
    ''' passes a comma to casasdecimal; only Enter is suppressed.
    ''' </summary>
    Private Sub virgularadiobutton_keyDOWN(ByVal sender As Object, ByVal e As KeyEventArgs) Handles VirgulaRadioButton.KeyDown
        Select Case e.KeyValue

            'ENTER 13
            Case 13


                If PontoRadioButton.Checked = True Or NadaRadioButton.Checked = True Then

                    NadaRadioButton.Checked = False
                    PontoRadioButton.Checked = False
                    VirgulaRadioButton.Checked = True
                Else

                    VirgulaRadioButton.Checked = True


                End If
                casasdecimal(",")
                e.SuppressKeyPress = True
                'BARRADE ESPAÇO
            Case 32
                If PontoRadioButton.Checked = True Or NadaRadioButton.Checked = True Then

                    NadaRadioButton.Checked = False
                    PontoRadioButton.Checked = False
                    VirgulaRadioButton.Checked = True
                Else

                    VirgulaRadioButton.Checked = True


                End If
                casasdecimal(",")
        End Select
    End Sub


#End Region

#Region "#Botões de opções TamanhoTextBox"

    ''' <summary>
    ''' Filters typing in the size box and acts on Enter. Select Case True runs the first case whose
    ''' condition holds. Letters are swallowed while digits and other characters get through, Enter
    ''' is handled below, and every other key passes unchanged.
    ''' </summary>
    Private Sub TamanhoTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TamanhoTextBox.KeyPress
        Try
            Select Case True
                Case Char.IsLetter(e.KeyChar)
                    e.Handled = True
                Case e.KeyChar = ChrW(13)
                    ' Enter rereads the current field name from CamposListBox at indice. For any
                    ' field other than DESPREZAR LINHAS, it only moves focus to InicioTextBox.
                    svalores = Me.CamposListBox.Items(indice).ToString
                    If svalores = "DESPREZAR LINHAS" Then

                        ' The line-skip entry is written only when AlteracaoRadioButton is
                        ' unchecked and Cabecalho or Rodape is the active section. If neither is
                        ' checked nothing is written, but Enter is still marked handled.
                        If Not AlteracaoRadioButton.Checked Then

                            If CabecalhoRadioButton.Checked Then
                                If Not AlteracaoRadioButton.Checked Then

                                    ' Appends with no separator: if the header holds "X" and the
                                    ' size box holds " 3 ", the header becomes "XDESPREZAR 3
                                    ' LINHAS".
                                    Me.CabecalhoTextBox.Text &= "DESPREZAR " & Trim(Me.TamanhoTextBox.Text) & " LINHAS"

                                    'Grava informações no Banco de Dados
                                    sConteudo = "TAMANHO=" & Val(Me.TamanhoTextBox.Text) & "|INICIO=" & Val(InicioTextBox.Text) & "|"
                                    ' Val reads the leading number, so an empty size or start box
                                    ' gives 0; size 3 and start 1 give "TAMANHO=3|INICIO=1|". The
                                    ' section key joins the trimmed NumeroLabel text, SAIDA or
                                    ' ENTRADA and sCampo. For example, label 7 with Saida checked
                                    ' gives "7-SAIDA-" followed by sCampo.
                                    sSecao = Trim(NumeroLabel.Text) & "-" & IIf(SaidaRadioButton.Checked, "SAIDA", "ENTRADA") & "-" & sCampo
                                    Grava(sConteudo, sSecao, svalores, sChaves)
                                Else

                                    Me.CabecalhoTextBox.Text = "DESPREZAR " & Trim(Me.TamanhoTextBox.Text) & " LINHAS"

                                    'Grava informações no Banco de Dados
                                    sConteudo = "TAMANHO=" & Val(Me.TamanhoTextBox.Text) & "|INICIO=" & Val(InicioTextBox.Text) & "|"
                                    sSecao = Trim(NumeroLabel.Text) & "-" & IIf(SaidaRadioButton.Checked, "SAIDA", "ENTRADA") & "-" & sCampo
                                    Grava(sConteudo, sSecao, svalores, sChaves)
                                End If

                            ElseIf RodapeRadioButton.Checked Then


                                If Not AlteracaoRadioButton.Checked Then


                                    ' Same write as for the header, except the text is appended to
                                    ' RodapeTextBox.
                                    Me.RodapeTextBox.Text &= "DESPREZAR " & Trim(Me.TamanhoTextBox.Text) & " LINHAS"

                                    'Grava informações no Banco de Dados
                                    sConteudo = "TAMANHO=" & Val(Me.TamanhoTextBox.Text) & "|INICIO=" & Val(InicioTextBox.Text) & "|"
                                    sSecao = Trim(NumeroLabel.Text) & "-" & IIf(SaidaRadioButton.Checked, "SAIDA", "ENTRADA") & "-" & sCampo
                                    Grava(sConteudo, sSecao, svalores, sChaves)
                                Else
                                    Me.RodapeTextBox.Text = "DESPREZAR " & Trim(Me.TamanhoTextBox.Text) & " LINHAS"

                                    'Grava informações no Banco de Dados
                                    sConteudo = "TAMANHO=" & Val(Me.TamanhoTextBox.Text) & "|INICIO=" & Val(InicioTextBox.Text) & "|"
                                    sSecao = Trim(NumeroLabel.Text) & "-" & IIf(SaidaRadioButton.Checked, "SAIDA", "ENTRADA") & "-" & sCampo
                                    Grava(sConteudo, sSecao, svalores, sChaves)

                                End If
                            End If
                        End If

                        ' Marking Enter as handled keeps the character out of the size box.
                        e.Handled = True

                    Else
                        Me.InicioTextBox.Focus()
                    End If

            End Select


        Catch ex As Exception
            ' Any exception, for example from the list indexer or from Grava, is shown in an error
            ' box titled with this handler's name.
            MessageBox.Show(Me, ex.Message, "Erro TamanhoTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
#End Region

End Class
