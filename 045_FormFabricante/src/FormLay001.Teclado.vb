' Handles keyboard input and field checks for a form that builds a record layout field by field.
' Enter on each input moves focus along a fixed chain, with start, end and size checked against
' the record text shown in RegistroLabel before the field is finished. The field grid opens a
' field on Enter and, in change mode, queues a field for deletion on Delete; function keys save,
' verify or cancel. The methods share form state: _sModifica ("Y" for change, otherwise add),
' _auxFlag as the result of the last check, _bFinaliza against finishing a field twice, _dtReg
' with the layout's fields and _dtDelete with fields to remove when saving.
Imports System.Data.SqlClient
Imports Auxiliares
Imports Auxiliares.Publicas

Partial Public Class FormLay001
    Inherits Form

    ''' <summary>
    ''' Checks the size against start and end, and on success moves focus to the next enabled input
    ''' or finishes the field. bFinaliza is True when called from an alignment button, so focus does
    ''' not go back to the alignment panel. The outcome is kept in _auxFlag, not in the return
    ''' value.
    ''' </summary>
    Private Function VerificaTamanho(Optional bFinaliza As Boolean = False) As Boolean
        Dim sMsg As String = String.Empty
        Try
            ' Cleared first, so every refusal below leaves it False and focus returns to
            ' TamanhoTextBox.
            _auxFlag = False
            If TamanhoTextBox.Text.IndexOf(";") >= 0 Then
                objAUX.AjeitaPath(TamanhoTextBox.Text, ";")
            End If
            ' The start must be filled and numeric once its ';' are removed, so a multi-part value
            ' such as "10;20;" is tested as "1020".
            If Trim(InicioTextBox.Text) = String.Empty OrElse Not objAUX.TestNumero(InicioTextBox.Text.Trim.Replace(";", "")) Then
                If Trim(InicioTextBox.Text) = String.Empty Then
                    sMsg = "Preencha Campo !"
                ElseIf Not objAUX.TestNumero(InicioTextBox.Text.Trim.Replace(";", "")) Then
                    sMsg = "Valor Inválido !"
                End If
                MessageBox.Show("Verifique o Campo Inicial ! " & sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' BeginInvoke posts the Select to the message queue, so focus moves after this key
                ' event has finished, not while the message box is still closing.
                Me.BeginInvoke(New MethodInvoker(AddressOf InicioTextBox.Select))
                _bVerifica = True
                Exit Function
            End If
            If Trim(FinalTextBox.Text) = String.Empty OrElse Not objAUX.TestNumero(FinalTextBox.Text.Trim.Replace(";", "")) Then
                If Trim(FinalTextBox.Text) = String.Empty Then
                    sMsg = "Preencha Campo !"
                ElseIf Not objAUX.TestNumero(FinalTextBox.Text.Trim.Replace(";", "")) Then
                    sMsg = "Valor Inválido !"
                End If
                MessageBox.Show("Verifique o Campo Final ! " & sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                _bVerifica = True
                Me.BeginInvoke(New MethodInvoker(AddressOf FinalTextBox.Select))
                Exit Function
            End If
            ' In change mode ("Y") sizes are not checked and the field passes as it stands.
            If _sModifica.ToUpper <> "Y" Then
                If TamanhoTextBox.Text.IndexOf(";") >= 0 Then
                    _auxFlag = True
                    ' A multi-part size needs the same number of parts in start and end: "5;3;"
                    ' needs values like "1;10;" and "5;12;".
                    If objSTR.Occurs(TamanhoTextBox.Text, ";") <> objSTR.Occurs(InicioTextBox.Text, ";") Then
                        MessageBox.Show("Valor Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        _auxFlag = False
                        Exit Function
                    End If
                    If objSTR.Occurs(TamanhoTextBox.Text, ";") <> objSTR.Occurs(FinalTextBox.Text, ";") Then
                        MessageBox.Show("Valor Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        _auxFlag = False
                        Exit Function
                    End If
                    Dim iCont As Integer = objSTR.Occurs(TamanhoTextBox.Text, ";")
                    Dim iLoop As Integer
                    ' Runs once per ';' in TamanhoTextBox, with RetString indexed from 1. A zero or
                    ' negative size is rejected, and a positive size must equal end - start + 1 for that
                    ' segment.
                    For iLoop = 1 To iCont
                        ' Convert.ToInt32 throws on a non-numeric part; the Catch below reports it
                        ' and _auxFlag stays False.
                        If Convert.ToInt32(objSTR.RetString(TamanhoTextBox.Text, ";", iLoop)) <= 0 OrElse
                            Convert.ToInt32(objSTR.RetString(TamanhoTextBox.Text, ";", iLoop)) <> (Convert.ToInt32(objSTR.RetString(FinalTextBox.Text, ";", iLoop)) - Convert.ToInt32(objSTR.RetString(InicioTextBox.Text, ";", iLoop)) + 1) Then
                            MessageBox.Show("Valor Inválido !" & iLoop & ".", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            _auxFlag = False
                            ' Stops at the first bad part, whose 1-based number is shown in the
                            ' message.
                            Exit For
                        End If
                    Next
                Else
                    _auxFlag = False
                    ' An empty size leaves _auxFlag False, so focus goes back to the size box.
                    If TamanhoTextBox.Text.Trim <> String.Empty Then
                        ' Size must cover start to end inclusive: start 11, end 15 needs size 15 -
                        ' 11 + 1 = 5.
                        If Convert.ToInt32(TamanhoTextBox.Text) <> (Convert.ToInt32(FinalTextBox.Text) - Convert.ToInt32(InicioTextBox.Text) + 1) Then
                            MessageBox.Show("Valor Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ElseIf Convert.ToInt32(FinalTextBox.Text) < RegistroLabel.Text.Length AndAlso Trim(RegistroLabel.Text.Substring(Convert.ToInt32(InicioTextBox.Text), Convert.ToInt32(TamanhoTextBox.Text))) <> String.Empty Then
                            MessageBox.Show("Registro Já Existente na Posição !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ElseIf Convert.ToInt32(FinalTextBox.Text) >= RegistroLabel.Text.Length AndAlso
                            Convert.ToInt32(InicioTextBox.Text) < RegistroLabel.Text.Length AndAlso
                            Trim(RegistroLabel.Text.Substring(Convert.ToInt32(InicioTextBox.Text), RegistroLabel.Text.Length - Convert.ToInt32(InicioTextBox.Text))) <> String.Empty Then
                            MessageBox.Show("Registro Já Existente na Posição !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            _auxFlag = True
                        End If
                    End If
                End If
            Else
                _auxFlag = True
            End If
            ' On success focus moves to the first enabled of date, hour or alignment; when none
            ' remains, the field is finished once.
            If _auxFlag Then
                If DataComboBox.Enabled Then
                    DataComboBox.Select()
                ElseIf HoraComboBox.Enabled Then
                    HoraComboBox.Select()
                ElseIf AlinhamentoPanel.Enabled AndAlso Not bFinaliza Then
                    DireitaRadioButton.Select()
                ElseIf Not _bFinaliza Then
                    ' Checked: the boxes FinalizaRegistro empties are not checked again as the grid takes the focus. On
                    ' Mono the focus given back to this box after a refusal's message arrives late and clears the flag.
                    _bVerifica = True
                    FinalizaRegistro()
                    _bFinaliza = True
                End If
            Else
                ' Deferred for the same reason as the Select calls above.
                Me.BeginInvoke(New MethodInvoker(AddressOf TamanhoTextBox.Select))
            End If
            _bVerifica = True
        Catch ex As Exception
            ' Conversion errors from any step land here and are shown; focus stays where it was.
            MessageBox.Show(ex.Message, "Erro VerificaTamanho", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
        End Try
    End Function 'VerificaTamanho

    ''' <summary>
    ''' With bF12 True, saves the layout and resets the form; with False, handles Enter on the
    ''' record combo by choosing add or change mode. Returns True only when a save succeeds or there
    ''' was nothing to save.
    ''' </summary>
    Private Function VerificaRegistro(bF12 As Boolean) As Boolean
        Dim bRetorno As Boolean
        Dim dlgResult As DialogResult = New DialogResult
        Try
            bRetorno = False
            If bF12 Then
                ' With no fields in _dtReg there is nothing to write, and the form is still reset
                ' as after a save.
                If _dtReg.Rows.Count > 0 Then
                    ' "ADICIONAR" or any mode other than "Y" inserts; change mode updates instead.
                    If RegistrosComboBox.Text = "ADICIONAR" OrElse _sModifica <> "Y" Then
                        bRetorno = InsertRegistro()
                    Else
                        bRetorno = UpdateRegistro()
                        ' Queued deletions run only after a successful update, so a failed update
                        ' leaves _dtDelete untouched.
                        If bRetorno AndAlso _dtDelete.Rows.Count > 0 Then
                            bRetorno = DeletaCampos()
                        End If
                    End If
                Else
                    bRetorno = True
                End If
                If bRetorno Then
                    ' Reloads the saved records and clears all inputs, returning focus to the
                    ' record combo for the next choice.
                    CarregaRegistro()
                    LimpaData()
                    LimpaHora()
                    LimpaRegistro(True)
                    _iQtaRegistro = 0
                    CamposRegistro(False)
                    RegistrosComboBox.Select()
                End If
            Else
                If RegistrosComboBox.Text <> "ADICIONAR" Then
                    ' No prompt while ExcluirButton or F9Button has the focus.
                    If Not ExcluirButton.Focused AndAlso Not F9Button.Focused Then
                        _oMensagem = New SMessages
                        dlgResult = _oMensagem.SvMsgBox("Atenção", "Escolha Manutenção :", MessageBoxIcon.Question, "No;Yes;", "Adicionar;Alterar;", Me, Windows.Forms.DialogResult.None, ContentAlignment.MiddleCenter)
                        Select Case dlgResult
                            Case Windows.Forms.DialogResult.Yes
                                ' "Y" later sends F12 to UpdateRegistro; "N" sends it to
                                ' InsertRegistro.
                                _sModifica = "Y"
                            Case Windows.Forms.DialogResult.No
                                _sModifica = "N"
                            Case Else
                                _sModifica = String.Empty
                                RegistrosComboBox.Select()
                        End Select
                        ' Cancelling the dialog clears _sModifica, so CarregaInformacao
                        ' runs only after a choice.
                        If _sModifica <> String.Empty Then
                            CarregaInformacao()
                        End If
                    End If
                Else
                    ' A new record starts in add mode, with the first enabled section button
                    ' (header, body or footer) selected and checked.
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
        Finally
        End Try
        Return bRetorno
    End Function 'VerificaRegistro

    ''' <summary>
    ''' Tells whether a position falls outside every field in _dtReg: True if no field covers it,
    ''' False on the first field that does. An empty table gives False.
    ''' </summary>
    Private Function VerRegistro(iPosicao As Integer) As Boolean
        Dim bRetorno As Boolean
        Try
            bRetorno = False
            If _dtReg.Rows.Count > 0 Then
                Dim iCont As Integer = _dtReg.Rows.Count
                Dim iLoop As Integer
                Dim iLoop2 As Integer
                ' The loop stops on the first hit, so True only survives when every row has been
                ' checked.
                For iLoop = 0 To iCont - 1
                    With _dtReg.Rows(iLoop)
                        If .Item("INICIO").ToString.IndexOf(";") < 0 Then
                            ' Bounds are exclusive. For INICIO 10 and FINAL 14, positions 11 to 13
                            ' are inside, while 10 and 14 give True. A position inside any field
                            ' gives False; one outside them all gives True.
                            If (Convert.ToInt32(.Item("INICIO")) < iPosicao AndAlso Convert.ToInt32(.Item("FINAL")) > iPosicao) Then
                                bRetorno = False
                                Exit For
                            Else
                                bRetorno = True
                            End If
                        Else
                            ' Each segment is checked the same way; a position inside one of them
                            ' ends both loops with False.
                            For iLoop2 = 0 To objSTR.Occurs(.Item("INICIO"), ";") - 1
                                ' RetString is 1-based, hence iLoop2 + 1; the number of ';' gives
                                ' the number of parts.
                                If Convert.ToInt32(objSTR.RetString(.Item("INICIO"), ";", iLoop2 + 1)) >= iPosicao OrElse
                                   Convert.ToInt32(objSTR.RetString(.Item("FINAL"), ";", iLoop2 + 1)) <= iPosicao Then
                                    bRetorno = True
                                Else
                                    bRetorno = False
                                    Exit For
                                End If
                            Next
                            If Not bRetorno Then Exit For
                        End If
                    End With
                Next
            End If
        Catch ex As Exception
            ' Rethrown with the method name so the caller's handler can show where it failed.
            Throw New Exception("Erro VerRegistro" & vbCrLf & ex.Message)
        End Try
        Return bRetorno
    End Function 'VerRegistro

    ''' <summary>
    ''' Enter opens the current grid field for editing; Delete, in change mode, moves it from _dtReg
    ''' into _dtDelete for removal on the next save.
    ''' </summary>
    Private Sub CampoDataGridView_KeyDown(sender As Object, e As KeyEventArgs) Handles CampoDataGridView.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                ' Cleared so VerificaTamanho can finish this field once it passes.
                _bFinaliza = False
                If CampoDataGridView.CurrentRow IsNot Nothing Then
                    ' The grid stays disabled until the field is finished or Escape is pressed,
                    ' which enables it again.
                    CampoDataGridView.Enabled = False
                    HabTipo(CampoDataGridView.Rows(CampoDataGridView.CurrentRow.Index).Cells("FLAGTIPO").Value)
                End If
                ' Stops the grid from moving to the next row on Enter.
                e.SuppressKeyPress = True
            ElseIf e.KeyValue = Keys.Delete Then
                If _sModifica = "Y" Then
                    If _dtDelete.Columns.Count = 0 Then
                        ' _dtDelete gets its columns the first time a field is deleted; the values
                        ' below are added in that column order.
                        DesenharTable(_dtDelete)
                    End If
                    If _dtReg.Rows.Count > 0 Then
                        With CampoDataGridView.Rows(CampoDataGridView.CurrentRow.Index)
                            For iLoop = 0 To _dtReg.Rows.Count - 1
                                ' A field is found by both Codigo and Seq of the grid row.
                                If _dtReg.Rows(iLoop).Item("Codigo") = .Cells("Codigo").Value AndAlso
                                _dtReg.Rows(iLoop).Item("Seq") = .Cells("Seq").Value Then
                                    _dtDelete.Rows.Add(Trim(_dtReg.Rows(iLoop).Item("CODIGO")), Trim(_dtReg.Rows(iLoop).Item("Descricao")), Trim(_dtReg.Rows(iLoop).Item("FLAGCAMPO")),
                                           Trim(_dtReg.Rows(iLoop).Item("FLAGTIPO")), Trim(_dtReg.Rows(iLoop).Item("TABELA").ToString), Trim(_dtReg.Rows(iLoop).Item("COLUNA").ToString), Trim(_dtReg.Rows(iLoop).Item("AUXILIAR").ToString),
                                           _dtReg.Rows(iLoop).Item("QTACAMPO"), Trim(_dtReg.Rows(iLoop).Item("FIXO").ToString), _dtReg.Rows(iLoop).Item("INICIO"),
                                           _dtReg.Rows(iLoop).Item("FINAL"), Trim(_dtReg.Rows(iLoop).Item("COMPLEMENTO").ToString), _dtReg.Rows(iLoop).Item("TAMANHO"),
                                           Trim(_dtReg.Rows(iLoop).Item("ALINHAMENTO").ToString), _dtReg.Rows(iLoop).Item("CASAS"), Trim(_dtReg.Rows(iLoop).Item("SEPARADOR").ToString), _dtReg.Rows(iLoop).Item("SEQ"),
                                           _dtReg.Rows(iLoop).Item("ALTERACAO"), _dtReg.Rows(iLoop).Item("INICIOANT"), _dtReg.Rows(iLoop).Item("FINALANT"))
                                    ' Delete marks a loaded row as Deleted (a row added since the
                                    ' last AcceptChanges is removed outright); DeletaCampos later
                                    ' uses the copy in _dtDelete.
                                    _dtReg.Rows(iLoop).Delete()
                                    CampoDataGridView.Rows.RemoveAt(CampoDataGridView.CurrentRow.Index)
                                    Exit For
                                End If
                            Next
                        End With
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CampoDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
        End Try
    End Sub 'CampoDataGridView_KeyDown

    ' The grid is only read (EditProgrammatically, and nothing calls BeginEdit): Mono opens an editing box on a
    ' click on the current row all the same, which would take Enter from the grid.
    Private Sub CampoDataGridView_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles CampoDataGridView.CellBeginEdit
        ' Cancels every edit the grid would start.
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' One Enter handler for the form's inputs: it picks the next step from the sender's name,
    ''' either moving focus along the input chain or running that field's check. The header, body
    ''' and footer buttons are also handled by Registro_KeyDown, so both handlers run for the same
    ''' key.
    ''' </summary>
    Private Sub Enter_Registro(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles ArquivoTextBox.KeyDown,
                                                                                                  CabecalhoRadioButton.KeyDown,
                                                                                                  CaminhoTextBox.KeyDown,
                                                                                                  CasasTextBox.KeyDown,
                                                                                                  CentroRadioButton.KeyDown,
                                                                                                  CorpoRadioButton.KeyDown,
                                                                                                  CompletarTextBox.KeyDown,
                                                                                                  DataComboBox.KeyDown,
                                                                                                  DescricaoTextBox.KeyDown,
                                                                                                  DireitaRadioButton.KeyDown,
                                                                                                  EmailTextBox.KeyDown,
                                                                                                  EntradaRadioButton.KeyDown,
                                                                                                  EsquerdaRadioButton.KeyDown,
                                                                                                  FinalTextBox.KeyDown,
                                                                                                  FtpSenhaTextBox.KeyDown,
                                                                                                  FtpTextBox.KeyDown,
                                                                                                  HoraComboBox.KeyDown,
                                                                                                  InicioTextBox.KeyDown,
                                                                                                  NehumRadioButton.KeyDown,
                                                                                                  PontoRadioButton.KeyDown,
                                                                                                  PrecoRadioButton.KeyDown,
                                                                                                  PromocaoRadioButton.KeyDown,
                                                                                                  RegistrosComboBox.KeyDown,
                                                                                                  RodapeRadioButton.KeyDown,
                                                                                                  SaidaRadioButton.KeyDown,
                                                                                                  SenhaSmtpTextBox.KeyDown,
                                                                                                  SmtpTextBox.KeyDown,
                                                                                                  TamanhoTextBox.KeyDown,
                                                                                                  TimerTextBox.KeyDown,
                                                                                                  UsuarioTextBox.KeyDown,
                                                                                                  VirgulaRadioButton.KeyDown


        Try
            If e.KeyValue = Keys.Enter Then
                ' Late-bound read of the control's Name; each Case string must match a control
                ' name exactly.
                Select Case sender.name
                    Case "ArquivoTextBox"
                        UsuarioTextBox.Select()
                    Case "CabecalhoRadioButton"
                        CamposRegistro(True)
                    Case "CaminhoTextBox"
                        If TimerTextBox.Enabled Then
                            TimerTextBox.Select()
                        Else
                            RegistrosComboBox.Select()
                        End If
                    Case "CasasTextBox"
                        If SeparadorPanel.Enabled Then
                            If VirgulaRadioButton.Checked Then
                                VirgulaRadioButton.Select()
                            ElseIf PontoRadioButton.Checked Then
                                PontoRadioButton.Select()
                            Else
                                NehumRadioButton.Select()
                            End If
                        Else
                            ' No separator to choose, so decimal places is the last input and the
                            ' field is finished here.
                            FinalizaRegistro()
                            _bFinaliza = True
                        End If
                    Case "CentroRadioButton"
                        If CasasTextBox.Enabled Then
                            CasasTextBox.Select()
                        Else
                            ' No decimal places for this field, so the size check runs with
                            ' bFinaliza True to avoid selecting the alignment panel again.
                            VerificaTamanho(True)
                        End If
                    Case "CorpoRadioButton"
                        CamposRegistro(True)
                    Case "CompletarTextBox"
                        ' Cleared so VerificaComplemento starts from a failed state.
                        _auxFlag = False
                        VerificaComplemento()
                    Case "DataComboBox"
                        VerificaData()
                    Case "DescricaoTextBox"
                        If _sModifica.ToUpper <> "Y" Then
                            ' In add mode the new field is proposed right after the current
                            ' record: for a label of 20 characters and the description "PRECO",
                            ' size 5, start 21 and end 25.
                            TamanhoTextBox.Text = DescricaoTextBox.Text.Length
                            InicioTextBox.Text = RegistroLabel.Text.Length + 1
                            FinalTextBox.Text = RegistroLabel.Text.Length + Convert.ToInt32(TamanhoTextBox.Text)
                        End If
                        InicioTextBox.Select()
                        _bVerifica = True
                    Case "DireitaRadioButton"
                        If CasasTextBox.Enabled Then
                            CasasTextBox.Select()
                        Else
                            VerificaTamanho(True)
                        End If
                    Case "EmailTextBox"
                        SmtpTextBox.Select()
                    Case "EntradaRadioButton"
                        CamposFTP(True)
                    Case "EsquerdaRadioButton"
                        If CasasTextBox.Enabled Then
                            CasasTextBox.Select()
                        Else
                            VerificaTamanho(True)
                        End If
                    Case "FinalTextBox"
                        VerificaFinal()
                    Case "FtpSenhaTextBox"
                        CaminhoTextBox.Select()
                    Case "FtpTextBox"
                        If ArquivoTextBox.Enabled Then
                            ArquivoTextBox.Select()
                        Else
                            UsuarioTextBox.Select()
                        End If
                    Case "HoraComboBox"
                        VerificaHora()
                    Case "InicioTextBox"
                        VerificaInicio()
                    Case "NehumRadioButton"
                        ' The separator is the last input, so Enter on any separator button
                        ' finishes the field.
                        FinalizaRegistro()
                        _bFinaliza = True
                    Case "PontoRadioButton"
                        FinalizaRegistro()
                        _bFinaliza = True
                    Case "PrecoRadioButton"
                        CamposFTP(True)
                    Case "PromocaoRadioButton"
                        CamposFTP(True)
                    Case "RegistrosComboBox"
                        ' Set before VerificaRegistro so the flag reads as passed while the mode
                        ' prompt runs.
                        _auxFlag = True
                        VerificaRegistro(False)
                    Case "RodapeRadioButton"
                        CamposRegistro(True)
                    Case "SaidaRadioButton"
                        CamposFTP(True)
                    Case "SenhaSmtpTextBox"
                        EntradaRadioButton.Select()
                    Case "SmtpTextBox"
                        SenhaSmtpTextBox.Select()
                    Case "TabelaRadioButton"
                        CamposRegistro(True)
                    Case "TamanhoTextBox"
                        VerificaTamanho()
                    Case "TimerTextBox"
                        RegistrosComboBox.Select()
                    Case "UsuarioTextBox"
                        FtpSenhaTextBox.Select()
                    Case "VirgulaRadioButton"
                        FinalizaRegistro()
                        _bFinaliza = True
                End Select
                ' Stops the Enter key from reaching the control and producing a beep or a
                ' character.
                e.SuppressKeyPress = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Enter_Registro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
        End Try
    End Sub 'Enter_Registro

    ''' <summary>
    ''' Form-level keys: Enter is forwarded to the grid, and the function keys run the same handlers
    ''' as the matching buttons, so a key and a click take one path.
    ''' </summary>
    Private Sub FormLay001_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try

            Select Case e.KeyValue
                Case Keys.Enter
                    ' Mono's grid moves to the next row after its own KeyDown handlers, handled or not: the field's
                    ' row is opened here, before the grid takes the key, as on .NET.
                    If ActiveControl Is CampoDataGridView Then CampoDataGridView_KeyDown(CampoDataGridView, e)
                Case Keys.F1
                    If _drFtp IsNot Nothing Then
                        ' Shows the last change date of the loaded transfer record, only once one
                        ' has been loaded into _drFtp.
                        MessageBox.Show("Data Da Última Alteração : " & _drFtp("DTA_ULT_ALTERACAO").ToString)
                    End If
                Case Keys.F8
                    F8Button_Click(sender, New EventArgs)
                Case Keys.F9
                    F9Button_Click(sender, New EventArgs)
                Case Keys.F10
                    If _dtReg.Rows.Count > 0 Then
                        ' The verification form gets _dtReg and is shown modally, then disposed
                        ' once closed; nothing opens when no fields exist.
                        _oVerifica = New FormVerifica()
                        _oVerifica.dtReg = _dtReg
                        _oVerifica.ShowDialog()
                        _oVerifica.Dispose()
                    End If
                Case Keys.F12
                    F12Button_Click(sender, New EventArgs)
                Case Keys.Escape
                    ' Cancelling is offered only while a field is being edited, shown by any of
                    ' its inputs being enabled.
                    If InicioTextBox.Enabled OrElse FinalTextBox.Enabled OrElse
                        TamanhoTextBox.Enabled OrElse CompletarTextBox.Enabled OrElse
                        DataComboBox.Enabled OrElse HoraComboBox.Enabled Then
                        ' The prompt names the description of the current grid row. With no
                        ' current row the description is left out.
                        If MessageBox.Show("Confirma Cancelar ? " & If(CampoDataGridView.CurrentRow Is Nothing, String.Empty, CampoDataGridView.CurrentRow.Cells("Descricao").Value) & "?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                            _bVerifica = True
                            ' Clears the field inputs and disables them, then gives control back
                            ' to the grid that Enter had disabled.
                            LimpaRegistro(False)
                            CamposInformacao(False)
                            CampoDataGridView.Enabled = True
                            CampoDataGridView.Select()
                        End If
                    End If
                Case Keys.F11
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormLay001_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
        End Try
    End Sub 'FormLay001_KeyDown

    ''' <summary>
    ''' Lets through digits, control keys such as Backspace, and punctuation, so ';' can be typed to
    ''' separate parts of multi-part values.
    ''' </summary>
    Private Sub Numeric_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TamanhoTextBox.KeyPress,
                                                                                   InicioTextBox.KeyPress,
                                                                                   FinalTextBox.KeyPress,
                                                                                   CasasTextBox.KeyPress
        Try
            ' Any other character is dropped by marking the key press handled.
            If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsPunctuation(e.KeyChar) Then
                e.Handled = True
            End If
        Catch ex As Exception
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Enter on a section button enables the record inputs for that section.
    ''' </summary>
    Private Sub Registro_KeyDown(sender As Object, e As KeyEventArgs) Handles CabecalhoRadioButton.KeyDown,
                                                                              CorpoRadioButton.KeyDown,
                                                                              RodapeRadioButton.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                CamposRegistro(True)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Campos_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
        End Try
    End Sub 'Registro_KeyDown

    Private Sub TimerTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TimerTextBox.KeyPress
        ' Char.IsNumber also accepts Unicode numeric characters beyond 0 to 9; control keys pass
        ' so editing still works.
        If Not Char.IsNumber(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub


    Private Sub CabecalhoRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles CabecalhoRadioButton.CheckedChanged

    End Sub

    ''' <summary>
    ''' Fires for the four type buttons and calls CamposFTP(True) for every key except Enter.
    ''' </summary>
    Private Sub Tipo_KeyDown(sender As Object, e As KeyEventArgs) Handles PromocaoRadioButton.KeyDown,
                                                                          PrecoRadioButton.KeyDown,
                                                                          SaidaRadioButton.KeyDown,
                                                                          EntradaRadioButton.KeyDown
        Try
            If e.KeyValue <> Keys.Enter Then
                CamposFTP(True)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Campos_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
        End Try
    End Sub

End Class 'FormLay001
'FormFabricante
