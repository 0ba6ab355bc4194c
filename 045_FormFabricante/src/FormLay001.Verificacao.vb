' Validation and loading routines for the field-editing part of a layout form. VerDados copies the
' selected grid row into the edit controls, and VerificaFlag turns the checked radio buttons into
' one-letter codes. The other routines check the complement, date, time, identifier, start and end
' inputs, either refusing the value and returning focus to the field or moving focus on or calling
' FinalizaRegistro. They share _auxFlag, _auxText and _bVerifica. When _sModifica is "Y", an
' existing row is being edited: VerDados loads it, and the start and end checks skip the
' VerRegistro and size-consistency tests.
Imports Auxiliares.Publicas
Imports Almevik.ProPublicas

Partial Public Class FormLay001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True unless reading the current row throws. It does nothing unless in edit mode with
    ''' at least one grid row.
    ''' </summary>
    Private Function VerDados() As Boolean
        Dim iLinha As Integer = -1

        Try
            VerDados = True
            If _sModifica = "Y" Then
                If CampoDataGridView.RowCount > 0 Then
                    iLinha = CampoDataGridView.CurrentRow.Index
                    With CampoDataGridView.Rows(iLinha)
                        ' Every text control is cleared first so that no value from the previously
                        ' selected row survives. FIXO then goes to only one of the three controls
                        ' that receive it.
                        HoraComboBox.Text = String.Empty
                        DataComboBox.Text = String.Empty
                        DescricaoTextBox.Text = String.Empty
                        InicioTextBox.Text = String.Empty
                        FinalTextBox.Text = String.Empty
                        CompletarTextBox.Text = String.Empty
                        TamanhoTextBox.Text = String.Empty
                        CasasTextBox.Text = String.Empty
                        ' FIXO is routed by FLAGTIPO: "H" sends it to the hour combo, "A" to the
                        ' date combo, and any other type to the description box.
                        If .Cells("FLAGTIPO").Value <> "H" AndAlso .Cells("FLAGTIPO").Value <> "A" Then
                            DescricaoTextBox.Text = CStr(.Cells("FIXO").Value)
                        End If
                        InicioTextBox.Text = CStr(.Cells("INICIO").Value)
                        FinalTextBox.Text = CStr(.Cells("FINAL").Value)
                        CompletarTextBox.Text = CStr(.Cells("COMPLEMENTO").Value)
                        TamanhoTextBox.Text = CStr(.Cells("TAMANHO").Value)

                        If .Cells("FLAGTIPO").Value = "H" Then
                            HoraComboBox.Text = CStr(.Cells("FIXO").Value)
                        End If
                        If .Cells("FLAGTIPO").Value = "A" Then
                            DataComboBox.Text = CStr(.Cells("FIXO").Value)
                        End If
                        ' Unrecognised ALINHAMENTO or Separador codes check no radio button, so
                        ' the previous selection stays as it was.
                        If .Cells("ALINHAMENTO").Value = "C" Then
                            CentroRadioButton.Checked = True
                        ElseIf .Cells("ALINHAMENTO").Value = "D" Then
                            DireitaRadioButton.Checked = True
                        ElseIf .Cells("ALINHAMENTO").Value = "E" Then
                            EsquerdaRadioButton.Checked = True
                        End If
                        If .Cells("Separador").Value = "N" Then
                            NehumRadioButton.Checked = True
                        ElseIf .Cells("Separador").Value = "P" Then
                            PontoRadioButton.Checked = True
                        ElseIf .Cells("Separador").Value = "V" Then
                            VirgulaRadioButton.Checked = True
                        End If
                        ' CasasTextBox is cleared above and written only when CASAS is above
                        ' zero.
                        If .Cells("CASAS").Value > 0 Then
                            CasasTextBox.Text = CStr(.Cells("CASAS").Value)
                        End If

                    End With
                End If
            End If

        Catch ex As Exception
            ' A bad cell value, such as a non-numeric CASAS compared with 0, ends here and the
            ' method reports False.
            VerDados = False
        End Try

    End Function

    ''' <summary>
    ''' When bRegistro is True, the record section maps to C, P or R, and T if none of those is
    ''' checked. Otherwise the file type maps to P, E, S or M, or an empty string if none is
    ''' checked.
    ''' </summary>
    Private Function VerificaFlag(ByVal bRegistro As Boolean) As String
        Try
            VerificaFlag = String.Empty
            If bRegistro Then
                If CabecalhoRadioButton.Checked = True Then
                    VerificaFlag = VerificaFlag + "C"
                ElseIf CorpoRadioButton.Checked = True Then
                    VerificaFlag = VerificaFlag + "P"
                ElseIf RodapeRadioButton.Checked = True Then
                    VerificaFlag = VerificaFlag + "R"
                Else
                    VerificaFlag = VerificaFlag + "T"
                End If
            Else
                If PrecoRadioButton.Checked = True Then
                    VerificaFlag = "P"
                ElseIf EntradaRadioButton.Checked = True Then
                    VerificaFlag = "E"
                ElseIf SaidaRadioButton.Checked = True Then
                    VerificaFlag = "S"
                ElseIf PromocaoRadioButton.Checked = True Then
                    VerificaFlag = "M"
                End If
            End If

        Catch ex As Exception
            ' Any exception yields an empty code rather than a partial one.
            VerificaFlag = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Complement checks apply only to price layouts, while _auxFlag is False and F9Button does not
    ''' have focus. Every other case just moves focus to TamanhoTextBox.
    ''' </summary>
    Private Function VerificaComplemento() As Boolean
        Try

            If _auxFlag = False AndAlso Not F9Button.Focused AndAlso PrecoRadioButton.Checked Then
                ' The current row's COLUNA is compared with the enum member's name, so this branch
                ' matches only when the cell holds exactly that text.
                If CampoDataGridView.Rows(CampoDataGridView.CurrentRow.Index).Cells("COLUNA").Value = Campos.STATUS_PRODUTO.ToString() Then
                    If CompletarTextBox.Text <> "A" AndAlso CompletarTextBox.Text <> "E" Then
                        MessageBox.Show("Digite  A  Para Ativo ou  E Para Excluído !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' BeginInvoke queues the Select until the current event and the message
                        ' box have finished, so focus really returns to the rejected field.
                        Me.BeginInvoke(New MethodInvoker(AddressOf CompletarTextBox.Select))
                    Else
                        ' Setting _auxFlag before finalising makes any later call skip the checks
                        ' above and go straight to TamanhoTextBox.
                        _auxFlag = True
                        Call FinalizaRegistro()
                    End If
                ElseIf CampoDataGridView.Rows(CampoDataGridView.CurrentRow.Index).Cells("COLUNA").Value = Campos.COD_LINHA_PRODUTO.ToString() AndAlso Not InicioTextBox.Enabled AndAlso Not FinalTextBox.Enabled AndAlso Not TamanhoTextBox.Enabled Then
                    If Trim(CompletarTextBox.Text) <> String.Empty Then
                        _auxTable = New DataTable
                        _oComando.CommandText = CommandFabricante.LinhaProduto(Trim(CompletarTextBox.Text))
                        ' A line code is accepted only if the query succeeds and returns at least
                        ' one row. A blank code is rejected without querying.
                        If _sql.GenericReadSql(_auxTable, _oComando, "Linha", Nothing, True) AndAlso _auxTable.Rows.Count > 0 Then
                            _auxFlag = True
                            Call FinalizaRegistro()
                        Else
                            MessageBox.Show("Código de Linha Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Me.BeginInvoke(New MethodInvoker(AddressOf CompletarTextBox.Select))
                        End If
                    Else
                        MessageBox.Show("Código de Linha Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.BeginInvoke(New MethodInvoker(AddressOf CompletarTextBox.Select))
                    End If
                Else
                    ' Any other column on a price layout needs no complement check. It is marked
                    ' done and focus moves on.
                    _auxFlag = True
                    TamanhoTextBox.Select()
                End If
            Else
                TamanhoTextBox.Select()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro VerificaComplemento", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Tamanho must be non-blank and pass TestNumero. The date combo's text length must then equal
    ''' it; for example, Tamanho 8 accepts only an 8-character date text.
    ''' </summary>
    Private Function VerificaData() As Boolean
        Try
            VerificaData = False
            If TamanhoTextBox.Text.Trim = String.Empty OrElse (TamanhoTextBox.Text.Trim <> String.Empty AndAlso Not objAUX.TestNumero(TamanhoTextBox.Text.Trim)) Then
                MessageBox.Show("Valor Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.BeginInvoke(New MethodInvoker(AddressOf TamanhoTextBox.Select))
            Else
                If DataComboBox.Text.Length <> Convert.ToInt32(TamanhoTextBox.Text) Then
                    MessageBox.Show("Valor Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.BeginInvoke(New MethodInvoker(AddressOf DataComboBox.Select))
                Else
                    ' With alignment enabled, focus moves to the alignment choice. Otherwise the
                    ' record is finished now.
                    If AlinhamentoPanel.Enabled = True Then
                        DireitaRadioButton.Select()
                    Else
                        Call FinalizaRegistro()
                    End If
                    ' _bVerifica is set only when the length matched.
                    _bVerifica = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro VerificaData", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Same length rule as VerificaData, but Tamanho is not pre-checked. A blank or non-numeric
    ''' value throws in Convert.ToInt32 and is shown as an error.
    ''' </summary>
    Private Function VerificaHora() As Boolean
        Try
            If HoraComboBox.Text.Length <> Convert.ToInt32(TamanhoTextBox.Text) Then
                MessageBox.Show("Valor Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.BeginInvoke(New MethodInvoker(AddressOf HoraComboBox.Select))
            Else
                If AlinhamentoPanel.Enabled = True Then
                    DireitaRadioButton.Select()
                Else
                    Call FinalizaRegistro()
                End If
                _bVerifica = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro VerificaHora", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    Private Function VerificaIdentificador() As Boolean
        Dim rowsReg() As DataRow = Nothing
        Try
            ' Price and promotion layouts need no identifier field, so they pass at once.
            If PrecoRadioButton.Checked OrElse PromocaoRadioButton.Checked Then
                VerificaIdentificador = True
                Exit Function
            End If

            ' With no registered fields yet, there is nothing to require and the check passes.
            If _dtReg.Rows.Count > 0 Then
                If CabecalhoRadioButton.Checked Then
                    If EntradaRadioButton.Checked OrElse SaidaRadioButton.Checked Then
                        ' Entry and exit headers need their identifier field (IDE_CAMPO 12),
                        ' bodies theirs (7), and footers of any file type theirs (12). Any other
                        ' combination leaves rowsReg as Nothing and returns False.
                        rowsReg = _dtReg.Select("IDE_CAMPO = '" & CStr(CInt(Identificador.EntSaiCabecalho)) & "'")
                    End If
                ElseIf CorpoRadioButton.Checked Then
                    If EntradaRadioButton.Checked OrElse SaidaRadioButton.Checked Then
                        rowsReg = _dtReg.Select("IDE_CAMPO = '" & CStr(CInt(Identificador.EntSaiCorpo)) & "'")
                    ElseIf PromocaoRadioButton.Checked Then
                        rowsReg = _dtReg.Select("IDE_CAMPO = '" & CStr(CInt(Identificador.PromoCorpo)) & "'")
                    End If
                ElseIf RodapeRadioButton.Checked Then
                    rowsReg = _dtReg.Select("IDE_CAMPO = '" & CStr(CInt(Identificador.EntSaiRodape)) & "'")
                End If
                ' Passes only when at least one row in _dtReg carries the required IDE_CAMPO
                ' value.
                If Not rowsReg Is Nothing Then
                    VerificaIdentificador = rowsReg.Length > 0
                Else
                    VerificaIdentificador = False
                End If
            Else
                VerificaIdentificador = True
            End If

        Catch ex As Exception
            ' A failed Select also counts as a missing identifier.
            VerificaIdentificador = False
            MessageBox.Show(ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Handles the start position, either as one number or as a ";"-terminated list. It then
    ''' derives Final as start plus size minus one for each entry.
    ''' </summary>
    Private Function VerificaInicio() As Boolean
        Try
            ' Both shared values are reset because this routine rebuilds _auxText and reports
            ' success through _auxFlag.
            _auxFlag = False
            _auxText = String.Empty
            If InicioTextBox.Text.IndexOf(";") >= 0 Then
                objAUX.AjeitaPath(InicioTextBox.Text, ";")
                _auxFlag = True
                If _sModifica <> "Y" Then
                    ' For each listed start within RegistroLabel's length, a new record is refused
                    ' when VerRegistro returns True for it. Starts beyond that length skip the
                    ' test.
                    For i As Integer = 1 To objSTR.Occurs(InicioTextBox.Text, ";")
                        If Convert.ToInt32(objSTR.RetString(InicioTextBox.Text, ";", i)) <= RegistroLabel.Text.Length Then
                            If VerRegistro(Convert.ToInt32(objSTR.RetString(InicioTextBox.Text, ";", i))) Then
                                MessageBox.Show("Valor Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Me.BeginInvoke(New MethodInvoker(AddressOf InicioTextBox.Select))
                                _auxFlag = False
                                Exit For
                            Else
                                _bVerifica = True
                            End If
                        End If
                        ' End positions are built only when Final already holds as many ";"
                        ' entries as Inicio. For example, Inicio "1;5;" and Tamanho "4;3;" give
                        ' "4;7;".
                        If FinalTextBox.Text <> String.Empty AndAlso objSTR.Occurs(FinalTextBox.Text, ";") = objSTR.Occurs(InicioTextBox.Text, ";") Then
                            _auxText += CStr((Convert.ToInt32(objSTR.RetString(InicioTextBox.Text, ";", i))) + (Convert.ToInt32(objSTR.RetString(TamanhoTextBox.Text, ";", i))) - 1) + ";"
                        End If
                    Next
                    If Not _auxFlag Then
                        Me.BeginInvoke(New MethodInvoker(AddressOf InicioTextBox.Select))
                    Else
                        ' If the counts differed or Final was blank, _auxText is still empty and
                        ' Final is cleared here.
                        FinalTextBox.Text = _auxText
                        FinalTextBox.Select()
                    End If
                Else
                    ' Edit mode rebuilds the end list the same way, without the VerRegistro test.
                    If FinalTextBox.Text <> String.Empty AndAlso objSTR.Occurs(FinalTextBox.Text, ";") = objSTR.Occurs(InicioTextBox.Text, ";") Then
                        For i As Integer = 1 To objSTR.Occurs(InicioTextBox.Text, ";")
                            _auxText += CStr((Convert.ToInt32(objSTR.RetString(InicioTextBox.Text, ";", i))) + (Convert.ToInt32(objSTR.RetString(TamanhoTextBox.Text, ";", i))) - 1) + ";"
                        Next
                    End If
                    FinalTextBox.Text = _auxText
                    FinalTextBox.Select()
                End If
            Else
                ' Single start: for a new record it is tested with VerRegistro only when it lies
                ' within RegistroLabel's length.
                If _sModifica <> "Y" AndAlso Convert.ToInt32(InicioTextBox.Text) <= RegistroLabel.Text.Length Then
                    If VerRegistro(Convert.ToInt32(InicioTextBox.Text)) Then
                        MessageBox.Show("Valor Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.BeginInvoke(New MethodInvoker(AddressOf InicioTextBox.Select))
                        Exit Function
                    Else
                        _bVerifica = True
                    End If
                End If
                If TamanhoTextBox.Text.Trim <> String.Empty Then
                    ' For example, Inicio 10 and Tamanho 5 give Final 14. A non-numeric Inicio
                    ' throws and is reported by the handler.
                    FinalTextBox.Text = CStr((Convert.ToInt32(InicioTextBox.Text) + Convert.ToInt32(TamanhoTextBox.Text)) - 1)
                End If
                FinalTextBox.Select()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro VerificaInicio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Checks the end position against start and size, then fills Tamanho from Final minus Inicio
    ''' plus one when that can be derived.
    ''' </summary>
    Private Function VerificaFinal() As Boolean
        Dim sTamanho As String = String.Empty

        Try
            _auxFlag = False
            ' Consistency is checked only for new records. Edit mode accepts the values as they
            ' are.
            If _sModifica <> "Y" Then
                ' List case: an entry fails if its end is 0, or if its size is positive but
                ' differs from end minus start plus one. The message names the failing entry.
                If FinalTextBox.Text.IndexOf(";") >= 0 AndAlso TamanhoTextBox.Text.IndexOf(";") >= 0 Then
                    _auxFlag = True
                    objAUX.AjeitaPath(FinalTextBox.Text, ";")
                    objAUX.AjeitaPath(TamanhoTextBox.Text, ";")
                    For i As Integer = 1 To objSTR.Occurs(FinalTextBox.Text, ";")
                        If Convert.ToInt32(objSTR.RetString(FinalTextBox.Text, ";", i)) = 0 OrElse _
                            (Convert.ToInt32(objSTR.RetString(TamanhoTextBox.Text, ";", i)) > 0 AndAlso _
                             Convert.ToInt32(objSTR.RetString(TamanhoTextBox.Text, ";", i)) <> (Convert.ToInt32(objSTR.RetString(FinalTextBox.Text, ";", i)) - Convert.ToInt32(objSTR.RetString(InicioTextBox.Text, ";", i)) + 1)) Then
                            MessageBox.Show("Valor Inválido ! " & CStr(i) & ".", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            _auxFlag = False
                            Exit For
                        End If
                    Next

                ElseIf TamanhoTextBox.Text.Trim <> String.Empty AndAlso FinalTextBox.Text.Trim <> String.Empty AndAlso Convert.ToInt32(TamanhoTextBox.Text) <> (Convert.ToInt32(FinalTextBox.Text) - Convert.ToInt32(InicioTextBox.Text) + 1) Then
                    ' Single case: Inicio 5 and Final 9 require Tamanho 5. If either Tamanho or
                    ' Final is blank, the check is skipped.
                    MessageBox.Show("Valor Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    _auxFlag = False
                Else
                    _auxFlag = True
                End If
            Else
                _auxFlag = True
            End If
            If Not _auxFlag Then
                Me.BeginInvoke(New MethodInvoker(AddressOf FinalTextBox.Select))
            Else
                If FinalTextBox.Text.IndexOf(";") >= 0 Then
                    objAUX.AjeitaPath(FinalTextBox.Text, ";")
                End If
                ' A list size is filled in only when Tamanho is blank and both lists have the same
                ' number of entries.
                If FinalTextBox.Text.IndexOf(";") >= 0 AndAlso InicioTextBox.Text.IndexOf(";") >= 0 AndAlso objSTR.Occurs(InicioTextBox.Text, ";") = objSTR.Occurs(FinalTextBox.Text, ";") Then
                    If TamanhoTextBox.Text.Trim = String.Empty Then
                        For i As Integer = 1 To objSTR.Occurs(FinalTextBox.Text, ";")
                            sTamanho += CStr((Convert.ToInt32(objSTR.RetString(FinalTextBox.Text, ";", i)) - Convert.ToInt32(objSTR.RetString(InicioTextBox.Text, ";", i)) + 1)) & ";"
                        Next
                        TamanhoTextBox.Text = sTamanho
                    End If
                ElseIf InicioTextBox.Text <> String.Empty AndAlso objAUX.TestNumero(InicioTextBox.Text) AndAlso _
                   FinalTextBox.Text <> String.Empty AndAlso objAUX.TestNumero(FinalTextBox.Text) Then
                    ' Single numeric values always overwrite Tamanho. For example, Inicio 5 and
                    ' Final 9 give 5.
                    TamanhoTextBox.Text = CStr((Convert.ToInt32(FinalTextBox.Text) - Convert.ToInt32(InicioTextBox.Text) + 1))
                End If
                ' Focus goes to the complement when it is enabled, otherwise to the size field.
                If CompletarTextBox.Enabled Then
                    CompletarTextBox.Select()
                Else
                    TamanhoTextBox.Select()
                End If
            End If
            ' _bVerifica is set whether or not the values passed. It is skipped only when an
            ' exception occurs.
            _bVerifica = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro VerificaFinal", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

End Class
