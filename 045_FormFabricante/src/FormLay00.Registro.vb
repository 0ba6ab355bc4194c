' Drives the record-layout part of the form: HabTipo enables the editor controls that fit the type
' code of the field picked in CampoDataGridView, LimpaRegistro and IniciaTela reset them, and Sair
' backs out of field editing, then record editing, then the form. Edited field rows live in the
' shared DataTable _dtReg. InsertRegistro and UpdateRegistro turn those rows into one batched
' command text on the shared _oComando, run it once through _sqlAccess and swap in an empty _dtReg
' on success. Both depend on PegaQtaRegistro, which caches the record number in _iQtaRegistro.
' LerEmail and LerFtp condense the email and FTP inputs into single strings.
Imports Almevik

Partial Public Class FormLay00
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Switches the field editor to the layout for type code sTipo. Every handled code disables
    ''' CampoDataGridView, which locks the field list while one field is edited; Sair uses that
    ''' disabled state to tell that field editing is in progress. An unhandled code changes no
    ''' Enabled flags, but the start position and focus steps after the Select still run.
    ''' </summary>
    Private Sub HabTipo(sTipo As String)
        Try

            ' bNaoSel marks a field whose description is typed by hand; bDefault marks a field
            ' that takes only a fixed fill value and no position.
            Dim bNaoSel As Boolean = False
            Dim bDefault As Boolean = False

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

                ' For S the layout depends on the selected grid row, so CurrentRow must be set
                ' before this runs; any exception is caught below and shown as "Erro HabTipo".
                Case "S"
                    bDefault = False
                    ' A row whose FlagCampo is "F", or whose Descricao is "IDENTIFICADOR", gets an
                    ' editable description and loses the fill and alignment inputs.
                    If CampoDataGridView.Rows(Me.CampoDataGridView.CurrentRow.Index).Cells("FlagCampo").Value = "F" OrElse
                       CampoDataGridView.Rows(Me.CampoDataGridView.CurrentRow.Index).Cells("Descricao").Value = "IDENTIFICADOR" Then
                        bNaoSel = True
                    End If

                    DescricaoTextBox.Enabled = bNaoSel
                    ' The fixed fill value only applies when PrecoRadioButton is selected. A LOJA
                    ' column asks the user first, and PROMO_LOJA becomes fixed with no prompt.
                    If PrecoRadioButton.Checked Then
                        If CampoDataGridView.Rows(Me.CampoDataGridView.CurrentRow.Index).Cells("COLUNA").Value = ProPublicas.Campos.LOJA.ToString() AndAlso
                           MessageBox.Show("Confirma Inserir Código de Linha Fixo ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            bDefault = True
                            CompletarTextBox.MaxLength = 2
                        End If

                        If CampoDataGridView.Rows(Me.CampoDataGridView.CurrentRow.Index).Cells("COLUNA").Value = ProPublicas.Campos.PROMO_LOJA.ToString() Then
                            bDefault = True
                        End If

                        ' A fixed value takes no start, end or size, so CompletarTextBox is the
                        ' only control left enabled.
                        If bDefault Then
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
                            ' Raises a one-character fill limit to two, so a limit left at 1 by
                            ' another path does not carry into this field.
                            If CompletarTextBox.MaxLength = 1 Then
                                CompletarTextBox.MaxLength = 2
                            End If
                            InicioTextBox.Enabled = True
                            FinalTextBox.Enabled = True
                            CompletarTextBox.Enabled = Not bNaoSel
                            TamanhoTextBox.Enabled = True
                            DataComboBox.Enabled = False
                            HoraComboBox.Enabled = False
                            AlinhamentoPanel.Enabled = Not bNaoSel
                            CasasTextBox.Enabled = False
                            SeparadorPanel.Enabled = False
                            CampoDataGridView.Enabled = False
                        End If
                    Else
                        InicioTextBox.Enabled = True
                        FinalTextBox.Enabled = True
                        CompletarTextBox.Enabled = Not bNaoSel
                        TamanhoTextBox.Enabled = True
                        DataComboBox.Enabled = False
                        HoraComboBox.Enabled = False
                        AlinhamentoPanel.Enabled = Not bNaoSel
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

            ' Focus goes to the description for hand-named fields. Otherwise it goes to the start
            ' position, or to the fill box when the start box is disabled, as with bDefault.
            If bNaoSel Then
                DescricaoTextBox.Select()
            Else
                ' Outside modify mode ("Y"), a new positioned field starts right after the current
                ' record text. For example, when RegistroLabel holds 25 characters, InicioTextBox
                ' gets 26.
                If _sModifica <> "Y" Then
                    If Not bDefault Then
                        InicioTextBox.Text = RegistroLabel.Text.Length + 1
                    End If
                End If
                If InicioTextBox.Enabled Then
                    InicioTextBox.Focus()
                    InicioTextBox.Select()
                Else
                    If CompletarTextBox.Enabled Then
                        CompletarTextBox.Focus()
                        CompletarTextBox.Select()
                    End If
                End If

            End If

            ' The action buttons stay off while a field is being edited; Sair turns them back on
            ' when record editing is cancelled.
            HabBotoes(False)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro HabTipo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Puts the form in its starting state: default radio choices, refilled format combos, FTP,
    ''' information and record groups disabled, a redrawn empty _dtReg, and the cursor in
    ''' EmailTextBox.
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
            Me.Desenhar()
            DesenharTable(_dtReg)
            EmailTextBox.Focus()
            EmailTextBox.TabStop = True
            EmailTextBox.Select()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro IniciaTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Saves every _dtReg row that has both INICIO and FINAL as one batch for the record number
    ''' from PegaQtaRegistro. It returns True when _dtReg is empty, with nothing run. It also
    ''' returns False when rows exist but none has both positions, because the command stays empty
    ''' and is never run.
    ''' </summary>
    Private Function InsertRegistro() As Boolean
        Dim iQta As Integer = 0
        Try
            InsertRegistro = False

            If _dtReg.Rows.Count > 0 Then
                ' A negative count means PegaQtaRegistro found no FTP row, got no result or could
                ' not read the combo text, so nothing is saved.
                iQta = PegaQtaRegistro()
                If iQta < 0 Then
                    MessageBox.Show("Registro Não Gravado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Function
                End If
                ' PegaQtaRegistro may have left its MaxRegistro query in CommandText, so the text
                ' is reset before the inserts are appended to it.
                _oComando.CommandText = String.Empty
                For Each drReg As DataRow In _dtReg.Rows
                    ' Rows missing a start or end position are skipped, not rejected.
                    If drReg("INICIO").ToString <> String.Empty AndAlso
                        drReg("FINAL").ToString <> String.Empty Then
                        ' Each call appends one statement, and all rows share the FTP file id, the
                        ' two VerificaFlag values and the record number iQta. CASAS and SEQ go
                        ' through Convert.ToInt32, so a non-numeric value there throws and the
                        ' catch returns False.
                        _oComando.CommandText &= CommandFabricante.InsertRegistro(_drFtp("IDE_ARQUIVO_FTP"),
                                                                                  drReg("CODIGO"),
                                                                                  drReg("FIXO"),
                                                                                  drReg("INICIO"),
                                                                                  drReg("FINAL"),
                                                                                  drReg("COMPLEMENTO"),
                                                                                  drReg("ALINHAMENTO"),
                                                                                  Convert.ToInt32(drReg("CASAS")),
                                                                                  drReg("SEPARADOR"),
                                                                                  VerificaFlag(False),
                                                                                  VerificaFlag(True),
                                                                                  iQta,
                                                                                  drReg("TAMANHO"),
                                                                                  Convert.ToInt32(drReg("SEQ")))
                    End If
                Next
            ElseIf _dtReg.Rows.Count <= 0 Then
                InsertRegistro = True
            End If

            If InsertRegistro = False AndAlso _oComando.CommandText <> String.Empty Then
                ' The whole batch runs in one call. On success _dtReg is swapped for a new table,
                ' so the saved rows cannot be inserted twice.
                InsertRegistro = _sqlAccess.GenericExecSqlNonQuery(_oComando, True, False, True, True)

                If InsertRegistro Then
                    _dtReg = New DataTable
                Else
                    MessageBox.Show("Registro Não Gravado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro InsertRegistro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            InsertRegistro = False
        End Try
    End Function

    ''' <summary>
    ''' Joins the trimmed email, SMTP password and SMTP server into one string with no separator
    ''' between them; any failure gives an empty string.
    ''' </summary>
    Private Function LerEmail() As String
        Try
            LerEmail = Trim(EmailTextBox.Text) & Trim(SenhaSmtpTextBox.Text) & Trim(SmtpTextBox.Text)
        Catch ex As Exception
            LerEmail = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Joins the trimmed FTP server, password and file name, then a passive flag (S or N) and a
    ''' mode flag (W for WSRadioButton, else F). For example, passive checked with WS selected ends
    ''' the string in "SW".
    ''' </summary>
    Private Function LerFtp() As String
        Dim sFlag As String = New String(String.Empty)
        Dim sPassive As String = New String(String.Empty)
        Try
            sFlag = "F"
            sPassive = "N"
            If PassiveCheckBox.Checked Then
                sPassive = "S"
            End If
            If WSRadioButton.Checked Then
                sFlag = "W"
            End If
            LerFtp = Trim(FtpTextBox.Text) & Trim(FtpSenhaTextBox.Text) & Trim(ArquivoTextBox.Text) & sPassive & sFlag
        Catch ex As Exception
            LerFtp = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Refills the date format list. Clearing first keeps repeated calls from stacking duplicates,
    ''' and the leading blank entry lets a field have no date format.
    ''' </summary>
    Private Sub LimpaData()
        With DataComboBox
            Try
                .Items.Clear()
                With .Items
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
        End With
    End Sub

    ''' <summary>
    ''' Refills the time format list the same way, with a blank first entry meaning no time format.
    ''' </summary>
    Private Sub LimpaHora()
        With HoraComboBox
            Try
                .Items.Clear()
                With .Items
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
        End With
    End Sub

    ''' <summary>
    ''' Clears the field editor and restores right alignment and the comma separator. With bInicio
    ''' it also drops every pending row by replacing _dtReg and _dtDelete with new empty tables and
    ''' redrawing them; without it the pending rows stay.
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
    ''' Returns the record number to save under and caches it in _iQtaRegistro, or returns -1 on any
    ''' failure. bZerar discards the cache so the next ADICIONAR call queries again.
    ''' </summary>
    Private Function PegaQtaRegistro(Optional bZerar As Boolean = False) As Integer
        Dim dtReg As New DataTable
        Try
            If bZerar Then
                _iQtaRegistro = -1
            End If

            PegaQtaRegistro = -1
            ' In ADICIONAR mode a cache of zero or below means no number is known yet, so it is
            ' read from the database.
            If RegistrosComboBox.Text = "ADICIONAR" AndAlso
                _iQtaRegistro <= 0 Then

                ' The query needs the FTP file row, so GravaFtp is called first when _drFtp is
                ' missing. If _drFtp is still Nothing afterwards, the result stays -1.
                If _drFtp Is Nothing Then
                    GravaFtp()
                End If

                If _drFtp IsNot Nothing Then
                    ' Overwrites the shared _oComando text and parameters; callers that build
                    ' their own batch reset CommandText after this call.
                    _oComando.CommandText = CommandFabricante.MaxRegistro()
                    With _oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODARQUIVOFTP", _drFtp("IDE_ARQUIVO_FTP"))
                        .AddWithValue("@FLAGARQUIVOLAYOUT", VerificaFlag(False))
                        .AddWithValue("@CODFABRICANTE", ManufacturerCode)
                        .AddWithValue("@FLAGARQUIVOFTP", VerificaFlag(False))
                    End With

                    If _sqlAccess.GenericReadSql(dtReg, _oComando, "Max", Nothing, True) Then
                        If dtReg.Rows.Count > 0 Then
                            ' QTA_MAX comes from the first result row. A value of 0 leaves the
                            ' cache at 0, so the next ADICIONAR call queries again.
                            _iQtaRegistro = dtReg.Rows(0)("QTA_MAX")
                            PegaQtaRegistro = _iQtaRegistro
                        End If
                    End If

                End If
            ElseIf _iQtaRegistro > 0 Then
                PegaQtaRegistro = _iQtaRegistro
            Else
                ' Outside ADICIONAR the number comes from the combo text, so "REGISTRO 3" gives 3.
                ' Text that does not convert throws, and the catch returns -1.
                _iQtaRegistro = RegistrosComboBox.Text.Replace("REGISTRO ", "")
                PegaQtaRegistro = _iQtaRegistro
            End If
        Catch ex As Exception
            PegaQtaRegistro = -1
        End Try
    End Function

    ''' <summary>
    ''' Re-enables the FTP inputs. It asks for confirmation only while RegistrosComboBox is enabled;
    ''' a No answer leaves everything as it is.
    ''' </summary>
    Private Sub PrimeiraFase()
        Try

            If RegistrosComboBox.Enabled AndAlso
                MessageBox.Show("Confirma Cancelamento ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes Then
                CamposFTP(True)
            ElseIf Not RegistrosComboBox.Enabled Then
                CamposFTP(True)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro PrimeiraFase", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Backs out one level per call. With the grid disabled, field editing is in progress, so only
    ''' that field is cancelled. With the grid enabled and holding rows, the whole record's pending
    ''' edits are dropped. With an empty grid, the form closes.
    ''' </summary>
    Private Sub Sair()
        Dim bSair = False
        Dim sMensagem As String = String.Empty
        Try

            If CampoDataGridView.RowCount > 0 AndAlso
                Not CampoDataGridView.Enabled Then
                If MessageBox.Show("Confirma  Cancelamento de Configuração ?" & CampoDataGridView.Rows(Me.CampoDataGridView.CurrentRow.Index).Cells("DESCRICAO").Value & "?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes Then
                    ' False keeps _dtReg and _dtDelete, so the fields already edited in this
                    ' record survive cancelling the current one.
                    LimpaRegistro(False)
                    _bVerifica = True
                    CamposInformacao(False)
                    CampoDataGridView.Enabled = True
                    CampoDataGridView.Select()
                    CampoDataGridView.Focus()
                    bSair = False
                    F12Button.Enabled = True
                End If
            ElseIf CampoDataGridView.RowCount > 0 AndAlso
                CampoDataGridView.Enabled Then
                If RegistrosComboBox.Text = "ADICIONAR" Then
                    sMensagem = "Cancelar Operação  ?"
                Else
                    sMensagem = "Confirma Cancelamento ?" & RegistrosComboBox.Text & "?"
                End If
                If MessageBox.Show(sMensagem, "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes Then
                    ' The format combos are refilled, the pending tables are dropped and the
                    ' record number cache is set to 0, so the next PegaQtaRegistro call starts
                    ' fresh.
                    LimpaData()
                    LimpaHora()
                    LimpaRegistro(True)
                    _iQtaRegistro = 0
                    CamposRegistro(False)
                    RegistrosComboBox.Select()
                    HabBotoes(True)
                End If
                bSair = False
            ElseIf CampoDataGridView.RowCount = 0 Then
                ' The form closes only when the field grid has no rows; answering No in the
                ' branches above keeps it open.
                bSair = True
            End If

            If bSair Then
                Me.Close()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Saves only the _dtReg rows flagged Alteracao = "S", as one batch. It returns True when
    ''' _dtReg is empty or no row is flagged, since there is then nothing to run.
    ''' </summary>
    Private Function UpdateRegistro() As Boolean
        Try
            UpdateRegistro = False

            If _dtReg.Rows.Count > 0 Then
                ' This first call fills the _iQtaRegistro cache before CommandText is reset, so
                ' the calls made later inside the loop can return the cached number.
                PegaQtaRegistro()
                _oComando.CommandText = String.Empty

                For Each drReg As DataRow In _dtReg.Rows
                    If drReg("Alteracao").ToString = "S" Then
                        ' Every changed row gets the current DescricaoTextBox text. INICIOANT and
                        ' FINALANT carry the row's previous positions next to the new INICIO and
                        ' FINAL, so the statement can find the row under its old position.
                        _oComando.CommandText &= CommandFabricante.UpdateCamposReg(Trim(DescricaoTextBox.Text),
                                                                                   drReg("INICIO"),
                                                                                   drReg("FINAL"),
                                                                                   drReg("TAMANHO"),
                                                                                   drReg("COMPLEMENTO"),
                                                                                   drReg("ALINHAMENTO"),
                                                                                   Convert.ToInt32(drReg("CASAS")),
                                                                                   drReg("SEPARADOR"),
                                                                                   VerificaFlag(False),
                                                                                   PegaQtaRegistro(),
                                                                                   _drFtp("IDE_ARQUIVO_FTP"),
                                                                                   drReg("CODIGO"),
                                                                                   drReg("INICIOANT"),
                                                                                   drReg("FINALANT"))
                    End If
                Next
            ElseIf _dtReg.Rows.Count <= 0 Then
                UpdateRegistro = True
            End If

            If UpdateRegistro = False AndAlso _oComando.CommandText <> String.Empty Then
                ' On success _dtReg is replaced with an empty table, so the same changes are not
                ' sent again.
                UpdateRegistro = _sqlAccess.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                If UpdateRegistro Then
                    _dtReg = New DataTable
                Else
                    MessageBox.Show("Registro Não Gravado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            ElseIf UpdateRegistro = False AndAlso _oComando.CommandText = String.Empty Then
                UpdateRegistro = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro UpdateRegistro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            UpdateRegistro = False
        End Try
    End Function

End Class
