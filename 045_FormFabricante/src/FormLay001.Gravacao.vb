' Manages a manufacturer's file layout on a form: it deletes stored records, defines the field
' grid and a matching DataTable, turns the settings the user enters for one field into a row of
' _dtReg, and redraws a text preview of the record in RegistroLabel. It also saves email settings
' and then FTP settings. Every database call reuses the shared _oComando, whose connection is set
' in FormLay001_Load, so Load must run before any save or delete. _sModifica decides whether
' FinalizaRegistro appends a field or edits one, and _drFtp decides whether GravaFtp inserts or
' updates. After a save, _drFtp also decides what GravaEmail and GravaFtp report.
Imports Auxiliares.Publicas

Partial Public Class FormLay001
    Inherits System.Windows.Forms.Form

    '---> VARIAVEIS DO SISTEMA <---

    '---> VARIAVEIS LOCAIS <---

    Private Function DeletaRegistro(ByVal bRegistro As Boolean) As Boolean

        ' Starts at -1 so that, with bRegistro set, an unparsed value can never pass the "greater
        ' than zero" check below.
        Dim iQtaRegistro As Integer = -1
        Dim dtReg As New DataTable

        Try

            DeletaRegistro = False

            ' Implicit string-to-Integer conversion, for example "REGISTRO 3" becomes 3; an empty
            ' or non-numeric combo text throws and ends in the Catch, which returns False.
            iQtaRegistro = RegistrosComboBox.Text.Replace("REGISTRO ", "")

            ' The command text is built before the bRegistro check, so even a rejected call leaves
            ' the new text on the shared _oComando.
            _oComando.CommandText = CommandFabricante.DeletaRegistro(ManufacturerCode, iQtaRegistro, VerificaFlag(False))

            ' A record-level delete needs a positive record number; a zero or negative one returns
            ' False without touching the database.
            If bRegistro AndAlso iQtaRegistro <= 0 Then
                DeletaRegistro = False
                Exit Function
            End If

            ' Parameters are cleared first because _oComando is shared with the other save methods
            ' and may still hold their values.
            With _oComando.Parameters
                .Clear()
                .AddWithValue("@CODFABRICANTE", ManufacturerCode)

                ' @QTAREGISTRO is bound only for a record-level delete; otherwise only the
                ' manufacturer code is passed.
                If bRegistro Then
                    .AddWithValue("@QTAREGISTRO", iQtaRegistro)
                End If
            End With

            ' The result is whatever GenericExecSqlNonQuery reports for the statement.
            DeletaRegistro = _sql.GenericExecSqlNonQuery(_oComando, True, True, True, True)

        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            DeletaRegistro = False
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds the grid columns from scratch. Only Descricao is visible, at width 268. The hidden
    ''' columns carry each field's data, and other code reads them by name, so column order here
    ''' does not matter.
    ''' </summary>
    Private Sub Desenhar()
        Try
            With CampoDataGridView

                .Columns.Clear()

                .Columns.Add("Codigo", "Codigo")
                .Columns("Codigo").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Codigo").Visible = False

                .Columns.Add("Descricao", "Descrição")
                .Columns("Descricao").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                .Columns("Descricao").Width = 268

                .Columns.Add("FlagCampo", "Campo")
                .Columns("FlagCampo").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("FlagCampo").Visible = False

                .Columns.Add("FlagTipo", "Tipo")
                .Columns("FlagTipo").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("FlagTipo").Visible = False

                .Columns.Add("Tabela", "Tabela")
                .Columns("Tabela").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Tabela").Visible = False

                .Columns.Add("Coluna", "Coluna")
                .Columns("Coluna").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Coluna").Visible = False

                .Columns.Add("AUXILIAR", "Auxiliar")
                .Columns("AUXILIAR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("AUXILIAR").Visible = False

                .Columns.Add("QTACAMPO", "TAMANHO")
                .Columns("QTACAMPO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                ' Integer ValueType is set only on QTACAMPO, IDE_CAMPO, Casas, Seq, InicioAnt and
                ' FinalAnt; the other columns take whatever values are assigned.
                .Columns("QTACAMPO").ValueType = GetType(Integer)
                .Columns("QTACAMPO").Visible = False

                .Columns.Add("IDE_CAMPO", "")
                .Columns("IDE_CAMPO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("IDE_CAMPO").ValueType = GetType(Integer)
                .Columns("IDE_CAMPO").Visible = False

                .Columns.Add("Fixo", "Fixo")
                .Columns("Fixo").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Fixo").Visible = False

                .Columns.Add("Inicio", "Inicio")
                .Columns("Inicio").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Inicio").Visible = False

                .Columns.Add("Final", "Final")
                .Columns("Final").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Final").Visible = False

                .Columns.Add("Complemento", "Complemento")
                .Columns("Complemento").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Complemento").Visible = False

                .Columns.Add("Tamanho", "Tamanho")
                .Columns("Tamanho").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Tamanho").Visible = False

                .Columns.Add("Alinhamento", "Alinhamento")
                .Columns("Alinhamento").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Alinhamento").Visible = False

                .Columns.Add("Casas", "Casas")
                .Columns("Casas").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Casas").ValueType = GetType(Integer)
                .Columns("Casas").Visible = False

                .Columns.Add("Separador", "Separador")
                .Columns("Separador").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Separador").Visible = False

                .Columns.Add("Seq", "Seq.")
                .Columns("Seq").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Seq").ValueType = GetType(Integer)
                .Columns("Seq").Visible = False

                .Columns.Add("Alteracao", "Alt.")
                .Columns("Alteracao").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Alteracao").Visible = False

                .Columns.Add("InicioAnt", "Inicio")
                .Columns("InicioAnt").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("InicioAnt").ValueType = GetType(Integer)
                .Columns("InicioAnt").Visible = False

                .Columns.Add("FinalAnt", "Final")
                .Columns("FinalAnt").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("FinalAnt").ValueType = GetType(Integer)
                .Columns("FinalAnt").Visible = False

            End With

        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' ByRef replaces the caller's table with a new one, so the caller's variable (here _dtReg)
    ''' ends up pointing at it. The column order is the contract for the positional Rows.Add calls
    ''' in FinalizaRegistro: 21 columns, with IDE_CAMPO last. Any error is swallowed without a
    ''' message.
    ''' </summary>
    Private Sub DesenharTable(ByRef dtAux As DataTable)
        Try

            dtAux = New DataTable

            With dtAux.Columns

                .Clear()

                ' Columns are added without a type, so each value is held as the caller passes it,
                ' mostly text from the form.
                .Add("Codigo")
                .Add("Descricao")
                .Add("FlagCampo")
                .Add("FlagTipo")
                .Add("Tabela")
                .Add("Coluna")
                .Add("AUXILIAR")
                .Add("QTACAMPO")
                .Add("Fixo")
                .Add("Inicio")
                .Add("Final")
                .Add("Complemento")
                .Add("Tamanho")
                .Add("Alinhamento")
                .Add("Casas")
                .Add("Separador")
                .Add("Seq")
                .Add("Alteracao")
                .Add("InicioAnt")
                .Add("FinalAnt")
                .Add("IDE_CAMPO")

            End With

        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Commits the field selected in CampoDataGridView. It stores the entered start, end, fill,
    ''' size, alignment, decimals and separator in _dtReg, updates the preview string in
    ''' RegistroLabel, and then returns the form to grid navigation.
    ''' </summary>
    Private Sub FinalizaRegistro()

        Dim iRow As Integer
        Dim iQtaTam As Integer

        Dim sTipo As New String(String.Empty)
        Dim sAlinha As New String(String.Empty)
        Dim sSeparador As New String(String.Empty)
        Dim sFix As New String(String.Empty)
        Dim sInicio As New String(String.Empty)
        Dim sCompletar As New String(String.Empty)
        Dim sLayout As New String(String.Empty)
        Dim sCasas As New String(String.Empty)
        Dim sInicioAjuste As New String(String.Empty)
        Dim sFinalAjuste As New String(String.Empty)
        Dim sAlinhadoAjuste As New String(String.Empty)

        Try

            iRow = -1
            iQtaTam = 0
            sInicio = String.Empty
            sCompletar = String.Empty
            sTipo = String.Empty
            sAlinha = String.Empty
            sSeparador = String.Empty
            sFix = String.Empty

            sCasas = CasasTextBox.Text

            ' Works on the grid's current row; with no current row this throws and the Catch below
            ' handles it.
            iRow = CampoDataGridView.CurrentRow.Index

            sTipo = CampoDataGridView.Rows(iRow).Cells("flagtipo").Value

            ' Hour ("H") and date ("A") fields take their fixed value from the matching combo;
            ' every other type takes it from DescricaoTextBox.
            If sTipo = "H" OrElse sTipo = "A" Then

                If sTipo = "H" Then
                    sFix = HoraComboBox.Text
                ElseIf sTipo = "A" Then
                    sFix = DataComboBox.Text
                End If

            Else
                sFix = DescricaoTextBox.Text
            End If

            ' Separator code: V for comma, P for point, N when neither is chosen.
            If VirgulaRadioButton.Checked Then
                sSeparador = "V"
            ElseIf PontoRadioButton.Checked Then
                sSeparador = "P"
            Else
                sSeparador = "N"
            End If

            ' Alignment code: D for right, E for left, C whenever neither of those is checked.
            If DireitaRadioButton.Checked Then
                sAlinha = "D"
            ElseIf EsquerdaRadioButton.Checked Then
                sAlinha = "E"
            Else
                sAlinha = "C"

            End If

            ' _dtReg gets its columns lazily, on the first commit, so the positional Rows.Add
            ' below matches DesenharTable.
            If _dtReg.Columns.Count <= 0 Then
                DesenharTable(_dtReg)
            End If

            ' A blank decimals value is stored as "0", so Casas is never empty in _dtReg.
            If sCasas.Trim = String.Empty Then
                sCasas = "0"
            End If

            ' Add mode. The new row's Seq is the row count before the add, so the first field gets
            ' 0, the second 1, and so on. Alteracao, InicioAnt and FinalAnt start as DBNull.
            If Not _sModifica = "Y" Then

                With CampoDataGridView.Rows(iRow)
                    _dtReg.Rows.Add(.Cells("Codigo").Value, .Cells("Descricao").Value, .Cells("FlagCampo").Value, .Cells("FlagTipo").Value,
                                    .Cells("Tabela").Value, .Cells("Coluna").Value, .Cells("AUXILIAR").Value, .Cells("QTACAMPO").Value,
                                    sFix, InicioTextBox.Text, FinalTextBox.Text, CompletarTextBox.Text, TamanhoTextBox.Text,
                                    sAlinha, sCasas, sSeparador, _dtReg.Rows.Count, DBNull.Value, DBNull.Value, DBNull.Value, .Cells("IDE_CAMPO").Value)
                End With

            Else

                ' Edit mode. The row to change is the one whose Codigo and Seq both match the grid
                ' row, because the same Codigo can appear more than once. If nothing matches,
                ' nothing is changed and the Ajuste variables stay empty.
                If _dtReg.Rows.Count > 0 Then
                    With CampoDataGridView.Rows(iRow)
                        For i As Integer = 0 To _dtReg.Rows.Count - 1
                            If _dtReg.Rows(i)("Codigo") = .Cells("Codigo").Value AndAlso
                               _dtReg.Rows(i)("Seq") = .Cells("Seq").Value Then

                                ' The previous values are kept; below, a non-empty sAlinhadoAjuste
                                ' and sFinalAjuste are what allow the full preview rebuild.
                                sInicioAjuste = _dtReg.Rows(i)("Fixo")
                                sInicioAjuste = _dtReg.Rows(i)("Inicio")
                                sFinalAjuste = _dtReg.Rows(i)("Final")
                                sCompletar = _dtReg.Rows(i)("Complemento")
                                sAlinhadoAjuste = _dtReg.Rows(i)("Tamanho")

                                ' The DataTable and the visible grid row are updated together, and
                                ' Alteracao = "S" flags the row as changed.
                                _dtReg.Rows(i)("Fixo") = sFix
                                _dtReg.Rows(i)("Inicio") = InicioTextBox.Text
                                _dtReg.Rows(i)("Final") = FinalTextBox.Text
                                _dtReg.Rows(i)("Complemento") = CompletarTextBox.Text
                                _dtReg.Rows(i)("Tamanho") = TamanhoTextBox.Text
                                _dtReg.Rows(i)("Alinhamento") = sAlinha
                                _dtReg.Rows(i)("Casas") = sCasas
                                _dtReg.Rows(i)("Separador") = sSeparador
                                _dtReg.Rows(i)("Alteracao") = "S"

                                .Cells("fixo").Value = sFix
                                .Cells("Inicio").Value = InicioTextBox.Text
                                .Cells("Final").Value = FinalTextBox.Text
                                .Cells("Complemento").Value = CompletarTextBox.Text
                                .Cells("Tamanho").Value = TamanhoTextBox.Text
                                .Cells("Alinhamento").Value = sAlinha
                                .Cells("Casas").Value = CasasTextBox.Text
                                .Cells("Separador").Value = sSeparador
                                .Cells("Alteracao").Value = "S"

                                Exit For
                            End If
                        Next
                    End With
                Else
                    With CampoDataGridView.Rows(iRow)
                        _dtReg.Rows.Add(.Cells("Codigo").Value, .Cells("Descricao").Value, .Cells("FlagCampo").Value, .Cells("FlagTipo").Value,
                                        .Cells("Tabela").Value, .Cells("Coluna").Value, .Cells("AUXILIAR").Value, .Cells("QTACAMPO").Value,
                                        sFix, InicioTextBox.Text, FinalTextBox.Text, CompletarTextBox.Text, TamanhoTextBox.Text,
                                        sAlinha, sCasas, sSeparador, _dtReg.Rows.Count, DBNull.Value, DBNull.Value, DBNull.Value, .Cells("IDE_CAMPO").Value)
                    End With
                End If

            End If

            ' Gap between the start position (objSTR.RetString with index 1 of InicioTextBox) and
            ' the preview length plus one. Example: a preview of length 10 with start 15 gives 15
            ' - 11 = 4.
            iQtaTam = Convert.ToInt32(objSTR.RetString(InicioTextBox.Text, ";", 1)) - (RegistroLabel.Text.Length + 1)

            ' With a non-zero gap, objSTR.PadR is asked for length + gap, so a gap of 4 pads a
            ' length-10 preview to 14 and the field then begins at character 15 counted from 1.
            If Not (iQtaTam = 0) Then
                RegistroLabel.Text = objSTR.PadR(RegistroLabel.Text, (RegistroLabel.Text.Length + iQtaTam), " "c)
            End If

            If Not _sModifica = "Y" Then

                sLayout = String.Empty

                ' A negative gap means the start falls inside the text already drawn, so the field
                ' is spliced in rather than appended.
                If iQtaTam < 0 Then
                    If InicioTextBox.Text.IndexOf(";") >= 0 Then

                        ' One pass per ";" counted in TamanhoTextBox; each pass takes the k-th
                        ' start, size and end from the three boxes and rewrites RegistroLabel so
                        ' the next pass splices into the updated text.
                        For k As Integer = 1 To objSTR.Occurs(TamanhoTextBox.Text, ";")
                            sLayout = RegistroLabel.Text
                            ' Keeps the characters before the start, inserts a run of sTipo of the
                            ' given size built by objSTR.PadL, then keeps the text from the end
                            ' position on. Example: length 10, start 2, size 3, end 5 gives 2 + 3
                            ' + 5 = 10 characters.
                            sLayout = sLayout.Substring(0, Convert.ToInt32(objSTR.RetString(InicioTextBox.Text, ";", k))) &
                                objSTR.PadL(sTipo, Convert.ToInt32(objSTR.RetString(TamanhoTextBox.Text, ";", k)), sTipo) &
                                sLayout.Substring(Convert.ToInt32(objSTR.RetString(FinalTextBox.Text, ";", k)), sLayout.Length - Convert.ToInt32(objSTR.RetString(FinalTextBox.Text, ";", k)))
                            If Not sLayout = String.Empty Then
                                RegistroLabel.Text = sLayout
                                sLayout = String.Empty
                            End If
                        Next
                        sLayout = RegistroLabel.Text

                    Else
                        sLayout = RegistroLabel.Text
                        ' A single start that lies inside the preview is spliced the same way; a
                        ' start at or past its end is reached by appending spaces and then the
                        ' field run.
                        If sLayout.Length > Convert.ToInt32(InicioTextBox.Text) Then
                            sLayout = sLayout.Substring(0, Convert.ToInt32(InicioTextBox.Text)) &
                                objSTR.PadL(sTipo, Convert.ToInt32(TamanhoTextBox.Text), sTipo) &
                                sLayout.Substring(Convert.ToInt32(FinalTextBox.Text), sLayout.Length - Convert.ToInt32(FinalTextBox.Text))

                        Else
                            iQtaTam = Convert.ToInt32(InicioTextBox.Text) - sLayout.Length
                            For i As Integer = 0 To iQtaTam - 1
                                sLayout = sLayout & " "
                            Next
                            sLayout = sLayout & objSTR.PadL(sTipo, Convert.ToInt32(TamanhoTextBox.Text), sTipo)
                        End If

                    End If

                Else
                    ' A gap of zero or more means the preview now ends where the field begins, so
                    ' each size (one per ";" counted, or the single value) is appended as a run of
                    ' sTipo.
                    If TamanhoTextBox.Text.IndexOf(";") >= 0 Then
                        sLayout = RegistroLabel.Text
                        For k As Integer = 1 To objSTR.Occurs(TamanhoTextBox.Text, ";")
                            sLayout = sLayout &
                                objSTR.PadL(sTipo, Convert.ToInt32(objSTR.RetString(TamanhoTextBox.Text, ";", k)), sTipo)
                        Next

                    Else
                        sLayout = RegistroLabel.Text & objSTR.PadL(sTipo, Convert.ToInt32(TamanhoTextBox.Text), sTipo)

                    End If
                End If

                RegistroLabel.Text = sLayout

            Else

                ' In edit mode the preview is rebuilt only when a matching row was found; it is
                ' then redrawn from every row of _dtReg in table order.
                If Not sAlinhadoAjuste = String.Empty AndAlso Not sFinalAjuste = String.Empty Then

                    sLayout = String.Empty

                    For i As Integer = 0 To _dtReg.Rows.Count - 1
                        With _dtReg.Rows(i)

                            sTipo = .Item("flagtipo")

                            ' Spaces are added only when a start lies beyond the current length.
                            ' After the inner loop the text has reached the largest of the row's
                            ' starts, so a start that is already covered adds nothing.
                            If .Item("inicio").ToString.IndexOf(";") >= 0 Then
                                For k As Integer = 1 To objSTR.Occurs(.Item("inicio").ToString, ";")
                                    iQtaTam = Convert.ToInt32(objSTR.RetString(.Item("inicio"), ";", k).Replace(";", "")) - sLayout.Length
                                    If iQtaTam > 0 Then
                                        For z As Integer = 0 To iQtaTam - 1
                                            sLayout = sLayout & " "
                                        Next
                                    End If
                                Next

                            Else
                                ' Example: after "NNN" (length 3) a row starting at 5 adds 2
                                ' spaces before its run.
                                iQtaTam = Convert.ToInt32(.Item("inicio")) - sLayout.Length
                                If iQtaTam > 0 Then
                                    For z As Integer = 0 To iQtaTam - 1
                                        sLayout = sLayout & " "
                                    Next
                                End If
                            End If

                            ' Each listed size (one per ";" counted, or the single value) is
                            ' appended as a run of that row's type letter.
                            If .Item("Tamanho").ToString.IndexOf(";") >= 0 Then
                                For k As Integer = 1 To objSTR.Occurs(.Item("Tamanho").ToString, ";")
                                    sLayout = sLayout & objSTR.PadL(sTipo, Convert.ToInt32(objSTR.RetString(.Item("Tamanho").ToString, ";", k)), sTipo)
                                Next
                            Else
                                sLayout = sLayout & objSTR.PadL(sTipo, Convert.ToInt32(.Item("Tamanho")), sTipo)
                            End If

                        End With

                    Next
                    RegistroLabel.Text = sLayout

                End If

            End If

            ' Clears the entry fields, leaves information mode, and hands focus back to the grid
            ' with F8 and F12 enabled again.
            LimpaRegistro(False)

            CamposInformacao(False)

            CampoDataGridView.Enabled = True
            CampoDataGridView.Select()

            HabBotoes(True)

        Catch ex As System.Exception
            ' On error the grid stays disabled and focus goes to InicioTextBox, so the user
            ' corrects the entry; the buttons are not re-enabled here.
            MessageBox.Show(ex.Message, "Erro FinalizaRegistro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            CampoDataGridView.Enabled = False
            InicioTextBox.Select()
        End Try
    End Sub

    ''' <summary>
    ''' Inserts the trimmed address, password and SMTP host for the manufacturer (the fourth
    ''' argument is passed as ""). Only if that insert succeeds does it go on to GravaFtp, whose own
    ''' result is not used here.
    ''' </summary>
    Private Function GravaEmail() As Boolean
        Try

            _oComando.CommandText = CommandFabricante.InsertArquivoEmail(Trim(EmailTextBox.Text), Trim(SenhaSmtpTextBox.Text), Trim(SmtpTextBox.Text), "", ManufacturerCode)

            If _sql.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                GravaFtp()
            End If

            ' The result reflects only whether _drFtp is set, so it is True whenever FTP data is
            ' loaded, even if the email insert failed.
            GravaEmail = Not _drFtp Is Nothing

        Catch ex As System.Exception
            GravaEmail = False
            MessageBox.Show(ex.Message, "Erro VerificaEmail", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Saves the FTP settings. It builds an insert when no _drFtp row is loaded and an update of
    ''' the row's IDE_ARQUIVO_FTP when one is. After a successful run it reloads through CarregaFtp.
    ''' </summary>
    Private Function GravaFtp() As Boolean
        Try

            _oComando.CommandText = String.Empty

            ' Passive mode is stored as S/N, and the connection type as W when WSRadioButton is
            ' checked, otherwise F.
            Dim sPassiva = "N"
            If PassiveCheckBox.Checked Then sPassiva = "S"

            Dim sTipo = "F"
            If WSRadioButton.Checked Then sTipo = "W"

            ' The path is trimmed in the box first, so the comparison and the saved value below
            ' both use the trimmed text.
            CaminhoTextBox.Text = Trim(CaminhoTextBox.Text)

            objAUX.AjeitaPath(CaminhoTextBox.Text, "\")

            If Not _drFtp Is Nothing Then

                With _drFtp

                    ' An update is built only when one of the five compared texts differs from the
                    ' loaded row. The timer, passive and type values are not compared, so changing
                    ' only those leaves the command empty and nothing is run.
                    If Not Trim(FtpTextBox.Text) = .Item("DSC_ARQUIVO_FTP").ToString OrElse
                       Not Trim(FtpSenhaTextBox.Text) = .Item("PWD_ARQUIVO_FTP").ToString OrElse
                       Not Trim(ArquivoTextBox.Text) = .Item("DSC_ARQUIVO").ToString OrElse
                       Not Trim(UsuarioTextBox.Text) = .Item("DSC_USUARIO").ToString OrElse
                       Not Trim(CaminhoTextBox.Text) = .Item("DSC_CAMINHO").ToString Then

                        ' Convert.ToInt32 on TimerTextBox throws for empty or non-numeric text,
                        ' which ends in the Catch with False.
                        _oComando.CommandText = CommandFabricante.UpdateFtp(ManufacturerCode, Trim(FtpTextBox.Text), Trim(FtpSenhaTextBox.Text), Trim(ArquivoTextBox.Text), VerificaFlag(False), CInt(.Item("IDE_ARQUIVO_FTP")),
                                                          Trim(UsuarioTextBox.Text), Trim(CaminhoTextBox.Text), Convert.ToInt32(Trim(TimerTextBox.Text)), sPassiva, sTipo)

                    Else
                        _oComando.CommandText = String.Empty
                    End If

                End With

            Else

                _oComando.CommandText = CommandFabricante.InsertFtp(ManufacturerCode, Trim(FtpTextBox.Text), Trim(FtpSenhaTextBox.Text), Trim(ArquivoTextBox.Text), VerificaFlag(False),
                                                   Trim(UsuarioTextBox.Text), Trim(CaminhoTextBox.Text), Convert.ToInt32(Trim(TimerTextBox.Text)), sPassiva, sTipo)

            End If

            ' An empty command means there is nothing to save, so no database call is made.
            If Not _oComando.CommandText = String.Empty Then

                If _sql.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                    CarregaFtp()
                End If

            End If

            ' As in GravaEmail, success is judged by whether _drFtp is set after the save.
            GravaFtp = Not _drFtp Is Nothing

        Catch ex As System.Exception
            GravaFtp = False
            MessageBox.Show(ex.Message, "Erro VerificaFtp", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Load resets _bVerifica and gives the shared _oComando its connection before IniciaTela and
    ''' CarregaEmail run, so later commands on _oComando have a connection.
    ''' </summary>
    Private Sub FormLay001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            _bVerifica = False
            _oComando.Connection = Conexao.GenericCommand.GenericConnection

            IniciaTela()
            CarregaEmail()

        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Erro FormLay001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' F8 and F12 are always enabled or disabled together; FinalizaRegistro re-enables them once a
    ''' field is committed.
    ''' </summary>
    Private Sub HabBotoes(ByVal bHab As Boolean)
        Try
            F8Button.Enabled = bHab
            F12Button.Enabled = bHab

        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Erro HabBotoes", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
