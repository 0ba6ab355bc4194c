' Loads a manufacturer's file-layout setup from the database into this form and builds a character
' preview of one layout record. All queries reuse the shared command `_oComando`, clearing its
' parameters each time, and run through `_sql.GenericReadSql` or `GenericExecSqlNonQuery`.
' `CarregaFtp` fills `_drFtp`, which `CarregaRegistro` and `DeletaCampos` read, so it must run
' before them. `CarregaInformacao` turns one record's fields into the `_dtReg` table and the
' `RegistroLabel` preview, then fills the grid itself or hands that to `CamposRegistro`.
' `DeletaCampos` runs the removals queued in `_dtDelete` as one batch.
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares
Imports Auxiliares.Publicas

Partial Public Class FormLay001
    Inherits System.Windows.Forms.Form

#Region "Declaração de Variáveis/Propriedades"

#End Region

#Region "Procedure/Function"

    ''' <summary>
    ''' With bHab True, enables the grid and reloads it with the manufacturer's field list. With
    ''' False, disables and empties it, clears the preview and resets which record types may be
    ''' chosen.
    ''' </summary>
    Private Sub CamposRegistro(bHab As Boolean)
        Dim sFlag As String = String.Empty
        Dim dtTemp As New DataTable()
        Try
            Me.CampoDataGridView.Enabled = bHab
            If bHab = True Then
                ' The flag sent to the query is the two `VerificaFlag` results joined, the False
                ' one first.
                sFlag = VerificaFlag(False)
                sFlag &= VerificaFlag(True)
                _oComando.CommandText = CommandFabricante.SelectCampos()
                With _oComando.Parameters
                    .Clear()
                    .AddWithValue("@CODFABRICANTE", Me.ManufacturerCode)
                    .AddWithValue("@FLAGCAMPO", sFlag)
                End With
                If _sql.GenericReadSql(dtTemp, _oComando, "Campos") = True AndAlso dtTemp.Rows.Count > 0 Then
                    Me.CampoDataGridView.Rows.Clear()
                    ' Refresh repaints the emptied grid before the rows are added, without
                    ' running any queued user input at this point.
                    Me.CampoDataGridView.Refresh()
                    For iLinha As Integer = 0 To dtTemp.Rows.Count - 1
                        With dtTemp.Rows(iLinha)
                            ' The nine values are placed by position and must follow the grid's
                            ' column order. The first four use `CStr`, so a DBNull there throws
                            ' and ends the load in the Catch. The others use `ToString`, which
                            ' gives an empty string for DBNull.
                            Me.CampoDataGridView.Rows.Add(Trim(CStr(.Item("COD_CAMPO"))),
                                                          Trim(CStr(.Item("DSC_CAMPO"))),
                                                          Trim(CStr(.Item("FLAG_CAMPO"))),
                                                          Trim(CStr(.Item("FLAG_TIPO"))),
                                                          Trim(.Item("DSC_TABELA").ToString()),
                                                          Trim(.Item("DSC_CAMPO_TABELA").ToString()),
                                                          Trim(.Item("DSC_TABELA_AUXILIAR").ToString()),
                                                          .Item("QTA_CAMPO"),
                                                          .Item("IDE_CAMPO"))
                        End With
                    Next
                Else
                    MessageBox.Show("Campos Não Encontrados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                ' Focus goes to the grid whether or not fields were found.
                Me.CampoDataGridView.Select()
            Else
                ' Disabling also resets the record-type radio buttons to fit the chosen file kind.
                Me.LimpaRegistro(False)
                Me.CampoDataGridView.Rows.Clear()
                Me.RegistroLabel.Text = String.Empty
                Me.RegistrosComboBox.Select()
                ' A price file allows only body records, so header and footer are disabled. A
                ' promotion file allows header and body but no footer. Any other kind enables all
                ' three.
                If Me.PrecoRadioButton.Checked = True Then
                    Me.CorpoRadioButton.Checked = True
                    Me.CabecalhoRadioButton.Enabled = False
                    Me.RodapeRadioButton.Enabled = False
                ElseIf Me.PromocaoRadioButton.Checked = True Then
                    Me.CorpoRadioButton.Checked = True
                    Me.CabecalhoRadioButton.Enabled = True
                    Me.RodapeRadioButton.Enabled = False
                Else
                    Me.CabecalhoRadioButton.Enabled = True
                    Me.RodapeRadioButton.Enabled = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CamposRegistro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the manufacturer's email settings and keeps the first row in `_drEmail`.
    ''' </summary>
    Private Sub CarregaEmail()
        Dim dtTemp As New DataTable()
        Try
            ' `_drEmail` is reset first, so after a failed or empty read it is Nothing. The text
            ' boxes, however, keep whatever they showed before.
            _drEmail = Nothing

            _oComando.CommandText = CommandFabricante.SelectArquivoEmail()
            With _oComando.Parameters
                .Clear()
                .AddWithValue("@CODFABRICANTE", Me.ManufacturerCode)
            End With
            If _sql.GenericReadSql(dtTemp, _oComando, "Email") AndAlso dtTemp.Rows.Count > 0 Then
                _drEmail = dtTemp.Rows(0)
                With _drEmail
                    Me.EmailTextBox.Text = Trim(.Item("DSC_ARQUIVO_EMAIL").ToString)
                    Me.SmtpTextBox.Text = Trim(.Item("SMTP_ARQUIVO_EMAIL").ToString)
                    Me.SenhaSmtpTextBox.Text = Trim(.Item("PWD_ARQUIVO_EMAIL").ToString)
                End With
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CarregaEmail", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the FTP settings row for the manufacturer and the current file flag into `_drFtp` and
    ''' the FTP controls. When nothing is found, the text fields are cleared and the timer is set to
    ''' "0".
    ''' </summary>
    Private Sub CarregaFtp()
        Dim dtTemp As New DataTable()
        Try
            _drFtp = Nothing

            ' Parameters are set before `CommandText` here. The order does not matter because the
            ' two are independent until the command runs.
            With _oComando.Parameters
                .Clear()
                .AddWithValue("@CODFABRICANTE", Me.ManufacturerCode)
                .AddWithValue("@FLAGARQUIVOFTP", VerificaFlag(False))
            End With
            _oComando.CommandText = CommandFabricante.SelectFtp()
            If _sql.GenericReadSql(dtTemp, _oComando, "FTP") AndAlso dtTemp.Rows.Count > 0 Then
                _drFtp = dtTemp.Rows(0)
                With _drFtp
                    Me.FtpTextBox.Text = Trim(.Item("DSC_ARQUIVO_FTP").ToString)
                    Me.FtpSenhaTextBox.Text = Trim(.Item("PWD_ARQUIVO_FTP").ToString)
                    Me.ArquivoTextBox.Text = Trim(.Item("DSC_ARQUIVO").ToString)
                    Me.UsuarioTextBox.Text = Trim(.Item("DSC_USUARIO").ToString)
                    Me.CaminhoTextBox.Text = Trim(.Item("DSC_CAMINHO").ToString)
                    Me.TimerTextBox.Text = .Item("TMP_COMUNICACAO")
                    ' Only "S" checks Passive. Any other value unchecks it.
                    If .Item("FLG_PASSIVE") = "S" Then
                        Me.PassiveCheckBox.Checked = True
                    Else
                        Me.PassiveCheckBox.Checked = False
                    End If
                    ' "F" selects the FTP radio button. Any other value, including an empty one,
                    ' selects `WSRadioButton`.
                    If .Item("FLG_COMUNICACAO").ToString = "F" Then
                        Me.FtpRadioButton.Checked = True
                    Else
                        Me.WSRadioButton.Checked = True
                    End If
                End With
            Else
                ' On an empty result, `PassiveCheckBox` and the communication radio buttons keep
                ' their previous state.
                Me.FtpTextBox.Text = String.Empty
                Me.FtpSenhaTextBox.Text = String.Empty
                Me.ArquivoTextBox.Text = String.Empty
                Me.UsuarioTextBox.Text = String.Empty
                Me.CaminhoTextBox.Text = String.Empty
                Me.TimerTextBox.Text = "0"
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CarregaFTP", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the fields of the record numbered by `PegaQtaRegistro(True)`. It copies them into a
    ''' fresh table, draws each field's span into the `RegistroLabel` text, and finally replaces
    ''' `_dtReg`. Positions are zero-based character indexes: `NUM_INICIO` is where a field starts
    ''' and `NUM_TAMANHO` is how many characters it fills with its `FLAG_TIPO` marker.
    ''' </summary>
    Private Sub CarregaInformacao()
        Dim iQtaRegistro As Integer = 0
        Dim dtTemp As New DataTable()
        Dim dtTempReg As New DataTable()
        Dim iTamanho As Integer = 0
        Try
            iQtaRegistro = PegaQtaRegistro(True)
            ' Both tables are prepared by `DesenharTable` so that positional `Rows.Add` calls
            ' below match their columns.
            DesenharTable(_dtReg)
            DesenharTable(dtTempReg)

            ' The preview is rebuilt from empty on every load.
            Me.RegistroLabel.Text = String.Empty
            _oComando.CommandText = CommandFabricante.SelectCamposReg()
            With _oComando.Parameters
                .Clear()
                .AddWithValue("@CODFABRICANTE", Me.ManufacturerCode)
                .AddWithValue("@FLAGARQUIVOLAYOUT", VerificaFlag(False))
                .AddWithValue("@QTAREGISTRO", iQtaRegistro)
            End With
            If _sql.GenericReadSql(dtTemp, _oComando, "Campos") AndAlso dtTemp.Rows.Count > 0 Then
                ' The record type comes only from the first row. A value other than C, P or R
                ' leaves the radio buttons as they were.
                If dtTemp.Rows(0).Item("FLAG_REGISTRO") = "C" Then
                    Me.CabecalhoRadioButton.Checked = True
                ElseIf dtTemp.Rows(0).Item("FLAG_REGISTRO") = "P" Then
                    Me.CorpoRadioButton.Checked = True
                ElseIf dtTemp.Rows(0).Item("FLAG_REGISTRO") = "R" Then
                    Me.RodapeRadioButton.Checked = True
                End If

                For iLinha As Integer = 0 To dtTemp.Rows.Count - 1
                    With dtTemp.Rows(iLinha)
                        ' The 21 values are positional. `NUM_INICIO` and `NUM_FINAL` are stored
                        ' twice, after the "N" marker, and `IDE_CAMPO` comes last. Any change to
                        ' the column layout must keep this order.
                        dtTempReg.Rows.Add(Trim(CStr(.Item("COD_CAMPO"))),
                                       Trim(CStr(.Item("DSC_CAMPO"))),
                                       Trim(CStr(.Item("FLAG_CAMPO"))),
                                       Trim(CStr(.Item("FLAG_TIPO"))),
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

                        ' A `NUM_INICIO` holding ";" describes a field split into several
                        ' segments. The loop runs once per count returned by `objSTR.Occurs`, and
                        ' each pass reads that index's start, final and size through
                        ' `objSTR.RetString`.
                        If .Item("NUM_INICIO").ToString.IndexOf(";") >= 0 Then
                            For index As Integer = 1 To objSTR.Occurs(.Item("NUM_INICIO"), ";")
                                ' Each segment follows the same three cases as a single field:
                                ' starting at or past the end of the text, ending inside it, or
                                ' overlapping its end.
                                If Convert.ToInt32(objSTR.RetString(.Item("NUM_INICIO"), ";", index)) >= Me.RegistroLabel.Text.Length Then
                                    If Convert.ToInt32(objSTR.RetString(.Item("NUM_INICIO"), ";", index)) > Me.RegistroLabel.Text.Length Then
                                        ' Spaces fill the gap so the marker lands at its start
                                        ' index. Example: text length 5 and start 8 add 3 spaces
                                        ' before the marker.
                                        Me.RegistroLabel.Text &= objSTR.PadL(" ", (Convert.ToInt32(objSTR.RetString(.Item("NUM_INICIO"), ";", index)) - Me.RegistroLabel.Text.Length), " "c)
                                    End If
                                    Me.RegistroLabel.Text &= objSTR.PadL(Trim(.Item("FLAG_TIPO")), Convert.ToInt32(objSTR.RetString(.Item("NUM_TAMANHO"), ";", index)), Trim(.Item("FLAG_TIPO")))
                                ElseIf Convert.ToInt32(objSTR.RetString(.Item("NUM_FINAL"), ";", index)) <= Me.RegistroLabel.Text.Length Then
                                    Me.RegistroLabel.Text = Me.RegistroLabel.Text.Substring(0, Convert.ToInt32(objSTR.RetString(.Item("NUM_INICIO"), ";", index))) &
                           objSTR.PadL(Trim(.Item("FLAG_TIPO")), Convert.ToInt32(objSTR.RetString(.Item("NUM_TAMANHO"), ";", index)), Trim(.Item("FLAG_TIPO"))) &
                           Me.RegistroLabel.Text.Substring(Convert.ToInt32(objSTR.RetString(.Item("NUM_INICIO"), ";", index)) + Convert.ToInt32(objSTR.RetString(.Item("NUM_TAMANHO"), ";", index)))
                                Else
                                    ' The shortfall is start + size minus the current length.
                                    ' Example: length 6, start 4, size 4 gives 2, so the text
                                    ' grows to 8 before the splice.
                                    iTamanho = Convert.ToInt32(objSTR.RetString(.Item("NUM_INICIO"), ";", index)) + Convert.ToInt32(objSTR.RetString(.Item("NUM_TAMANHO"), ";", index)) - Me.RegistroLabel.Text.Length
                                    If iTamanho > 0 Then
                                        Me.RegistroLabel.Text &= objSTR.PadL("", iTamanho, " "c)
                                    End If
                                    ' The padding above makes start + size fit in the text, so
                                    ' Substring cannot throw and the text after the segment is
                                    ' kept.
                                    Me.RegistroLabel.Text = Me.RegistroLabel.Text.Substring(0, Convert.ToInt32(objSTR.RetString(.Item("NUM_INICIO"), ";", index))) &
                         objSTR.PadL(Trim(.Item("FLAG_TIPO")), Convert.ToInt32(objSTR.RetString(.Item("NUM_TAMANHO"), ";", index)), Trim(.Item("FLAG_TIPO"))) &
                         Me.RegistroLabel.Text.Substring(Convert.ToInt32(objSTR.RetString(.Item("NUM_INICIO"), ";", index)) + Convert.ToInt32(objSTR.RetString(.Item("NUM_TAMANHO"), ";", index)))
                                End If
                            Next
                        Else
                            ' Single-segment fields use the same three cases with `NUM_INICIO`,
                            ' `NUM_FINAL` and `NUM_TAMANHO` read directly.
                            If Convert.ToInt32(.Item("NUM_INICIO")) >= Me.RegistroLabel.Text.Length Then
                                If Convert.ToInt32(.Item("NUM_INICIO")) > Me.RegistroLabel.Text.Length Then
                                    Me.RegistroLabel.Text &= objSTR.PadL(" ", (Convert.ToInt32(.Item("NUM_INICIO")) - Me.RegistroLabel.Text.Length), " "c)
                                End If
                                Me.RegistroLabel.Text &= objSTR.PadL(Trim(.Item("FLAG_TIPO")), Convert.ToInt32(.Item("NUM_TAMANHO")), Trim(.Item("FLAG_TIPO")))
                            ElseIf Convert.ToInt32(.Item("NUM_FINAL")) <= Me.RegistroLabel.Text.Length Then
                                Me.RegistroLabel.Text = Me.RegistroLabel.Text.Substring(0, Convert.ToInt32(.Item("NUM_INICIO"))) &
                               objSTR.PadL(Trim(.Item("FLAG_TIPO")), Convert.ToInt32(.Item("NUM_TAMANHO")), Trim(.Item("FLAG_TIPO"))) &
                               Me.RegistroLabel.Text.Substring(Convert.ToInt32(.Item("NUM_INICIO")) + Convert.ToInt32(.Item("NUM_TAMANHO")))
                            Else
                                ' NUM_FINAL lies past the end of the preview here, so spaces are
                                ' added up to one position beyond it. That keeps the
                                ' Substring(NUM_INICIO + NUM_TAMANHO) below inside the string when
                                ' NUM_TAMANHO = NUM_FINAL - NUM_INICIO + 1. Example: length 10,
                                ' start 8, final 12, size 5 gives 3 spaces and length 13, and 8 +
                                ' 5 = 13.
                                iTamanho = Convert.ToInt32(.Item("NUM_FINAL")) - Me.RegistroLabel.Text.Length
                                If iTamanho > 0 Then
                                    Me.RegistroLabel.Text &= objSTR.PadL("", (iTamanho + 1), " "c)
                                End If
                                Me.RegistroLabel.Text = Me.RegistroLabel.Text.Substring(0, Convert.ToInt32(.Item("NUM_INICIO"))) &
                               objSTR.PadL(Trim(.Item("FLAG_TIPO")), Convert.ToInt32(.Item("NUM_TAMANHO")), Trim(.Item("FLAG_TIPO"))) &
                               Me.RegistroLabel.Text.Substring(Convert.ToInt32(.Item("NUM_INICIO")) + Convert.ToInt32(.Item("NUM_TAMANHO")))
                            End If
                        End If

                    End With
                Next
            End If

            ' With `_sModifica` "N", the grid shows the full field catalogue from
            ' `CamposRegistro`. Otherwise it shows the loaded record's fields with their layout
            ' settings.
            If _sModifica = "N" Then
                CamposRegistro(True)
            Else
                Me.CampoDataGridView.Rows.Clear()
                For iLinha As Integer = 0 To dtTempReg.Rows.Count - 1
                    With dtTempReg.Rows(iLinha)
                        ' The first nine values follow the same order as `CamposRegistro` fills.
                        ' The layout settings come after them, closing with "N" and the repeated
                        ' `INICIO` and `FINAL`, as in `dtTempReg`.
                        Me.CampoDataGridView.Rows.Add(Trim(CStr(.Item("CODIGO"))),
                                                      Trim(CStr(.Item("DESCRICAO"))),
                                                      Trim(CStr(.Item("FLAGCAMPO"))),
                                                      Trim(CStr(.Item("FLAGTIPO"))),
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
                                                      "N",
                                                      .Item("INICIO"),
                                                      .Item("FINAL"))
                    End With
                Next
                ' The grid may have been disabled by `CamposRegistro(False)`, so it is enabled
                ' before focus moves to it.
                If Me.CampoDataGridView.Enabled = False Then
                    Me.CampoDataGridView.Enabled = True
                End If
                Me.CampoDataGridView.Select()
            End If
            _dtReg = dtTempReg
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CarregaInformacao", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the record picker with one "REGISTRO n" entry per record saved for the current FTP
    ''' row, followed by "ADICIONAR". It depends on `_drFtp` from `CarregaFtp`.
    ''' </summary>
    Private Sub CarregaRegistro()
        Dim dtTemp As New DataTable()

        Try
            If _drFtp IsNot Nothing Then
                ' The same `VerificaFlag(False)` value is passed as both the layout flag and the
                ' FTP flag.
                _oComando.CommandText = CommandFabricante.SelectRegistroUnico(False)
                With _oComando.Parameters
                    .Clear()
                    .AddWithValue("@CODARQUIVOFTP", _drFtp.Item("IDE_ARQUIVO_FTP"))
                    .AddWithValue("@FLAGARQUIVOLAYOUT", VerificaFlag(False))
                    .AddWithValue("@CODFABRICANTE", Me.ManufacturerCode)
                    .AddWithValue("@FLAGARQUIVOFTP", VerificaFlag(False))
                End With
                With Me.RegistrosComboBox
                    ' The list is cleared only when `_drFtp` exists. Without it, the old items
                    ' stay and only the text is set to "ADICIONAR".
                    .Items.Clear()
                    If _sql.GenericReadSql(dtTemp, _oComando, "Registro") AndAlso dtTemp.Rows.Count > 0 Then
                        For iLinha As Integer = 0 To dtTemp.Rows.Count - 1
                            .Items.Add("REGISTRO " & Trim(CStr(dtTemp.Rows(iLinha).Item("QTA_REGISTRO"))))
                        Next
                    End If
                End With
                Me.RegistrosComboBox.Items.Add("ADICIONAR")
            End If
            ' Setting the text to "ADICIONAR" leaves the picker on the new-record entry after
            ' every load.
            Me.RegistrosComboBox.Text = "ADICIONAR"
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CarregaRegistro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Sends one batched delete for every row queued in `_dtDelete`, concatenating one
    ''' `DeleteCamposReg` statement per row. It returns True without running anything when nothing
    ''' is queued and `_dtReg` is empty. It returns False, and resets the queue, when nothing is
    ''' queued but `_dtReg` has rows.
    ''' </summary>
    Private Function DeletaCampos() As Boolean
        Try
            Dim bRet As Boolean = False

            _oComando.CommandText = String.Empty
            If _dtDelete.Rows.Count > 0 Then
                ' This result is not kept. Each row below calls `PegaQtaRegistro(False)` again for
                ' its record number.
                PegaQtaRegistro(False)

                _oComando.CommandText = String.Empty
                For iLinha As Integer = 0 To _dtDelete.Rows.Count - 1
                    With _dtDelete.Rows(iLinha)
                        ' Each statement reads `_drFtp`. If `_drFtp` is Nothing, the Catch returns
                        ' False and the queue is kept.
                        _oComando.CommandText &= CommandFabricante.DeleteCamposReg(PegaQtaRegistro(False),
                                                                                   .Item("CODIGO"),
                                                                                   _drFtp.Item("IDE_ARQUIVO_FTP"),
                                                                                   Convert.ToInt32(.Item("SEQ")),
                                                                                   .Item("INICIO"),
                                                                                   .Item("FINAL"))
                    End With
                Next
            ElseIf _dtReg.Rows.Count <= 0 Then
                bRet = True
            End If

            If bRet = False AndAlso _oComando.CommandText <> String.Empty Then
                ' All queued statements run in a single call to `GenericExecSqlNonQuery`.
                bRet = _sql.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                If bRet = True Then
                    ' The queue is emptied only after a successful run. A failure keeps it, so the
                    ' same deletes can be sent again.
                    _dtDelete = New DataTable()
                Else
                    MessageBox.Show("Registro Não Deletado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            ElseIf bRet = False AndAlso _oComando.CommandText = String.Empty Then
                _dtDelete = New DataTable()
            End If
            Return bRet
        Catch ex As Exception
            ' Any exception shows the message and returns False, leaving `_dtDelete` unchanged.
            MessageBox.Show(ex.Message, "Erro DeletaRegistro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

#End Region

End Class
