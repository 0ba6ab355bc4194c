' Maintains the record-layout part of a form that defines manufacturer file layouts. Each field
' row carries values such as start, end, size, complement, alignment, decimals and separator.
' HabTipo decides which inputs a selected field accepts from its type code, and IniciaTela,
' LimpaRegistro and Sair reset the screen at different depths. Field rows are staged in _dtReg,
' and InsertRegistro or UpdateRegistro turn them into one concatenated command in
' _oComando.CommandText that runs in a single execution. PegaQtaRegistro supplies the record
' number both of them send, and it caches that number in _iQtaRegistro until Sair or a bZerar call
' resets it.
Imports Conexao.ADOSeven
Imports Auxiliares.FuncoesGlobais
Imports Conexao
Imports Almevik.ProPublicas

Partial Public Class FormLay001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets the Enabled state of the field-definition controls for the type code sTipo, moves
    ''' focus, then calls HabBotoes(False). An unmatched code leaves every control as it was, but
    ''' the focus step and HabBotoes still run.
    ''' </summary>
    Private Sub HabTipo(sTipo As String)
        Try
            Dim bDesc As Boolean = False
            Dim bComplemento As Boolean = False
            ' In every fixed case the grid is disabled and start, end and size stay editable. "D"
            ' and "N" also enable complement, alignment, decimals and separator. "I" and "T"
            ' enable only complement and alignment. "A" adds the date combo, and "H" adds the hour
            ' combo.
            Select Case sTipo
                Case "A"
                    DescricaoTextBox.Enabled = False
                    InicioTextBox.Enabled = True
                    FinalTextBox.Enabled = True
                    CompletarTextBox.Enabled = False
                    TamanhoTextBox.Enabled = True
                    DataComboBox.Enabled = True
                    HoraComboBox.Enabled = False
                    AlinhamentoPanel.Enabled = False
                    CasasTextBox.Enabled = False
                    SeparadorPanel.Enabled = False
                    CampoDataGridView.Enabled = False
                Case "D"
                    DescricaoTextBox.Enabled = False
                    InicioTextBox.Enabled = True
                    FinalTextBox.Enabled = True
                    CompletarTextBox.Enabled = True
                    TamanhoTextBox.Enabled = True
                    DataComboBox.Enabled = False
                    HoraComboBox.Enabled = False
                    AlinhamentoPanel.Enabled = True
                    CasasTextBox.Enabled = True
                    SeparadorPanel.Enabled = True
                    CampoDataGridView.Enabled = False
                Case "H"
                    DescricaoTextBox.Enabled = False
                    InicioTextBox.Enabled = True
                    FinalTextBox.Enabled = True
                    CompletarTextBox.Enabled = False
                    TamanhoTextBox.Enabled = True
                    DataComboBox.Enabled = False
                    HoraComboBox.Enabled = True
                    AlinhamentoPanel.Enabled = False
                    CasasTextBox.Enabled = False
                    SeparadorPanel.Enabled = False
                    CampoDataGridView.Enabled = False
                Case "I"
                    DescricaoTextBox.Enabled = False
                    InicioTextBox.Enabled = True
                    FinalTextBox.Enabled = True
                    CompletarTextBox.Enabled = True
                    TamanhoTextBox.Enabled = True
                    DataComboBox.Enabled = False
                    HoraComboBox.Enabled = False
                    AlinhamentoPanel.Enabled = True
                    CasasTextBox.Enabled = False
                    SeparadorPanel.Enabled = False
                    CampoDataGridView.Enabled = False
                Case "N"
                    DescricaoTextBox.Enabled = False
                    InicioTextBox.Enabled = True
                    FinalTextBox.Enabled = True
                    CompletarTextBox.Enabled = True
                    TamanhoTextBox.Enabled = True
                    DataComboBox.Enabled = False
                    HoraComboBox.Enabled = False
                    AlinhamentoPanel.Enabled = True
                    CasasTextBox.Enabled = True
                    SeparadorPanel.Enabled = True
                    CampoDataGridView.Enabled = False
                Case "S"
                    ' For "S" the result depends on the grid's current row, so a row must be
                    ' selected; without one, .Index throws and the Catch shows the message.
                    bComplemento = False
                    ' bDesc marks fields that take a typed description instead of positions:
                    ' FlagCampo "F" or the description "IDENTIFICADOR".
                    If CampoDataGridView.Rows(CampoDataGridView.CurrentRow.Index).Cells("FlagCampo").Value = "F" OrElse
                       CampoDataGridView.Rows(CampoDataGridView.CurrentRow.Index).Cells("Descricao").Value = "IDENTIFICADOR" Then
                        bDesc = True
                    End If
                    DescricaoTextBox.Enabled = bDesc
                    If PrecoRadioButton.Checked Then
                        ' Only when PrecoRadioButton is checked: the product-line column asks for
                        ' confirmation. Answering Yes turns the field into complement-only and
                        ' caps the complement at 2 characters.
                        If CampoDataGridView.Rows(CampoDataGridView.CurrentRow.Index).Cells("COLUNA").Value = Campos.COD_LINHA_PRODUTO.ToString Then
                            If MessageBox.Show("Confirma Inserir Código de Linha Fixo ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                bComplemento = True
                                CompletarTextBox.MaxLength = 2
                            End If
                        End If

                        ' The product-status column becomes complement-only without any
                        ' confirmation.
                        If CampoDataGridView.Rows(CampoDataGridView.CurrentRow.Index).Cells("COLUNA").Value = Campos.STATUS_PRODUTO.ToString Then
                            bComplemento = True
                        End If
                    End If

                    If PrecoRadioButton.Checked Then
                        ' A complement-only field leaves just CompletarTextBox enabled, so it gets
                        ' no start, end or size.
                        If bComplemento Then
                            InicioTextBox.Enabled = False
                            FinalTextBox.Enabled = False
                            CompletarTextBox.Enabled = True
                            TamanhoTextBox.Enabled = False
                            DataComboBox.Enabled = False
                            HoraComboBox.Enabled = False
                            AlinhamentoPanel.Enabled = False
                            CasasTextBox.Enabled = False
                            SeparadorPanel.Enabled = False
                            CampoDataGridView.Enabled = False
                        Else
                            ' Raises a length limit of 1 to 2; any other MaxLength value is left
                            ' unchanged.
                            If CompletarTextBox.MaxLength = 1 Then
                                CompletarTextBox.MaxLength = 2
                            End If
                            InicioTextBox.Enabled = True
                            FinalTextBox.Enabled = True
                            ' Description fields (bDesc) get no complement or alignment, and
                            ' ordinary "S" fields get both.
                            CompletarTextBox.Enabled = Not bDesc
                            TamanhoTextBox.Enabled = True
                            DataComboBox.Enabled = False
                            HoraComboBox.Enabled = False
                            AlinhamentoPanel.Enabled = Not bDesc
                            CasasTextBox.Enabled = False
                            SeparadorPanel.Enabled = False
                            CampoDataGridView.Enabled = False
                        End If
                    Else
                        InicioTextBox.Enabled = True
                        FinalTextBox.Enabled = True
                        CompletarTextBox.Enabled = Not bDesc
                        TamanhoTextBox.Enabled = True
                        DataComboBox.Enabled = False
                        HoraComboBox.Enabled = False
                        AlinhamentoPanel.Enabled = Not bDesc
                        CasasTextBox.Enabled = False
                        SeparadorPanel.Enabled = False
                        CampoDataGridView.Enabled = False
                    End If
                Case "T"
                    DescricaoTextBox.Enabled = False
                    InicioTextBox.Enabled = True
                    FinalTextBox.Enabled = True
                    CompletarTextBox.Enabled = True
                    TamanhoTextBox.Enabled = True
                    DataComboBox.Enabled = False
                    HoraComboBox.Enabled = False
                    AlinhamentoPanel.Enabled = True
                    CasasTextBox.Enabled = False
                    SeparadorPanel.Enabled = False
                    CampoDataGridView.Enabled = False
            End Select

            ' Focus goes to the description for bDesc fields; otherwise it goes to the first
            ' enabled of start or complement.
            If bDesc Then
                DescricaoTextBox.Select()
            Else
                ' Outside modify mode, the start position defaults to one past the current length
                ' of RegistroLabel's text. For example, a 12-character label gives a start of 13.
                ' Complement-only fields keep their start text.
                If _sModifica <> "Y" Then
                    If Not bComplemento Then InicioTextBox.Text = RegistroLabel.Text.Length + 1
                End If
                If InicioTextBox.Enabled Then
                    InicioTextBox.Focus()
                    InicioTextBox.Select()
                ElseIf CompletarTextBox.Enabled Then
                    CompletarTextBox.Focus()
                    CompletarTextBox.Select()
                End If
            End If
            HabBotoes(False)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro HabTipo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Restores the opening state: default radio choices, refilled date and hour lists, the FTP,
    ''' information and record groups set through their helpers with False, and redrawn layout and
    ''' staged table. Focus then goes to EmailTextBox.
    ''' </summary>
    Private Sub IniciaTela()
        Try
            EntradaRadioButton.Checked = True
            CabecalhoRadioButton.Checked = True
            DireitaRadioButton.Checked = True
            NehumRadioButton.Checked = True
            LimpaData()
            LimpaHora()
            CamposFTP(False)
            CamposInformacao(False)
            CamposRegistro(False)
            Desenhar()
            DesenharTable(_dtReg)
            EmailTextBox.Focus()
            EmailTextBox.TabStop = True
            EmailTextBox.Select()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro IniciaTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when nothing is staged or when the batch executes. It returns False when the
    ''' database call fails, when an exception occurs, or when every staged row was skipped.
    ''' </summary>
    Private Function InsertRegistro() As Boolean
        Dim iQta As Integer = 0
        Try
            InsertRegistro = False
            If _dtReg.Rows.Count > 0 Then
                ' The record number is computed once and shared by every inserted row.
                iQta = PegaQtaRegistro(False)
                _oComando.CommandText = String.Empty
                For ix = 0 To _dtReg.Rows.Count - 1
                    With _dtReg.Rows(ix)
                        ' Rows missing either a start or an end value are left out of the batch.
                        If .Item("INICIO").ToString <> String.Empty AndAlso .Item("FINAL").ToString <> String.Empty Then
                            ' Each row appends its command text, so all rows go to the database in
                            ' one GenericExecSqlNonQuery call.
                            _oComando.CommandText &= CommandFabricante.InsertRegistro(_drFtp("IDE_ARQUIVO_FTP"), .Item("CODIGO"), .Item("FIXO"), .Item("INICIO"),
                                                                            .Item("FINAL"), .Item("COMPLEMENTO"), .Item("ALINHAMENTO"),
                                                                            Convert.ToInt32(.Item("CASAS")), .Item("SEPARADOR"), VerificaFlag(False),
                                                                            VerificaFlag(True), iQta, .Item("TAMANHO"), Convert.ToInt32(.Item("SEQ")))
                        End If
                    End With
                Next
            ElseIf _dtReg.Rows.Count <= 0 Then
                InsertRegistro = True
                Exit Function
            End If

            ' Still False at this point because the empty-table case already exited. An empty
            ' CommandText therefore means every row was skipped, and nothing runs.
            If InsertRegistro = False Then
                If _oComando.CommandText <> String.Empty Then
                    InsertRegistro = _sql.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                    If InsertRegistro Then
                        ' Replacing _dtReg with an empty table means a repeated call takes the
                        ' zero-row path and returns True instead of inserting the same rows again.
                        _dtReg = New DataTable
                    Else
                        MessageBox.Show("Registro Não Gravado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro InsertRegistro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            InsertRegistro = False
        End Try
    End Function
    ''' <summary>
    ''' Joins the trimmed e-mail, SMTP password and SMTP server with no separator, for example "a",
    ''' "b" and "c" give "abc". It returns an empty string on any exception.
    ''' </summary>
    Private Function LerEmail() As String
        Try
            LerEmail = Trim(EmailTextBox.Text) & Trim(SenhaSmtpTextBox.Text) & Trim(SmtpTextBox.Text)
        Catch ex As Exception
            LerEmail = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Joins the trimmed FTP address, password and file name, then appends a passive flag ("S" or
    ''' "N") and a mode letter ("W" when WSRadioButton is checked, otherwise "F"). For example,
    ''' passive checked with FTP mode ends in "SF".
    ''' </summary>
    Private Function LerFtp() As String
        Dim sPass As New String(String.Empty)
        Dim sWs As New String(String.Empty)
        Try
            sWs = "F"
            sPass = "N"
            If PassiveCheckBox.Checked Then sPass = "S"
            If WSRadioButton.Checked Then sWs = "W"
            LerFtp = Trim(FtpTextBox.Text) & Trim(FtpSenhaTextBox.Text) &
                    Trim(ArquivoTextBox.Text) & sPass & sWs
        Catch ex As Exception
            LerFtp = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds the date-format list. The list is cleared first so repeated calls never duplicate
    ''' entries, and the first item is blank so no date format can be chosen.
    ''' </summary>
    Private Sub LimpaData()
        Try
            With DataComboBox.Items
                DataComboBox.Items.Clear()
                .Add("")
                .Add("DDMMAAAA")
                .Add("AAAAMMDD")
                .Add("DD/MM/AAAA")
                .Add("DDMMAA")
                .Add("DD/MM/AA")
                .Add("MMAAAA")
                .Add("AAAAMM")
                .Add("MM/AAAA")
                .Add("MMAA")
                .Add("MM/AA")
                .Add("DDMM")
                .Add("DD/MM")
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro LimpaData", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the hour-format list the same way, starting with a blank entry.
    ''' </summary>
    Private Sub LimpaHora()
        Try
            With HoraComboBox.Items
                HoraComboBox.Items.Clear()
                .Add("")
                .Add("HH:MM:SS:MM")
                .Add("HH:MM:SS")
                .Add("HH:MM")
                .Add("HHMMSSMM")
                .Add("HHMMSS")
                .Add("HHMM")
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro LimpaData", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Clears the single-field inputs and restores right alignment and the comma separator. When
    ''' bInicio is True, it also discards the staged rows in _dtReg and _dtDelete and redraws both.
    ''' </summary>
    Private Sub LimpaRegistro(bInicio As Boolean)
        Try
            DescricaoTextBox.Text = String.Empty
            InicioTextBox.Text = String.Empty
            FinalTextBox.Text = String.Empty
            CompletarTextBox.Text = String.Empty
            TamanhoTextBox.Text = String.Empty
            DataComboBox.Text = String.Empty
            HoraComboBox.Text = String.Empty
            DireitaRadioButton.Checked = True
            CasasTextBox.Text = String.Empty
            VirgulaRadioButton.Checked = True
            If bInicio Then
                _dtReg = New DataTable
                _dtDelete = New DataTable
                DesenharTable(_dtReg)
                DesenharTable(_dtDelete)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro LimpaRegistro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Picks the record number by three routes: query the highest one when adding, return the
    ''' cached positive value, or parse it from the combo text. Errors are rethrown rather than
    ''' shown, so the caller's Catch reports them.
    ''' </summary>
    Private Function PegaQtaRegistro(Optional bZerar As Boolean = False) As Integer
        Dim dtMax As New DataTable
        Try
            ' Setting the cache to -1 makes the adding branch query the database again.
            If bZerar Then _iQtaRegistro = -1

            ' -1 is what callers receive when no FTP row exists even after GravaFtp.
            PegaQtaRegistro = -1

            If RegistrosComboBox.Text = "ADICIONAR" AndAlso _iQtaRegistro <= 0 Then
                ' The query needs IDE_ARQUIVO_FTP, so the FTP row is saved first when it is
                ' missing.
                If _drFtp Is Nothing Then GravaFtp()
                If _drFtp Is Nothing Then Exit Function
                _oComando.CommandText = CommandFabricante.MaxRegistro()
                With _oComando.Parameters
                    .Clear()
                    .AddWithValue("@CODARQUIVOFTP", _drFtp("IDE_ARQUIVO_FTP"))
                    .AddWithValue("@FLAGARQUIVOLAYOUT", VerificaFlag(False))
                    .AddWithValue("@CODFABRICANTE", ManufacturerCode)
                    .AddWithValue("@FLAGARQUIVOFTP", VerificaFlag(False))
                End With
                ' Caches and returns QTA_MAX from the first row. If no row comes back or the read
                ' fails, it returns 1 without caching, so the next call queries again.
                If _sql.GenericReadSql(dtMax, _oComando, "Max", Nothing, True) Then
                    If dtMax.Rows.Count > 0 Then
                        _iQtaRegistro = dtMax.Rows(0)("QTA_MAX")
                        Return _iQtaRegistro
                    Else
                        Return 1
                    End If
                Else
                    Return 1
                End If

            ElseIf _iQtaRegistro > 0 Then
                Return _iQtaRegistro
            Else
                ' Takes the number from texts such as "REGISTRO 3", which gives 3 through implicit
                ' conversion. Text that is not numeric throws and is rewrapped below.
                _iQtaRegistro = RegistrosComboBox.Text.Replace("REGISTRO ", String.Empty)
                Return _iQtaRegistro
            End If

        Catch ex As Exception
            Throw New Exception("Erro PegaRegistro" & vbNewLine & ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Returns to the FTP stage, asking for confirmation only while the record selector is enabled,
    ''' because work in progress could be lost then.
    ''' </summary>
    Private Sub PrimeiraFase()
        Try
            If RegistrosComboBox.Enabled Then
                If MessageBox.Show("Confirma Cancelamento ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                    CamposFTP(True)
                End If
            ElseIf Not RegistrosComboBox.Enabled Then
                CamposFTP(True)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro PrimeiraFase", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Escapes one level at a time. While a field is being edited (grid has rows but is disabled),
    ''' it cancels that field. While the grid is enabled, it cancels the whole record. With an empty
    ''' grid, it closes the form.
    ''' </summary>
    Private Sub Sair()
        Dim bSair As Boolean = False
        Dim sMsg As String = String.Empty
        Try
            ' The confirmation text includes the current row's description, so a current row is
            ' required.
            If CampoDataGridView.RowCount > 0 AndAlso Not CampoDataGridView.Enabled Then
                If MessageBox.Show("Confirma  Cancelamento de Configuração ?" & CampoDataGridView.Rows(CampoDataGridView.CurrentRow.Index).Cells("DESCRICAO").Value & "?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                    LimpaRegistro(False)
                    ' Editing a field only clears the inputs; the staged rows in _dtReg survive
                    ' because LimpaRegistro gets False.
                    _bVerifica = True
                    CamposInformacao(False)
                    CampoDataGridView.Enabled = True
                    CampoDataGridView.Select()
                    CampoDataGridView.Focus()
                    bSair = False
                    F12Button.Enabled = True
                End If
            ElseIf CampoDataGridView.RowCount > 0 AndAlso CampoDataGridView.Enabled Then
                If RegistrosComboBox.Text = "ADICIONAR" Then
                    sMsg = "Cancelar Operação  ?"
                Else
                    sMsg = "Confirma Cancelamento ?" & RegistrosComboBox.Text & "?"
                End If
                If MessageBox.Show(sMsg, "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                    LimpaData()
                    LimpaHora()
                    LimpaRegistro(bInicio:=True)
                    ' Resetting the cache to 0 makes the next PegaQtaRegistro query or parse the
                    ' record number again.
                    _iQtaRegistro = 0
                    CamposRegistro(False)
                    RegistrosComboBox.Select()
                    HabBotoes(True)
                End If
                bSair = False
            ElseIf CampoDataGridView.RowCount = 0 Then
                bSair = True
            End If
            If bSair Then Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' Mono validates every field as the form closes (WM_CLOSE), so leaving the screen with F9 and the boxes empty
    ' answered "Erro VerificaHora"; .NET validates none as a dialog closes.
    Public Overrides Function ValidateChildren() As Boolean
        ' The override returns True without raising any Validating event for the child controls.
        Return True
    End Function

    ''' <summary>
    ''' Sends only rows flagged with Alteracao "S". It returns True when nothing is staged, when no
    ''' row changed, or when the batch executes.
    ''' </summary>
    Private Function UpdateRegistro() As Boolean
        Try
            UpdateRegistro = False
            If _dtReg.Rows.Count > 0 Then
                ' The result is discarded; this call fills _iQtaRegistro so that the per-row calls
                ' below return the cached value.
                PegaQtaRegistro(False)
                _oComando.CommandText = String.Empty
                For ix = 0 To _dtReg.Rows.Count - 1
                    With _dtReg.Rows(ix)
                        If .Item("Alteracao").ToString = "S" Then
                            ' Every changed row receives the same current DescricaoTextBox text,
                            ' and the previous positions INICIOANT and FINALANT are passed
                            ' alongside the new ones.
                            _oComando.CommandText &= CommandFabricante.UpdateCamposReg(Trim(DescricaoTextBox.Text), .Item("INICIO"), .Item("FINAL"),
                                                                                       .Item("TAMANHO"), .Item("COMPLEMENTO"),
                                                                                       .Item("ALINHAMENTO"), Convert.ToInt32(.Item("CASAS")), .Item("SEPARADOR"),
                                                                                       VerificaFlag(False), PegaQtaRegistro(False), _drFtp("IDE_ARQUIVO_FTP"), .Item("CODIGO"),
                                                                                       .Item("INICIOANT"), .Item("FINALANT"))
                        End If
                    End With
                Next
            ElseIf _dtReg.Rows.Count <= 0 Then
                UpdateRegistro = True
                Exit Function
            End If
            If UpdateRegistro = False Then
                If _oComando.CommandText <> String.Empty Then
                    UpdateRegistro = _sql.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                    If UpdateRegistro Then
                        ' Clearing _dtReg after success keeps a repeated call from resending the
                        ' same updates.
                        _dtReg = New DataTable
                    Else
                        MessageBox.Show("Registro Não Gravado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                ElseIf _oComando.CommandText = String.Empty Then
                    ' No changed rows means nothing to send, which counts as success.
                    UpdateRegistro = True
                End If
            End If
            Exit Function
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro UpdateRegistro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            UpdateRegistro = False
        End Try
    End Function

End Class
