' Loads a manufacturer's layout settings from the database into the form. It fills the e-mail and
' FTP rows, the list of records and the fields of a chosen record, with a character preview of
' where each field sits, and it deletes fields the user removed. Every query goes through the
' shared _oComando, whose parameters are cleared and refilled before each call, and through
' _sqlAccess.GenericReadSql, which fills a local DataTable. CarregaFtp keeps its row in _drFtp,
' whose IDE_ARQUIVO_FTP is later read by CarregaRegistro and DeletaCampos. CarregaInformacao keeps
' the loaded fields in _dtReg, which DeletaCampos checks together with _dtDelete.
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares.Publicas

Partial Public Class FormLay00
    Inherits System.Windows.Forms.Form

#Region "ROTINAS"

    ''' <summary>
    ''' Switches the field grid between editing and idle. With bHab True it loads the manufacturer's
    ''' field catalogue into the grid. With False it clears the record and the grid and sets which
    ''' record-type radio buttons are allowed for the current file kind. Any exception is shown in a
    ''' message box and swallowed.
    ''' </summary>
    Private Sub CamposRegistro(ByVal bHab As Boolean)
        Dim sFlag As String = String.Empty
        Dim dtReg As New DataTable
        Try
            CampoDataGridView.Enabled = bHab
            If bHab Then
                ' The filter sent as @FLAGCAMPO is the two VerificaFlag results joined, the False
                ' result first and the True result second.
                sFlag = VerificaFlag(False)
                sFlag += VerificaFlag(True)
                _oComando.CommandText = CommandFabricante.SelectCampos
                With _oComando.Parameters
                    .Clear()
                    .AddWithValue("@CODFABRICANTE", ManufacturerCode)
                    .AddWithValue("@FLAGCAMPO", sFlag)
                End With
                If _sqlAccess.GenericReadSql(dtReg, _oComando, "Campos", Nothing, True) AndAlso dtReg.Rows.Count > 0 Then
                    ' The grid is cleared only once rows have come back, so on an empty result the
                    ' old rows stay and the message below is shown instead.
                    CampoDataGridView.Rows.Clear()
                    Application.DoEvents()
                    CampoDataGridView.Refresh()
                    With dtReg
                        For j As Integer = 0 To .Rows.Count - 1
                            With .Rows(j)
                                ' Grid columns in order are code, description, field flag, type
                                ' flag, table, table column, auxiliary table, quantity and id.
                                ' Text values are trimmed, while quantity and id pass through
                                ' unchanged.
                                CampoDataGridView.Rows.Add(Trim(.Item("COD_CAMPO")),
                                                           Trim(.Item("DSC_CAMPO")),
                                                           Trim(.Item("FLAG_CAMPO")),
                                                           Trim(.Item("FLAG_TIPO")),
                                                           Trim(.Item("DSC_TABELA").ToString()),
                                                           Trim(.Item("DSC_CAMPO_TABELA").ToString()),
                                                           Trim(.Item("DSC_TABELA_AUXILIAR").ToString()),
                                                           .Item("QTA_CAMPO"),
                                                           .Item("IDE_CAMPO"))
                            End With
                        Next
                    End With
                Else
                    MessageBox.Show("Campos Não Encontrados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                CampoDataGridView.Select()
            Else
                LimpaRegistro(False)
                CampoDataGridView.Rows.Clear()
                RegistroLabel.Text = String.Empty
                RegistrosComboBox.Select()
                ' Price mode forces body and disables both header and footer. Promotion mode
                ' forces body but still allows header. Any other mode enables header and footer
                ' without changing the selection.
                If PrecoRadioButton.Checked Then
                    CorpoRadioButton.Checked = True
                    CabecalhoRadioButton.Enabled = False
                    RodapeRadioButton.Enabled = False
                ElseIf PromocaoRadioButton.Checked Then
                    CorpoRadioButton.Checked = True
                    CabecalhoRadioButton.Enabled = True
                    RodapeRadioButton.Enabled = False
                Else
                    CabecalhoRadioButton.Enabled = True
                    RodapeRadioButton.Enabled = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CamposRegistro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the first e-mail row for the manufacturer into _drEmail and the three text boxes.
    ''' _drEmail is reset to Nothing first, so it stays Nothing when no row comes back, and the text
    ''' boxes then keep their previous values.
    ''' </summary>
    Private Sub CarregaEmail()
        Dim dtEmail As New DataTable
        Try
            _drEmail = Nothing
            _oComando.CommandText = CommandFabricante.SelectArquivoEmail()
            With _oComando.Parameters
                .Clear()
                .AddWithValue("@CODFABRICANTE", ManufacturerCode)
            End With
            If _sqlAccess.GenericReadSql(dtEmail, _oComando, "Email", Nothing, True) AndAlso dtEmail.Rows.Count > 0 Then
                _drEmail = dtEmail.Rows(0)
                With _drEmail
                    EmailTextBox.Text = Trim(.Item("DSC_ARQUIVO_EMAIL").ToString())
                    SmtpTextBox.Text = Trim(.Item("SMTP_ARQUIVO_EMAIL").ToString())
                    SenhaSmtpTextBox.Text = Trim(.Item("PWD_ARQUIVO_EMAIL").ToString())
                End With
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CarregaEmail", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the first FTP row for the manufacturer and the VerificaFlag(False) flag into _drFtp
    ''' and the connection controls. When no row is found it blanks those controls and sets the
    ''' timer to 0.
    ''' </summary>
    Private Sub CarregaFtp()
        Dim dtFtp As New DataTable
        Try
            ' Reset before the query, so a failed or empty read leaves _drFtp as Nothing, which
            ' CarregaRegistro checks before listing records.
            _drFtp = Nothing
            With _oComando.Parameters
                .Clear()
                .AddWithValue("@CODFABRICANTE", ManufacturerCode)
                .AddWithValue("@FLAGARQUIVOFTP", VerificaFlag(False))
            End With
            _oComando.CommandText = CommandFabricante.SelectFtp
            If _sqlAccess.GenericReadSql(dtFtp, _oComando, "FTP", Nothing, True) AndAlso dtFtp.Rows.Count > 0 Then
                _drFtp = dtFtp.Rows(0)
                With _drFtp
                    FtpTextBox.Text = Trim(.Item("DSC_ARQUIVO_FTP").ToString())
                    FtpSenhaTextBox.Text = Trim(.Item("PWD_ARQUIVO_FTP").ToString())
                    ArquivoTextBox.Text = Trim(.Item("DSC_ARQUIVO").ToString())
                    UsuarioTextBox.Text = Trim(.Item("DSC_USUARIO").ToString())
                    CaminhoTextBox.Text = Trim(.Item("DSC_CAMINHO").ToString())
                    TimerTextBox.Text = .Item("TMP_COMUNICACAO")
                    ' Passive mode is on only for S. FLG_COMUNICACAO F selects FTP, and any other
                    ' value, including a null one (which ToString turns into an empty string),
                    ' selects the web service option.
                    If .Item("FLG_PASSIVE") = "S" Then
                        PassiveCheckBox.Checked = True
                    Else
                        PassiveCheckBox.Checked = False
                    End If
                    If .Item("FLG_COMUNICACAO").ToString = "F" Then
                        FtpRadioButton.Checked = True
                    Else
                        WSRadioButton.Checked = True
                    End If
                End With
            Else
                FtpTextBox.Text = String.Empty
                FtpSenhaTextBox.Text = String.Empty
                ArquivoTextBox.Text = String.Empty
                UsuarioTextBox.Text = String.Empty
                CaminhoTextBox.Text = String.Empty
                TimerTextBox.Text = "0"
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CarregaFTP", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the fields of the record numbered by PegaQtaRegistro(True) into a new table and marks
    ''' the record type. It then draws a preview of the field positions in RegistroLabel and fills
    ''' the grid from either the full catalogue or these fields, depending on _sModifica.
    ''' </summary>
    Private Sub CarregaInformacao()
        Dim iQtaReg As Integer = 0
        Dim dtCampos As New DataTable
        Dim dtReg As New DataTable
        Dim iEspaco As Integer = 0
        Try
            iQtaReg = PegaQtaRegistro(True)
            ' Both the stored table and the new local one are passed to DesenharTable before any
            ' rows are added to the local one.
            DesenharTable(_dtReg)
            DesenharTable(dtReg)
            RegistroLabel.Text = String.Empty
            _oComando.CommandText = CommandFabricante.SelectCamposReg
            With _oComando.Parameters
                .Clear()
                .AddWithValue("@CODFABRICANTE", ManufacturerCode)
                .AddWithValue("@FLAGARQUIVOLAYOUT", VerificaFlag(False))
                .AddWithValue("@QTAREGISTRO", iQtaReg)
            End With
            If _sqlAccess.GenericReadSql(dtCampos, _oComando, "Campos", Nothing, True) AndAlso dtCampos.Rows.Count > 0 Then
                ' Only the first row decides the record type: C is header, P is body and R is
                ' footer. Any other value leaves the radio buttons as they were.
                If dtCampos.Rows(0)("FLAG_REGISTRO") = "C" Then
                    CabecalhoRadioButton.Checked = True
                ElseIf dtCampos.Rows(0)("FLAG_REGISTRO") = "P" Then
                    CorpoRadioButton.Checked = True
                ElseIf dtCampos.Rows(0)("FLAG_REGISTRO") = "R" Then
                    RodapeRadioButton.Checked = True
                End If
                For i As Integer = 0 To dtCampos.Rows.Count - 1
                    With dtCampos.Rows(i)
                        ' Values are added by position, so their order must match the columns of
                        ' the table given to DesenharTable. The grid code below reads them back by
                        ' name as CODIGO, DESCRICAO and so on. After NUM_SEQ come the flag N and a
                        ' second copy of NUM_INICIO and NUM_FINAL.
                        dtReg.Rows.Add(Trim(.Item("COD_CAMPO")),
                                       Trim(.Item("DSC_CAMPO")),
                                       Trim(.Item("FLAG_CAMPO")),
                                       Trim(.Item("FLAG_TIPO")),
                                       Trim(.Item("DSC_TABELA").ToString()),
                                       Trim(.Item("DSC_CAMPO_TABELA").ToString()),
                                       Trim(.Item("DSC_TABELA_AUXILIAR").ToString()),
                                       .Item("QTA_CAMPO"),
                                       Trim(.Item("DSC_DESCRICAO").ToString()),
                                       .Item("NUM_INICIO"),
                                       .Item("NUM_FINAL"),
                                       Trim(.Item("FLAG_COMPLETAR").ToString()),
                                       .Item("NUM_TAMANHO"),
                                       Trim(.Item("FLAG_ALINHAR").ToString()),
                                       .Item("QTA_CASAS"),
                                       Trim(.Item("FLAG_DECIMAL").ToString()),
                                       .Item("NUM_SEQ"),
                                       "N",
                                       .Item("NUM_INICIO"),
                                       .Item("NUM_FINAL"),
                                       .Item("IDE_CAMPO"))
                        ' A field may span several pieces, with its starts, ends and sizes given
                        ' as ;-separated lists. Piece j is read from position j of each list, for
                        ' j from 1 to the count returned by Occurs.
                        If .Item("NUM_INICIO").ToString.IndexOf(";") >= 0 Then
                            For j As Integer = 1 To objSTR.Occurs(.Item("NUM_INICIO"), ";")
                                ' Case of a piece starting at or after the end of the preview.
                                ' Spaces fill the gap up to its start and then the run is
                                ' appended. Example: with length 4, start 6 and size 3 there are 2
                                ' spaces and then the run, giving length 9.
                                If Convert.ToInt32(objSTR.RetString(.Item("NUM_INICIO"), ";", j)) >= RegistroLabel.Text.Length Then
                                    If Convert.ToInt32(objSTR.RetString(.Item("NUM_INICIO"), ";", j)) > RegistroLabel.Text.Length Then
                                        RegistroLabel.Text += objSTR.PadL(" ", Convert.ToInt32(objSTR.RetString(.Item("NUM_INICIO"), ";", j)) - RegistroLabel.Text.Length, Chr(32))
                                    End If
                                    ' The run is built from the trimmed FLAG_TIPO character, used
                                    ' both as the text and as the pad character, with the piece
                                    ' size as its length, so each field shows as a block of its
                                    ' type letter.
                                    RegistroLabel.Text += objSTR.PadL(Trim(.Item("FLAG_TIPO")), Convert.ToInt32(objSTR.RetString(.Item("NUM_TAMANHO"), ";", j)), CChar(Trim(.Item("FLAG_TIPO"))))
                                ElseIf Convert.ToInt32(objSTR.RetString(.Item("NUM_FINAL"), ";", j)) <= RegistroLabel.Text.Length Then
                                    ' Case of a piece that ends inside the preview. The preview is
                                    ' rebuilt from the text before the start, then the run, then
                                    ' the size characters that began at the start.
                                    RegistroLabel.Text = RegistroLabel.Text.Substring(0, Convert.ToInt32(objSTR.RetString(.Item("NUM_INICIO"), ";", j))) + objSTR.PadL(Trim(.Item("FLAG_TIPO")), Convert.ToInt32(objSTR.RetString(.Item("NUM_TAMANHO"), ";", j)), CChar(Trim(.Item("FLAG_TIPO")))) + RegistroLabel.Text.Substring(Convert.ToInt32(objSTR.RetString(.Item("NUM_INICIO"), ";", j)), Convert.ToInt32(objSTR.RetString(.Item("NUM_TAMANHO"), ";", j)))
                                Else
                                    ' The piece starts inside the preview but ends past it, and
                                    ' the gap is measured from the current end to the piece's end.
                                    ' Example: length 10, start 7, size 6 gives 3 spaces and length 13.
                                    iEspaco = Convert.ToInt32(objSTR.RetString(.Item("NUM_INICIO"), ";", j)) + Convert.ToInt32(objSTR.RetString(.Item("NUM_TAMANHO"), ";", j)) - RegistroLabel.Text.Length
                                    If iEspaco > 0 Then
                                        RegistroLabel.Text += objSTR.PadL("", iEspaco, Chr(32))
                                    End If
                                    ' With that example, 7 + 6 = 13 fits. The padding always makes
                                    ' start + size fit, so Substring(start, size) never reads past
                                    ' the end.
                                    RegistroLabel.Text = RegistroLabel.Text.Substring(0, Convert.ToInt32(objSTR.RetString(.Item("NUM_INICIO"), ";", j))) + objSTR.PadL(Trim(.Item("FLAG_TIPO")), Convert.ToInt32(objSTR.RetString(.Item("NUM_TAMANHO"), ";", j)), CChar(Trim(.Item("FLAG_TIPO")))) + RegistroLabel.Text.Substring(Convert.ToInt32(objSTR.RetString(.Item("NUM_INICIO"), ";", j)), Convert.ToInt32(objSTR.RetString(.Item("NUM_TAMANHO"), ";", j)))
                                End If
                            Next
                        Else
                            ' Case of a single-piece field. It follows the same three cases as
                            ' above but reads NUM_INICIO, NUM_FINAL and NUM_TAMANHO directly.
                            If Convert.ToInt32(.Item("NUM_INICIO")) >= RegistroLabel.Text.Length Then
                                If Convert.ToInt32(.Item("NUM_INICIO")) > RegistroLabel.Text.Length Then
                                    RegistroLabel.Text += objSTR.PadL(" ", Convert.ToInt32(.Item("NUM_INICIO")) - RegistroLabel.Text.Length, Chr(32))
                                End If
                                RegistroLabel.Text += objSTR.PadL(Trim(.Item("FLAG_TIPO")), Convert.ToInt32(.Item("NUM_TAMANHO")), CChar(Trim(.Item("FLAG_TIPO"))))
                            ElseIf Convert.ToInt32(.Item("NUM_FINAL")) <= RegistroLabel.Text.Length Then
                                RegistroLabel.Text = RegistroLabel.Text.Substring(0, Convert.ToInt32(.Item("NUM_INICIO"))) + objSTR.PadL(Trim(.Item("FLAG_TIPO")), Convert.ToInt32(.Item("NUM_TAMANHO")), CChar(Trim(.Item("FLAG_TIPO")))) + RegistroLabel.Text.Substring(Convert.ToInt32(.Item("NUM_INICIO")), Convert.ToInt32(.Item("NUM_TAMANHO")))
                            Else
                                ' Here the gap is measured to NUM_FINAL and one extra space is
                                ' added. Example: with length 10, start 7, final 12 and size 6 the
                                ' gap is 2, so 3 spaces give length 13 and Substring(7, 6) fits.
                                ' This holds while NUM_FINAL equals start + size - 1.
                                iEspaco = Convert.ToInt32(.Item("NUM_FINAL")) - RegistroLabel.Text.Length
                                If iEspaco > 0 Then
                                    RegistroLabel.Text += objSTR.PadL("", iEspaco + 1, Chr(32))
                                End If
                                RegistroLabel.Text = RegistroLabel.Text.Substring(0, Convert.ToInt32(.Item("NUM_INICIO"))) + objSTR.PadL(Trim(.Item("FLAG_TIPO")), Convert.ToInt32(.Item("NUM_TAMANHO")), CChar(Trim(.Item("FLAG_TIPO")))) + RegistroLabel.Text.Substring(Convert.ToInt32(.Item("NUM_INICIO")), Convert.ToInt32(.Item("NUM_TAMANHO")))
                            End If
                        End If
                    End With
                Next
            End If
            ' The value N shows the whole field catalogue through CamposRegistro(True). Any other
            ' value shows only this record's fields from dtReg, with extra columns for position,
            ' padding, size, alignment, decimals and sequence.
            If _sModifica = "N" Then
                CamposRegistro(True)
            Else
                CampoDataGridView.Rows.Clear()
                With dtReg
                    For i As Integer = 0 To .Rows.Count - 1
                        With .Rows(i)
                            ' CASAS goes through Convert.ToInt32, so a null decimal count throws
                            ' and ends in the catch below, and _dtReg is then left unassigned.
                            CampoDataGridView.Rows.Add(Trim(.Item("CODIGO")),
                                                       Trim(.Item("DESCRICAO")),
                                                       Trim(.Item("FLAGCAMPO")),
                                                       Trim(.Item("FLAGTIPO")),
                                                       Trim(.Item("TABELA").ToString()),
                                                       Trim(.Item("COLUNA").ToString()),
                                                       .Item("AUXILIAR"),
                                                       .Item("QTACAMPO"),
                                                       .Item("IDE_CAMPO"),
                                                       .Item("FIXO").ToString(),
                                                       .Item("INICIO"),
                                                       .Item("FINAL"),
                                                       Trim(.Item("COMPLEMENTO").ToString()),
                                                       .Item("TAMANHO"),
                                                       Trim(.Item("ALINHAMENTO").ToString()),
                                                       Convert.ToInt32(.Item("CASAS")),
                                                       Trim(.Item("SEPARADOR").ToString()),
                                                       .Item("SEQ"),
                                                       "N", .Item("INICIO"), .Item("FINAL"))
                        End With
                    Next
                End With
                ' CamposRegistro(False) disables the grid, so the grid is enabled again here
                ' before it takes focus.
                If CampoDataGridView.Enabled = False Then
                    CampoDataGridView.Enabled = True
                End If
                CampoDataGridView.Select()
            End If
            ' Assigned last, so an exception above leaves _dtReg as DesenharTable left it rather
            ' than swapped for a partly built table.
            _dtReg = dtReg
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CarregaInformacao", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Fills the record list with one REGISTRO entry per record of the loaded FTP row and ends it
    ''' with ADICIONAR, which is selected by default.
    ''' </summary>
    Private Sub CarregaRegistro()
        Dim dtReg As New DataTable
        Try
            ' Records belong to the FTP row, so without _drFtp nothing is queried and the list
            ' holds only ADICIONAR.
            RegistrosComboBox.Items.Clear()
            If Not _drFtp Is Nothing Then
                _oComando.CommandText = CommandFabricante.SelectRegistroUnico(False)
                With _oComando.Parameters
                    .Clear()
                    .AddWithValue("@CODARQUIVOFTP", _drFtp("IDE_ARQUIVO_FTP"))
                    .AddWithValue("@FLAGARQUIVOLAYOUT", VerificaFlag(False))
                    .AddWithValue("@CODFABRICANTE", ManufacturerCode)
                    .AddWithValue("@FLAGARQUIVOFTP", VerificaFlag(False))
                End With
                With RegistrosComboBox
                    If _sqlAccess.GenericReadSql(dtReg, _oComando, "Registro", Nothing, True) AndAlso dtReg.Rows.Count > 0 Then
                        For i As Integer = 0 To dtReg.Rows.Count - 1
                            ' The entry text is built from QTA_REGISTRO; for example a value of 2
                            ' gives REGISTRO 2.
                            .Items.Add("REGISTRO " & Trim(dtReg.Rows(i).Item("QTA_REGISTRO")))
                        Next
                    End If
                End With
            End If

            ' Appended after the records, so ADICIONAR is always the last item, and setting Text
            ' makes it the current choice.
            RegistrosComboBox.Items.Add("ADICIONAR")
            RegistrosComboBox.Text = "ADICIONAR"
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CarregaRegistro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Deletes from the database, in one batch, the fields queued in _dtDelete for the current
    ''' record, and returns whether the deletion counts as done. The result is True after a
    ''' successful batch or when _dtReg holds no fields. It is False when there was nothing to
    ''' delete, when the batch failed or when an exception occurred.
    ''' </summary>
    Private Function DeletaCampos() As Boolean
        Try
            Dim bExclui As Boolean = False
            _oComando.CommandText = String.Empty
            If _dtDelete.Rows.Count > 0 Then
                PegaQtaRegistro(False)
                _oComando.CommandText = String.Empty
                With _dtDelete
                    For i As Integer = 0 To .Rows.Count - 1
                        With .Rows(i)
                            ' One delete statement per queued field is appended to CommandText, so
                            ' all of them run in a single GenericExecSqlNonQuery call. Each
                            ' statement is keyed by the record count from PegaQtaRegistro(False),
                            ' the field code, the FTP row id, SEQ and the stored start and end, so
                            ' _drFtp must not be Nothing here.
                            _oComando.CommandText += CommandFabricante.DeleteCamposReg(PegaQtaRegistro(False), .Item("CODIGO"), _drFtp("IDE_ARQUIVO_FTP"), Convert.ToInt32(.Item("SEQ")), .Item("INICIO"), .Item("FINAL"))
                        End With
                    Next
                End With
            ElseIf _dtReg.Rows.Count <= 0 Then
                'Não foi Retirado nada, então verifica se retirou todos os campos
                'Aconteceu a situação de: colocar campos no registro, retirar eles depois, mas permanecer com a quantidade de registro na tabela
                bExclui = True
            End If
            ' The batch runs only if statements were built and the empty-record case did not
            ' apply. A successful batch replaces _dtDelete with a new table, so the same fields
            ' are not sent twice, while a failed batch keeps it.
            If Not bExclui AndAlso _oComando.CommandText <> String.Empty Then
                bExclui = _sqlAccess.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                If bExclui Then
                    _dtDelete = New DataTable
                Else
                    MessageBox.Show("Registro Não Deletado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            ElseIf Not bExclui AndAlso _oComando.CommandText = String.Empty Then
                ' Case where nothing is queued and fields remain. The queue is reset and the
                ' function returns False.
                _dtDelete = New DataTable
            End If
            Return bExclui
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro DeletaRegistro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

#End Region

End Class
