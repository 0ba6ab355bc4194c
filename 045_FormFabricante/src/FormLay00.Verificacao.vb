' Validates and fills the layout-field editor of this form. VerDados copies the current grid row
' into the editing controls, and the Verifica routines check each input as the user moves through
' start, end, size, complement, date and hour, then select the next control or call
' FinalizaRegistro. Start, end and size may each hold one number or a ';'-separated list, and the
' routines derive one from the other two using end = start + size - 1. The routines share
' _accepted, _bVerifica and _rangeAccumulator with the rest of the class: VerificaInicio and
' VerificaFinal reset _accepted, and VerificaComplemento reads it. On a bad value they show a
' message and return focus to the control through BeginInvoke.
Imports Almevik, Conexao, Conexao.ADOSeven
Imports Auxiliares.Publicas

Partial Public Class FormLay00
    Inherits System.Windows.Forms.Form

#Region "Campos"
#End Region

#Region "Rotinas"

#Region "Verifica Dados"
    ''' <summary>
    ''' Rotina de Verificação de Dados
    ''' </summary>
    Private Function VerDados() As Boolean
        ' Stays -1 unless a row is actually loaded below.
        Dim nIndice As Integer = -1
        Try
            VerDados = True
            ' Only acts in modify mode with at least one grid row; otherwise it returns True
            ' without touching any control.
            If _sModifica = "Y" AndAlso CampoDataGridView.RowCount > 0 Then
                nIndice = CampoDataGridView.CurrentRow.Index
                With (CampoDataGridView.Rows(nIndice))
                    ' Every text control is cleared first, so a field the current row does not
                    ' supply (for example HoraComboBox when FLAGTIPO is not "H") keeps nothing
                    ' from the previously shown row.
                    HoraComboBox.Text = String.Empty
                    DataComboBox.Text = String.Empty
                    DescricaoTextBox.Text = String.Empty
                    InicioTextBox.Text = String.Empty
                    FinalTextBox.Text = String.Empty
                    CompletarTextBox.Text = String.Empty
                    TamanhoTextBox.Text = String.Empty
                    CasasTextBox.Text = String.Empty
                    ' FIXO feeds one of three controls depending on FLAGTIPO: "H" goes to
                    ' HoraComboBox, "A" goes to DataComboBox, and any other value goes to
                    ' DescricaoTextBox.
                    If .Cells("FLAGTIPO").Value <> "H" AndAlso .Cells("FLAGTIPO").Value <> "A" Then
                        DescricaoTextBox.Text = .Cells("FIXO").Value
                    End If
                    InicioTextBox.Text = .Cells("INICIO").Value
                    FinalTextBox.Text = .Cells("FINAL").Value
                    CompletarTextBox.Text = .Cells("COMPLEMENTO").Value
                    TamanhoTextBox.Text = .Cells("TAMANHO").Value
                    If .Cells("FLAGTIPO").Value = "H" Then
                        HoraComboBox.Text = .Cells("FIXO").Value
                    End If
                    If .Cells("FLAGTIPO").Value = "A" Then
                        DataComboBox.Text = .Cells("FIXO").Value
                    End If
                    ' Radio buttons are not reset beforehand, so an ALINHAMENTO or Separador value
                    ' outside the listed letters leaves the previous selection checked.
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
                    ' A CASAS of zero or less leaves CasasTextBox empty instead of showing the
                    ' number.
                    If .Cells("CASAS").Value > 0 Then
                        CasasTextBox.Text = .Cells("CASAS").Value
                    End If
                End With
            End If
        Catch ex As Exception
            ' Any exception while reading cells returns False, and controls filled before the
            ' failure keep their new values.
            VerDados = False
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Returns a one-letter code from the checked radio buttons. With bRegistro True it encodes the
    ''' record section: C, P, R, or T when none of the three is checked. With False it encodes the
    ''' layout kind as P, E, S or M. It returns an empty string when no kind is checked or an
    ''' exception occurs.
    ''' </summary>
    Private Function VerificaFlag(bRegistro As Boolean) As String
        Try
            VerificaFlag = String.Empty
            If bRegistro Then
                If CabecalhoRadioButton.Checked Then
                    VerificaFlag = VerificaFlag & "C"
                ElseIf CorpoRadioButton.Checked Then
                    VerificaFlag = VerificaFlag & "P"
                ElseIf RodapeRadioButton.Checked Then
                    VerificaFlag = VerificaFlag & "R"
                Else
                    VerificaFlag = VerificaFlag & "T"
                End If
            Else
                If PrecoRadioButton.Checked Then
                    VerificaFlag = "P"
                ElseIf EntradaRadioButton.Checked Then
                    VerificaFlag = "E"
                ElseIf SaidaRadioButton.Checked Then
                    VerificaFlag = "S"
                ElseIf PromocaoRadioButton.Checked Then
                    VerificaFlag = "M"
                End If
            End If
        Catch ex As Exception
            VerificaFlag = String.Empty
        End Try
    End Function

#Region "Verifica Complemento"
    ''' <summary>
    ''' Rotina de Verificação do Complemento
    ''' </summary>
    Private Function VerificaComplemento() As Boolean
        Try
            ' Validation runs only while nothing has been accepted yet, F9Button does not have
            ' focus and PrecoRadioButton is checked; in every other case focus simply moves to
            ' TamanhoTextBox.
            If _accepted = False AndAlso F9Button.Focused = False AndAlso PrecoRadioButton.Checked Then
                ' For the ProImportacao column the complement must be exactly "A" or "E", compared
                ' case-sensitively and without trimming. A valid value accepts and finalizes the
                ' record at once.
                If CampoDataGridView.Rows(CampoDataGridView.CurrentRow.Index).Cells("COLUNA").Value = Almevik.ProPublicas.Campos.ProImportacao.ToString() Then
                    If CompletarTextBox.Text <> "A" AndAlso CompletarTextBox.Text <> "E" Then
                        MessageBox.Show("Digite  A  Para Ativo ou  E Para Excluído !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' BeginInvoke posts the Select so it runs after the current event handling
                        ' finishes.
                        Me.BeginInvoke(New MethodInvoker(AddressOf CompletarTextBox.Select))
                    Else
                        _accepted = True
                        FinalizaRegistro()
                    End If
                ElseIf CampoDataGridView.Rows(CampoDataGridView.CurrentRow.Index).Cells("COLUNA").Value = Almevik.ProPublicas.Campos.ProLinha.ToString() AndAlso InicioTextBox.Enabled = False AndAlso FinalTextBox.Enabled = False AndAlso TamanhoTextBox.Enabled = False Then
                    If Trim(CompletarTextBox.Text) <> String.Empty Then
                        ' A new DataTable is used for each lookup, so rows from an earlier code
                        ' cannot make this one pass.
                        _lineTable = New DataTable
                        _oComando.CommandText = CommandFabricante.LinhaProduto(Trim(CompletarTextBox.Text))
                        ' The code passes only when the read succeeds and returns at least one
                        ' row; a failed read and an unknown code produce the same message.
                        If _sqlAccess.GenericReadSql(_lineTable, _oComando, "Linha", Nothing, True) AndAlso _lineTable.Rows.Count > 0 Then
                            _accepted = True
                            FinalizaRegistro()
                        Else
                            MessageBox.Show("Código de Linha Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Me.BeginInvoke(New MethodInvoker(AddressOf CompletarTextBox.Select))
                        End If
                    Else
                        MessageBox.Show("Código de Linha Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.BeginInvoke(New MethodInvoker(AddressOf CompletarTextBox.Select))
                    End If
                Else
                    ' Any other column accepts the complement without checking it and moves on to
                    ' the size field.
                    _accepted = True
                    TamanhoTextBox.Select()
                End If
            Else
                TamanhoTextBox.Select()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro VerificaComplemento", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
#End Region

#Region "Verifica Data"
    ''' <summary>
    ''' Rotina de Verificação da Data
    ''' </summary>
    Private Function VerificaData() As Boolean
        Try
            VerificaData = False
            ' The size must be non-empty and pass TestNumero before it is converted on the next
            ' check.
            If (TamanhoTextBox.Text.Trim = String.Empty) OrElse (TamanhoTextBox.Text.Trim <> String.Empty AndAlso objAUX.TestNumero(TamanhoTextBox.Text.Trim) = False) Then
                MessageBox.Show("Valor Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.BeginInvoke(New MethodInvoker(AddressOf TamanhoTextBox.Select))
                Exit Function
            End If
            ' The date text length must equal the declared size; for example, size 8 accepts only
            ' an 8-character date text.
            If Not DataComboBox.Text.Length = Convert.ToInt32(TamanhoTextBox.Text) Then
                MessageBox.Show("Valor Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.BeginInvoke(New MethodInvoker(AddressOf DataComboBox.Select))
                Exit Function
            End If
            ' When the alignment panel is enabled the user goes on to pick alignment; otherwise
            ' the record is finalized immediately.
            If AlinhamentoPanel.Enabled Then
                DireitaRadioButton.Select()
            Else
                FinalizaRegistro()
            End If
            ' Reached only when both checks pass, because each rejection exits before this line.
            _bVerifica = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro VerificaData", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
#End Region

#Region "Verifica Hora"
    ''' <summary>
    ''' Rotina de Verificação da Hora
    ''' </summary>
    Private Function VerificaHora() As Boolean
        Try
            ' Uses the same length rule as VerificaData but without the numeric check on the size,
            ' so a non-numeric size raises in Convert.ToInt32 and is reported by the Catch.
            If Not HoraComboBox.Text.Length = Convert.ToInt32(TamanhoTextBox.Text) Then
                MessageBox.Show("Valor Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.BeginInvoke(New MethodInvoker(AddressOf HoraComboBox.Select))
                Exit Function
            End If
            If AlinhamentoPanel.Enabled Then
                DireitaRadioButton.Select()
            Else
                FinalizaRegistro()
            End If
            _bVerifica = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro VerificaHora", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
#End Region

#Region "Verifica Identificador"
    ''' <summary>
    ''' Rotina de Verificação do Identificador
    ''' </summary>
    Private Function VerificaIdentificador() As Boolean
        Dim aResultados() As DataRow = Nothing
        Try
            ' Preco and Promocao layouts skip the identifier search entirely.
            If PrecoRadioButton.Checked OrElse PromocaoRadioButton.Checked Then Return True
            ' With no rows in _dtReg there is nothing to search, and the check returns True.
            If _dtReg.Rows.Count > 0 Then
                If CabecalhoRadioButton.Checked Then
                    ' A header under Entrada or Saida needs an existing row with IDE_CAMPO '12'.
                    If EntradaRadioButton.Checked OrElse SaidaRadioButton.Checked Then 'Cabeçalho = Entrada / Saida
                        aResultados = _dtReg.Select("IDE_CAMPO = '12'")
                    End If
                ElseIf CorpoRadioButton.Checked Then
                    If EntradaRadioButton.Checked OrElse SaidaRadioButton.Checked Then 'Corpo = Entrada / Saida / Promoções
                        aResultados = _dtReg.Select("IDE_CAMPO = '7'")
                    ElseIf PromocaoRadioButton.Checked Then
                        aResultados = _dtReg.Select("IDE_CAMPO = '5'")
                    End If
                ElseIf RodapeRadioButton.Checked Then 'Rodape = Entrada/ Saida
                    aResultados = _dtReg.Select("IDE_CAMPO = '12'")
                End If
                ' aResultados stays Nothing when no branch matched, for example a header with
                ' neither Entrada nor Saida checked, and that yields False.
                If Not aResultados Is Nothing Then
                    VerificaIdentificador = aResultados.Length > 0
                Else
                    VerificaIdentificador = False
                End If
            Else
                VerificaIdentificador = True
            End If
        Catch ex As Exception
            VerificaIdentificador = False
            MessageBox.Show(ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
#End Region

#Region "Verifica Inicio"
    ''' <summary>
    ''' Rotina de Verificação do Inicio
    ''' </summary>
    Private Function VerificaInicio() As Boolean
        Try
            ' Both shared values are cleared on each call so an earlier pass cannot leak into this
            ' one. VerificaComplemento later reads _accepted.
            _accepted = False
            _rangeAccumulator = String.Empty
            If InicioTextBox.Text.IndexOf(";") >= 0 Then
                objAUX.AjeitaPath(InicioTextBox.Text, ";")
                _accepted = True
                ' Outside modify mode each start entry is tested against VerRegistro. Entries
                ' greater than RegistroLabel's text length skip that test.
                If _sModifica <> "Y" Then
                    Dim nCont As Integer = objSTR.Occurs(InicioTextBox.Text, ";")
                    For i As Integer = 1 To nCont
                        If (Convert.ToInt32(objSTR.RetString(InicioTextBox.Text, ";", i))) <= RegistroLabel.Text.Length Then
                            If VerRegistro(Convert.ToInt32(objSTR.RetString(InicioTextBox.Text, ";", i))) Then
                                MessageBox.Show("Valor Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Me.BeginInvoke(New MethodInvoker(AddressOf InicioTextBox.Select))
                                _accepted = False
                                Exit For
                            Else
                                _bVerifica = True
                            End If
                        End If
                        ' Ends are recomputed only when the end field already has as many
                        ' separators as the start field. For start entries 1 and 10 with sizes 4
                        ' and 2, the accumulator becomes "4;11;".
                        If FinalTextBox.Text <> String.Empty AndAlso objSTR.Occurs(FinalTextBox.Text, ";") = objSTR.Occurs(InicioTextBox.Text, ";") Then
                            _rangeAccumulator &= Convert.ToInt32(objSTR.RetString(InicioTextBox.Text, ";", i)) + Convert.ToInt32(objSTR.RetString(TamanhoTextBox.Text, ";", i)) - 1 & ";"
                        End If
                    Next i
                    ' On rejection focus returns to the start field. Otherwise the end field is
                    ' replaced by the accumulator, which stays empty when the separator counts
                    ' differed.
                    If Not _accepted Then
                        Me.BeginInvoke(New MethodInvoker(AddressOf InicioTextBox.Select))
                    Else
                        FinalTextBox.Text = _rangeAccumulator
                        FinalTextBox.Select()
                    End If
                ElseIf FinalTextBox.Text <> String.Empty AndAlso objSTR.Occurs(FinalTextBox.Text, ";") = objSTR.Occurs(InicioTextBox.Text, ";") Then
                    Dim nCont As Integer = objSTR.Occurs(InicioTextBox.Text, ";")
                    For i As Integer = 1 To nCont
                        _rangeAccumulator &= Convert.ToInt32(objSTR.RetString(InicioTextBox.Text, ";", i)) + Convert.ToInt32(objSTR.RetString(TamanhoTextBox.Text, ";", i)) - 1 & ";"
                    Next i
                    FinalTextBox.Text = _rangeAccumulator
                    FinalTextBox.Select()
                End If
            Else
                If _sModifica <> "Y" Then
                    ' For a single start, values greater than RegistroLabel's text length are not
                    ' checked against VerRegistro.
                    If (Convert.ToInt32(InicioTextBox.Text)) <= RegistroLabel.Text.Length Then
                        If VerRegistro(Convert.ToInt32(InicioTextBox.Text)) Then
                            MessageBox.Show("Valor Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Me.BeginInvoke(New MethodInvoker(AddressOf InicioTextBox.Select))
                            Exit Function
                        Else
                            _bVerifica = True
                        End If
                    End If
                End If
                ' The end is derived only when a size exists; for example, start 5 and size 3 give
                ' end 7.
                If TamanhoTextBox.Text.Trim <> String.Empty Then
                    FinalTextBox.Text = Convert.ToInt32(InicioTextBox.Text) + Convert.ToInt32(TamanhoTextBox.Text) - 1
                End If
                FinalTextBox.Select()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro VerificaInicio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
#End Region

#Region "Verifica Final"
    ''' <summary>
    ''' Rotina de Verificação do Final
    ''' </summary>
    Private Function VerificaFinal() As Boolean
        Dim sregistro As String = String.Empty

        Try
            _accepted = False
            ' Modify mode accepts the end without any comparison.
            If _sModifica = "Y" Then
                _accepted = True
            Else
                ' The list form is checked only when both end and size contain separators.
                If FinalTextBox.Text.IndexOf(";") >= 0 AndAlso TamanhoTextBox.Text.IndexOf(";") >= 0 Then
                    _accepted = True
                    objAUX.AjeitaPath(FinalTextBox.Text, ";")
                    objAUX.AjeitaPath(TamanhoTextBox.Text, ";")
                    For i As Integer = 1 To objSTR.Occurs(FinalTextBox.Text, ";")
                        ' Entry i is rejected when its end is 0, or when its size is positive and
                        ' differs from end - start + 1. For start 10 and end 12 the size must be
                        ' 3; a size of 0 skips the comparison.
                        If Convert.ToInt32(objSTR.RetString(FinalTextBox.Text, ";", i)) = 0 OrElse
                        (Convert.ToInt32(objSTR.RetString(TamanhoTextBox.Text, ";", i))) > 0 AndAlso
                        (Convert.ToInt32(objSTR.RetString(TamanhoTextBox.Text, ";", i))) <> (Convert.ToInt32(objSTR.RetString(FinalTextBox.Text, ";", i)) - Convert.ToInt32(objSTR.RetString(InicioTextBox.Text, ";", i)) + 1) Then
                            MessageBox.Show("Valor Inválido ! " & i & ".", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            _accepted = False
                            Exit For
                        End If
                    Next
                ElseIf TamanhoTextBox.Text.Trim <> String.Empty AndAlso FinalTextBox.Text.Trim <> String.Empty Then
                    If Convert.ToInt32(TamanhoTextBox.Text) <> (Convert.ToInt32(FinalTextBox.Text) - Convert.ToInt32((InicioTextBox.Text)) + 1) Then
                        MessageBox.Show("Valor Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        _accepted = False
                    Else
                        _accepted = True
                    End If
                Else
                    ' If either size or end is blank, the value is accepted without comparison.
                    _accepted = True
                End If
            End If
            If Not _accepted Then
                Me.BeginInvoke(New MethodInvoker(AddressOf FinalTextBox.Select))
            Else
                If FinalTextBox.Text.IndexOf(";") >= 0 Then objAUX.AjeitaPath(FinalTextBox.Text, ";")
                ' When the start and end lists have equal counts and the size is blank, sizes are
                ' derived per entry: "1;10;" and "4;11;" produce "4;2;".
                If FinalTextBox.Text.IndexOf(";") >= 0 AndAlso InicioTextBox.Text.IndexOf(";") >= 0 AndAlso objSTR.Occurs(InicioTextBox.Text, ";") = objSTR.Occurs(FinalTextBox.Text, ";") Then
                    If TamanhoTextBox.Text.Trim = String.Empty Then
                        For i As Integer = 1 To objSTR.Occurs(FinalTextBox.Text, ";")
                            sregistro &= Convert.ToInt32(objSTR.RetString(FinalTextBox.Text, ";", i)) - Convert.ToInt32(objSTR.RetString(InicioTextBox.Text, ";", i)) + 1 & ";"
                        Next
                        TamanhoTextBox.Text = sregistro
                    End If
                ElseIf InicioTextBox.Text <> String.Empty AndAlso objAUX.TestNumero(InicioTextBox.Text) AndAlso FinalTextBox.Text <> String.Empty AndAlso objAUX.TestNumero(FinalTextBox.Text) Then
                    TamanhoTextBox.Text = Convert.ToInt32(FinalTextBox.Text) - Convert.ToInt32(InicioTextBox.Text) + 1
                End If
                ' Focus goes to the complement when it is enabled, otherwise back to the size.
                If CompletarTextBox.Enabled Then
                    CompletarTextBox.Select()
                Else
                    TamanhoTextBox.Select()
                End If
            End If
            ' _bVerifica is set whether or not the end value was accepted.
            _bVerifica = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro VerificaFinal", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
#End Region

#End Region

End Class
