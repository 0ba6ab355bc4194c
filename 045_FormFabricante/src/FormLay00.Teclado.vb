' Validates and drives, from the keyboard, the editing of layout fields on FormLay00, which sit on
' a record line whose current text is shown in RegistroLabel. Enter on each control is routed
' through Enter_Registro, which moves focus to the next input or calls a check such as
' VerificaTamanho, and that check ends in FinalizaRegistro once no further input is enabled.
' Shared flags carry state between handlers: _sModifica = "Y" selects edit mode, _accepted holds
' the last check's outcome, and _bFinaliza keeps FinalizaRegistro from running twice for one
' field. Fields removed in the grid wait in _dtDelete until VerificaRegistro saves the layout.
Imports Auxiliares.Publicas
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Security
Imports Auxiliares
Imports AlmeVik

Partial Public Class FormLay00
    Inherits System.Windows.Forms.Form


#Region "METODOS - VALIDACAO"
    ''' <summary>
    ''' Checks start, end and size of the field being edited and then moves focus onward. Every path
    ''' sets _accepted, but the function's own return value is never assigned, so callers see False.
    ''' bFinaliza is True when called from an alignment button, so focus does not go back to the
    ''' alignment panel.
    ''' </summary>
    Private Function VerificaTamanho(Optional ByVal bFinaliza As Boolean = False) As Boolean
        Dim sMensagem As String = String.Empty

        Try
            ' Reset first so that an early Exit Try leaves the field not accepted.
            _accepted = False

            '----------VERIFICA SE HA SEPARADOR - CRIA SE NAO HOUVER
            If TamanhoTextBox.Text.IndexOf(";") >= 0 Then
                objAux.AjeitaPath(TamanhoTextBox.Text, ";")
            End If

            '----------VERIFICA SE CAMPO INICIO FOI PREENCHIDO CORRETAMENTE
            If Trim(InicioTextBox.Text) = String.Empty OrElse Not objAux.TestNumero(InicioTextBox.Text.Trim().Replace(";", "")) Then

                If Trim(InicioTextBox.Text) = String.Empty Then
                    sMensagem = "Preencha Campo !"
                ElseIf Not objAux.TestNumero(InicioTextBox.Text.Trim().Replace(";", "")) Then
                    sMensagem = "Valor Inválido !"
                End If

                MessageBox.Show("Verifique o Campo Inicial ! " & sMensagem, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' BeginInvoke defers the focus change until the current key event has finished, so
                ' the MessageBox and the KeyDown handling do not take focus back afterwards.
                Me.BeginInvoke(New MethodInvoker(AddressOf InicioTextBox.Select))
                _bVerifica = True
                ' Exit Try skips the size checks and the final focus move to TamanhoTextBox, so
                ' focus stays on the start field.
                Exit Try
            End If

            '----------VERIFICA SE CAMPO FINAL FOI PREENCHIDO CORRETAMENTE
            If Trim(FinalTextBox.Text) = String.Empty OrElse Not objAux.TestNumero(FinalTextBox.Text.Trim().Replace(";", "")) Then

                If Trim(FinalTextBox.Text) = String.Empty Then
                    sMensagem = "Preencha Campo !"
                ElseIf Not objAux.TestNumero(FinalTextBox.Text.Trim().Replace(";", "")) Then
                    sMensagem = "Valor Inválido !"
                End If

                ' Same rule as for the start field; on failure focus is put back on FinalTextBox.
                MessageBox.Show("Verifique o Campo Final ! " & sMensagem, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                _bVerifica = True
                Me.BeginInvoke(New MethodInvoker(AddressOf FinalTextBox.Select))
                Exit Try
            End If

            ' In edit mode ("Y") the size and overlap checks are skipped and the values are
            ' accepted as typed.
            If _sModifica.ToUpper <> "Y" Then
                '----------VERIFICA NOVA METRAGEM DO CAMPO
                If TamanhoTextBox.Text.IndexOf(";") >= 0 Then
                    _accepted = True
                    ' Start, end and size lists must give the same objSTR.Occurs count for ';',
                    ' otherwise the segments cannot be paired.
                    If objSTR.Occurs(TamanhoTextBox.Text, ";") <> objSTR.Occurs(InicioTextBox.Text, ";") Then
                        MessageBox.Show("Valor Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        _accepted = False
                        Exit Try
                    ElseIf objSTR.Occurs(TamanhoTextBox.Text, ";") <> objSTR.Occurs(FinalTextBox.Text, ";") Then
                        MessageBox.Show("Valor Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        _accepted = False
                        Exit Try
                    Else
                        ' Each segment is checked on its own: a size of zero is rejected, and a
                        ' positive size must equal that segment's end minus start plus one. The
                        ' message includes the number of the first segment that fails, and the
                        ' loop stops there.
                        For iQtaOc As Integer = 1 To objSTR.Occurs(TamanhoTextBox.Text, ";")
                            If Convert.ToInt32(objSTR.RetString(TamanhoTextBox.Text, ";", iQtaOc)) = 0 OrElse _
                                (Convert.ToInt32(objSTR.RetString(TamanhoTextBox.Text, ";", iQtaOc)) > 0 AndAlso _
                                 Convert.ToInt32(objSTR.RetString(TamanhoTextBox.Text, ";", iQtaOc)) <> (Convert.ToInt32(objSTR.RetString(FinalTextBox.Text, ";", iQtaOc)) - _
                                                                 Convert.ToInt32(objSTR.RetString(InicioTextBox.Text, ";", iQtaOc)) + 1)) Then

                                MessageBox.Show("Valor Inválido !" & iQtaOc & ".", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                _accepted = False
                                Exit For
                            End If
                        Next
                    End If
                Else
                    ' In single-value mode an empty size is never accepted, and focus returns to
                    ' TamanhoTextBox.
                    _accepted = False
                    '-----------VALIDA TAMANHO => COMPATIVEL = ABS(POS_INICIAL - POS_FINAL) + 1
                    If TamanhoTextBox.Text.Trim <> String.Empty Then

                        ' Size must equal end - start + 1; for example start 5 and end 14 accept
                        ' only size 10.
                        If Convert.ToInt32(TamanhoTextBox.Text) <> (Convert.ToInt32(FinalTextBox.Text) - Convert.ToInt32(InicioTextBox.Text) + 1) Then
                            MessageBox.Show("Valor Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ElseIf Convert.ToInt32(FinalTextBox.Text) < RegistroLabel.Text.Length AndAlso Trim(RegistroLabel.Text.Substring(Convert.ToInt32(InicioTextBox.Text), Convert.ToInt32(TamanhoTextBox.Text))) <> String.Empty Then
                            MessageBox.Show("Registro Já Existente na Posição !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ElseIf Convert.ToInt32(FinalTextBox.Text) >= RegistroLabel.Text.Length AndAlso Convert.ToInt32(InicioTextBox.Text) < RegistroLabel.Text.Length AndAlso Trim(RegistroLabel.Text.Substring(Convert.ToInt32(InicioTextBox.Text), (RegistroLabel.Text.Length - Convert.ToInt32(InicioTextBox.Text)))) <> String.Empty Then
                            MessageBox.Show("Registro Já Existente na Posição !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            _accepted = True
                        End If
                    End If
                End If
            Else
                _accepted = True
            End If


            ' On success focus moves to the first input still enabled, in the order date, hour,
            ' alignment, and only when none is left is the field finalized.
            If _accepted Then
                If DataComboBox.Enabled Then
                    DataComboBox.Select()
                ElseIf HoraComboBox.Enabled Then
                    HoraComboBox.Select()
                Else
                    If AlinhamentoPanel.Enabled AndAlso Not bFinaliza Then
                        DireitaRadioButton.Select()
                    Else
                        ' _bFinaliza guards against finalizing the same field twice;
                        ' CampoDataGridView_KeyDown clears it when a new field is opened.
                        If Not _bFinaliza Then
                            FinalizaRegistro()
                            _bFinaliza = True
                        End If
                    End If
                End If
            Else
                Me.BeginInvoke(New MethodInvoker(AddressOf TamanhoTextBox.Select))
            End If
            ' Set on every path that reaches here, rejected or accepted.
            _bVerifica = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro VerificaTamanho", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' With bF12 True it saves the layout and resets the screen; with bF12 False it asks whether
    ''' the selected record is to be added to or changed, and it returns False on that path.
    ''' </summary>
    Private Function VerificaRegistro(ByVal bF12 As Boolean) As Boolean
        ''------------------------------------------------------
        ''FUNCAO : CRIA / ALTERA REGISTRO
        ''SET/2018
        ''------------------------------------------------------
        Dim _loMsg As DialogResult

        Try
            VerificaRegistro = False

            If bF12 Then
                '------------- CRIA OU ALTERA REGISTRO --------------
                If _dtReg.Rows.Count > 0 Then
                    ' A new record, or one where "Alterar" was not chosen, is inserted; only edit
                    ' mode on an existing record is updated.
                    If RegistrosComboBox.Text = "ADICIONAR" OrElse _sModifica <> "Y" Then
                        VerificaRegistro = InsertRegistro()
                    Else
                        VerificaRegistro = UpdateRegistro()
                        ' Fields removed with Delete in the grid wait in _dtDelete and are only
                        ' removed here. When the update succeeds, the result of DeletaCampos
                        ' replaces that of UpdateRegistro.
                        If VerificaRegistro AndAlso _dtDelete.Rows.Count > 0 Then
                            VerificaRegistro = DeletaCampos()
                        End If
                    End If
                Else
                    VerificaRegistro = True
                End If

                ' After a successful save the record list is reloaded and the date, hour and field
                ' inputs are cleared, with the field counter back at zero, before focus returns to
                ' the record combo.
                If VerificaRegistro Then
                    CarregaRegistro()
                    LimpaData()
                    LimpaHora()
                    LimpaRegistro(True)
                    _iQtaRegistro = 0
                    CamposRegistro(False)
                    RegistrosComboBox.Select()
                End If

            Else
                '-------------VERIFICA SE CRIARA OU ALTERARA REGISTRO --------------
                If RegistrosComboBox.Text <> "ADICIONAR" Then
                    ' No maintenance question is asked when focus has already moved to the Excluir
                    ' or F9 buttons, so pressing those is not interrupted by the dialog.
                    If Not ExcluirButton.Focused AndAlso Not F9Button.Focused Then
                        _oMensagem = New SMessages

                        ' The two buttons return No and Yes, labelled "Adicionar" and "Alterar";
                        ' the 32 is passed to SvMsgBox as given.
                        _loMsg = _oMensagem.SvMsgBox("Atenção", "Escolha Manutenção :", _
                                                           32, "No;Yes;", "Adicionar;Alterar;", Me, DialogResult.None, _
                                                           ContentAlignment.MiddleCenter)

                        ' Yes sets edit mode "Y" and No sets "N"; closing the dialog in any other
                        ' way clears the mode and returns focus to the record combo without
                        ' loading anything.
                        Select Case _loMsg
                            Case DialogResult.Yes
                                _sModifica = "Y"

                            Case DialogResult.No
                                _sModifica = "N"

                            Case Else
                                _sModifica = String.Empty
                                RegistrosComboBox.Select()
                        End Select

                        ' CarregaInformacao runs only once a mode has been chosen.
                        If _sModifica <> String.Empty Then
                            CarregaInformacao()
                        End If
                    End If
                Else
                    ' For "ADICIONAR" the mode is cleared, and the first enabled section (header,
                    ' body, footer in that order) is both focused and checked.
                    _sModifica = String.Empty
                    If CabecalhoRadioButton.Enabled Then
                        CabecalhoRadioButton.Select()
                        CabecalhoRadioButton.Checked = True
                    ElseIf CorpoRadioButton.Enabled Then
                        CorpoRadioButton.Select()
                        CorpoRadioButton.Checked = True
                    ElseIf RodapeRadioButton.Enabled Then
                        RodapeRadioButton.Select()
                        RodapeRadioButton.Checked = True
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro VerificaRegistro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Reports whether iPosicao lies outside every field in _dtReg: True when it is free, False as
    ''' soon as one field covers it.
    ''' </summary>
    Private Function VerRegistro(ByVal iPosicao As Integer) As Boolean
        VerRegistro = False

        Try
            If _dtReg.Rows.Count > 0 Then
                For iQtaReg As Integer = 0 To _dtReg.Rows.Count - 1
                    Dim dr As DataRow = _dtReg.Rows(iQtaReg)

                    ' A field is either one segment or a ';' list of segments in INICIO and FINAL,
                    ' and each form is tested in its own way.
                    If dr.Item("INICIO").ToString.IndexOf(";") < 0 Then
                        ' A position inside any field gives False; one outside them all gives True.
                        VerRegistro = Not (Convert.ToInt32(dr.Item("INICIO")) < iPosicao AndAlso Convert.ToInt32(dr.Item("FINAL")) > iPosicao)
                        If Not VerRegistro Then Exit For
                    Else
                        For iQtaOc As Integer = 0 To objSTR.Occurs(dr.Item("INICIO"), ";") - 1
                            ' Each segment is paired by index with the same segment of FINAL, and
                            ' a position equal to a segment's start or end counts as outside it.
                            VerRegistro = Convert.ToInt32(objSTR.RetString(dr.Item("INICIO"), ";", iQtaOc + 1)) >= iPosicao OrElse Convert.ToInt32(objSTR.RetString(dr.Item("FINAL"), ";", iQtaOc + 1)) <= iPosicao
                            If Not VerRegistro Then Exit For
                        Next
                        ' Leaves the outer loop too, so the first covered position decides the
                        ' result.
                        If Not VerRegistro Then Exit For
                    End If
                Next
            End If

        Catch ex As Exception
            ' Errors are rethrown with this method's name added rather than shown, so the caller
            ' must handle them.
            Throw New Exception("Erro VerRegistro" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Enter opens the selected grid field for editing; Delete, in edit mode only, moves the field
    ''' from _dtReg into _dtDelete.
    ''' </summary>
    Private Sub CampoDataGridView_KeyDown(sender As Object, e As KeyEventArgs) Handles CampoDataGridView.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                ' Clearing _bFinaliza lets FinalizaRegistro run once for the newly opened field.
                _bFinaliza = False
                ' The grid stays disabled while the field is edited; Escape in FormLay001_KeyDown
                ' enables it again.
                CampoDataGridView.Enabled = False

                HabTipo(CampoDataGridView.Rows(CampoDataGridView.CurrentRow.Index).Cells("FLAGTIPO").Value)
                e.SuppressKeyPress = True

            ElseIf e.KeyValue = Keys.Delete AndAlso _sModifica = "Y" Then
                ' _dtDelete receives its columns the first time a field is deleted.
                If _dtDelete.Columns.Count = 0 Then
                    DesenharTable(_dtDelete)
                End If

                If _dtReg.Rows.Count > 0 Then
                    With CampoDataGridView.Rows(CampoDataGridView.CurrentRow.Index)
                        For i As Integer = 0 To _dtReg.Rows.Count - 1
                            ' A grid row is matched to its _dtReg row by both Codigo and Seq.
                            If _dtReg.Rows(i)("Codigo") = .Cells("Codigo").Value AndAlso _dtReg.Rows(i)("Seq") = .Cells("Seq").Value Then
                                '------------SALVA DELETADOS TEXT
                                _dtDelete.Rows.Add({Trim(_dtReg.Rows(i)("CODIGO")), Trim(_dtReg.Rows(i)("Descricao")),
                                                    Trim(_dtReg.Rows(i)("FLAGCAMPO")), Trim(_dtReg.Rows(i)("FLAGTIPO")),
                                                    Trim(_dtReg.Rows(i)("TABELA").ToString), Trim(_dtReg.Rows(i)("COLUNA").ToString),
                                                    Trim(_dtReg.Rows(i)("AUXILIAR").ToString), _dtReg.Rows(i)("QTACAMPO"),
                                                    Trim(_dtReg.Rows(i)("FIXO").ToString), _dtReg.Rows(i)("INICIO"),
                                                    _dtReg.Rows(i)("FINAL"), Trim(_dtReg.Rows(i)("COMPLEMENTO").ToString),
                                                    _dtReg.Rows(i)("TAMANHO"), Trim(_dtReg.Rows(i)("ALINHAMENTO").ToString),
                                                    _dtReg.Rows(i)("CASAS"), Trim(_dtReg.Rows(i)("SEPARADOR").ToString),
                                                    _dtReg.Rows(i)("SEQ"), _dtReg.Rows(i)("ALTERACAO"),
                                                    _dtReg.Rows(i)("INICIOANT"), _dtReg.Rows(i)("FINALANT")})

                                ' DataRow.Delete marks the row as deleted, or drops it at once if
                                ' it was added since the last AcceptChanges.
                                _dtReg.Rows(i).Delete()
                                CampoDataGridView.Rows.RemoveAt(CampoDataGridView.CurrentRow.Index)

                                ' Only the first matching row is moved.
                                Exit For
                            End If
                        Next
                    End With
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CampoDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Single Enter handler for most inputs on the form. It picks the next step from the sending
    ''' control's Name, which is read late-bound.
    ''' </summary>
    Private Sub Enter_Registro(sender As Object, e As KeyEventArgs) Handles SmtpTextBox.KeyDown,
                                                                            SenhaSmtpTextBox.KeyDown,
                                                                            EmailTextBox.KeyDown, FtpTextBox.KeyDown,
                                                                            ArquivoTextBox.KeyDown, UsuarioTextBox.KeyDown, FtpSenhaTextBox.KeyDown,
                                                                            CaminhoTextBox.KeyDown,
                                                                            InicioTextBox.KeyDown,
                                                                            DataComboBox.KeyDown, HoraComboBox.KeyDown, RegistrosComboBox.KeyDown,
                                                                            NehumRadioButton.KeyDown, VirgulaRadioButton.KeyDown, PontoRadioButton.KeyDown,
                                                                             DireitaRadioButton.KeyDown, EsquerdaRadioButton.KeyDown, CentroRadioButton.KeyDown,
                                                                             CasasTextBox.KeyDown,
                                                                            FinalTextBox.KeyDown, CompletarTextBox.KeyDown, PrecoRadioButton.KeyDown, SaidaRadioButton.KeyDown, EntradaRadioButton.KeyDown,
                                                                            DescricaoTextBox.KeyDown, TamanhoTextBox.KeyDown, TimerTextBox.KeyDown,
                                                                            CabecalhoRadioButton.KeyDown, CorpoRadioButton.KeyDown, RodapeRadioButton.KeyDown,
                                                                            PromocaoRadioButton.KeyDown

        Try
            If e.KeyValue = Keys.Enter Then
                Select Case sender.name
                    Case "ArquivoTextBox" : UsuarioTextBox.Select()
                    ' Choosing a section opens the record fields; Registro_KeyDown also handles
                    ' Enter on these three buttons and calls CamposRegistro(True) too.
                    Case "CabecalhoRadioButton" : CamposRegistro(True)
                    Case "CaminhoTextBox" : If TimerTextBox.Enabled Then TimerTextBox.Select() Else RegistrosComboBox.Select()
                    Case "CasasTextBox"
                        ' Focus goes to the separator option already checked, or to "Nenhum" when
                        ' neither comma nor point is checked; without a separator panel the field
                        ' is finalized at once.
                        If SeparadorPanel.Enabled Then
                            If VirgulaRadioButton.Checked Then
                                VirgulaRadioButton.Select()
                            ElseIf PontoRadioButton.Checked Then
                                PontoRadioButton.Select()
                            Else
                                NehumRadioButton.Select()
                            End If
                        Else
                            FinalizaRegistro() : _bFinaliza = True
                        End If
                    ' The alignment buttons go to the decimal places input when it is enabled, and
                    ' otherwise validate with bFinaliza True so the field finalizes instead of
                    ' returning to alignment.
                    Case "CentroRadioButton" : If CasasTextBox.Enabled Then CasasTextBox.Select() Else VerificaTamanho(True)
                    Case "CorpoRadioButton" : CamposRegistro(True)
                    ' _accepted is cleared before VerificaComplemento runs.
                    Case "CompletarTextBox" : _accepted = False : VerificaComplemento()
                    Case "DataComboBox" : VerificaData()
                    ' Outside edit mode the description proposes a field appended after the record
                    ' text: with 20 characters in RegistroLabel and description "ABC" this gives
                    ' size 3, start 21 and end 23. Only these three assignments depend on the If,
                    ' and the next two lines always run.
                    Case "DescricaoTextBox" : If _sModifica.ToUpper <> "Y" Then TamanhoTextBox.Text = DescricaoTextBox.Text.Length : InicioTextBox.Text = RegistroLabel.Text.Length + 1 : FinalTextBox.Text = RegistroLabel.Text.Length + Convert.ToInt32(TamanhoTextBox.Text)
                        InicioTextBox.Select()
                        _bVerifica = True
                    Case "DireitaRadioButton" : If CasasTextBox.Enabled Then CasasTextBox.Select() Else VerificaTamanho(True)
                    Case "EmailTextBox" : SmtpTextBox.Select()
                    ' Tipo_KeyDown calls CamposFTP(True) for every other key on these buttons, so
                    ' any key on them reaches CamposFTP.
                    Case "EntradaRadioButton" : CamposFTP(True)
                    Case "EsquerdaRadioButton" : If CasasTextBox.Enabled Then CasasTextBox.Select() Else VerificaTamanho(True)
                    Case "FinalTextBox" : VerificaFinal()
                    Case "FtpSenhaTextBox" : CaminhoTextBox.Select()
                    Case "FtpTextBox" : If ArquivoTextBox.Enabled Then ArquivoTextBox.Select() Else UsuarioTextBox.Select()
                    Case "HoraComboBox" : VerificaHora()
                    Case "InicioTextBox" : VerificaInicio()
                    Case "NehumRadioButton" : FinalizaRegistro() : _bFinaliza = True
                    Case "PontoRadioButton" : FinalizaRegistro() : _bFinaliza = True
                    Case "PrecoRadioButton" : CamposFTP(True)
                    Case "PromocaoRadioButton" : CamposFTP(True)
                    ' _accepted is set before the maintenance question in VerificaRegistro(False).
                    Case "RegistrosComboBox" : _accepted = True : VerificaRegistro(False)
                    Case "RodapeRadioButton" : CamposRegistro(True)
                    Case "SaidaRadioButton" : CamposFTP(True)
                    Case "SenhaSmtpTextBox" : EntradaRadioButton.Select()
                    Case "SmtpTextBox" : SenhaSmtpTextBox.Select()
                    Case "TabelaRadioButton" : CamposRegistro(True)
                    Case "TamanhoTextBox" : VerificaTamanho()
                    Case "TimerTextBox" : RegistrosComboBox.Select()
                    Case "UsuarioTextBox" : FtpSenhaTextBox.Select()
                    Case "VirgulaRadioButton" : FinalizaRegistro() : _bFinaliza = True
                End Select
                ' Suppressing the key keeps Enter from reaching the control once focus has already
                ' been moved.
                e.SuppressKeyPress = True

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Enter_Registro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Form-level shortcuts: F8, F9 and F12 run their buttons' click handlers, F10 opens
    ''' FormVerifica and Escape cancels the field edit. It sees keys from child controls only while
    ''' the form's KeyPreview is on.
    ''' </summary>
    Private Sub FormLay001_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F1
                    If _drFtp IsNot Nothing Then
                        ' F1 shows the last change date from _drFtp, and only when one is loaded.
                        MessageBox.Show("Data Da Última Alteração : " & _drFtp.Item("DTA_ULT_ALTERACAO").ToString)
                    End If

                Case Keys.F8
                    F8Button_Click(sender, New EventArgs)

                Case Keys.F9
                    F9Button_Click(sender, New EventArgs)

                Case Keys.F10
                    '-------CHAMA FORMVERIFICA
                    If _dtReg.Rows.Count > 0 Then
                        ' FormVerifica is shown modally with the current _dtReg and disposed when
                        ' it closes.
                        _oVerifica = New FormVerifica
                        _oVerifica.dtReg = _dtReg
                        _oVerifica.ShowDialog()
                        _oVerifica.Dispose()
                    End If

                Case Keys.F12
                    Call F12Button_Click(sender, New EventArgs)

                Case Keys.Escape
                    '------------ SE PRESSIONAR ESCAPE E ESTIVER EDITANDO, DESFAZ TODAS AS ALTERACOES DO CAMPO
                    If InicioTextBox.Enabled OrElse
                        FinalTextBox.Enabled OrElse
                        TamanhoTextBox.Enabled OrElse
                        CompletarTextBox.Enabled OrElse
                        DataComboBox.Enabled OrElse
                        HoraComboBox.Enabled Then

                        ' The question names the Descricao of the current grid row; any answer
                        ' other than Yes leaves the edit open.
                        If MessageBox.Show("Confirma Cancelar ? " & CampoDataGridView.Rows(CampoDataGridView.CurrentRow.Index).Cells("Descricao").Value & "?",
                                            "Atenção",
                                            MessageBoxButtons.YesNo,
                                            MessageBoxIcon.Question,
                                            MessageBoxDefaultButton.Button1) <> DialogResult.Yes Then

                            Exit Try
                        End If

                        _bVerifica = True
                        ' Undoing clears the inputs, disables them and hands focus back to the
                        ' grid, which is enabled again.
                        LimpaRegistro(False)
                        CamposInformacao(False)
                        CampoDataGridView.Enabled = True
                        CampoDataGridView.Select()
                    End If

                ' F11 is caught and does nothing.
                Case Keys.F11

            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormLay001_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Digits, control keys such as Backspace and punctuation are allowed; punctuation lets ';' be
    ''' typed for multi-segment positions, although it also lets other marks through.
    ''' </summary>
    Private Sub Numeric_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles InicioTextBox.KeyPress,
                                                                                                FinalTextBox.KeyPress,
                                                                                                TamanhoTextBox.KeyPress,
                                                                                                CasasTextBox.KeyPress
        Try
            If Not (Char.IsDigit(e.KeyChar)) AndAlso Not (Char.IsControl(e.KeyChar)) AndAlso Not (Char.IsPunctuation(e.KeyChar)) Then
                e.Handled = True
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Enter on a section button opens the record fields; Enter_Registro handles the same keys as
    ''' well.
    ''' </summary>
    Private Sub Registro_KeyDown(sender As Object, e As KeyEventArgs) Handles RodapeRadioButton.KeyDown, CorpoRadioButton.KeyDown, CabecalhoRadioButton.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                CamposRegistro(True)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Campos_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The timer accepts only numeric characters and control keys, with no punctuation.
    ''' </summary>
    Private Sub TimerTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TimerTextBox.KeyPress
        If Not (Char.IsNumber(e.KeyChar)) AndAlso Not (Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter is left to Enter_Registro, which calls CamposFTP(True) itself, and every other key
    ''' calls it here.
    ''' </summary>
    Private Sub Tipo_KeyDown(sender As Object, e As KeyEventArgs) Handles PromocaoRadioButton.KeyDown, PrecoRadioButton.KeyDown, SaidaRadioButton.KeyDown, EntradaRadioButton.KeyDown
        Try
            Select Case e.KeyValue

                Case Keys.Enter

                Case Else
                    CamposFTP(True)
            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Campos_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

End Class
