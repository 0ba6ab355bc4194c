' Edits and saves a manufacturer's file layout. It sets up the field grid, collects each field's
' position, size, fixed value and format into the _dtReg table, and redraws RegistroLabel as a
' text preview of the record. It also deletes register definitions and saves the email and FTP
' transfer settings. Every database method reuses the shared _oComando, replacing its text and
' parameters on each call, and the form's Load sets its connection. _sModifica picks between
' adding a field and changing one, and _drFtp decides between inserting and updating FTP settings.
Imports Auxiliares.Publicas

Partial Public Class FormLay00
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Deletes one register (bRegistro True) or every register of ManufacturerCode (False) and
    ''' returns the outcome of the non-query. The register number comes from the combo text with
    ''' "REGISTRO " removed, so "REGISTRO 3" gives 3. Text that is not numeric throws on the
    ''' implicit conversion, which shows the message and returns False.
    ''' </summary>
    Private Function DeletaRegistro(ByVal bRegistro As Boolean) As Boolean

        Dim iResult As Integer = -1

        Try

            DeletaRegistro = False

            iResult = RegistrosComboBox.Text.Replace("REGISTRO ", "")

            ' The SQL is built before the number is checked, so a rejected number still leaves
            ' this text on the shared command.
            _oComando.CommandText = CommandFabricante.DeletaRegistro(ManufacturerCode, iResult, VerificaFlag(False))

            ' Only single-register deletes need a positive number, so "REGISTRO 0" returns False
            ' before any parameter is set or SQL is run.
            If bRegistro AndAlso iResult <= 0 Then Return False

            With _oComando.Parameters

                ' The command is shared, so parameters from an earlier call are cleared before
                ' this call's values are bound.
                .Clear()
                .AddWithValue("@CODFABRICANTE", ManufacturerCode)

                ' @QTAREGISTRO is bound only for a single-register delete, so the
                ' whole-manufacturer SQL gets only @CODFABRICANTE.
                If bRegistro Then .AddWithValue("@QTAREGISTRO", iResult)

            End With

            ' Any exception from the execution is caught below and turned into a message box and a
            ' False result.
            Return _sqlAccess.GenericExecSqlNonQuery(_oComando, True, True, True, True)

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Rebuilds the field grid's columns from scratch. Only Descricao is shown, at 268 pixels wide.
    ''' The other columns stay hidden and hold each field's metadata and layout values, which
    ''' FinalizaRegistro reads by column name.
    ''' </summary>
    Private Sub Desenhar()

        Try

            With CampoDataGridView
                ' Clearing first lets a second call run without adding duplicate column names.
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
                ' Integer value type makes the grid compare and parse this column as a number, not
                ' as text. The same applies to IDE_CAMPO, Casas, Seq, InicioAnt and FinalAnt.
                .Columns("QTACAMPO").ValueType = GetType(Integer)
                .Columns("QTACAMPO").Visible = False

                ' IDE_CAMPO sits ninth here but last in DesenharTable, so the grid and table
                ' columns differ in position and must only be matched by name.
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

                ' Seq is the field's 0-based position in _dtReg. Together with Codigo it finds the
                ' table row to update when a field is changed.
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

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Replaces the caller's variable with a new, empty DataTable through ByRef and adds untyped
    ''' columns. Their order must match the positional arguments of the two _dtReg.Rows.Add calls in
    ''' FinalizaRegistro, which put sFixo in Fixo and the row count in Seq. Any exception here is
    ''' swallowed, with no message.
    ''' </summary>
    Private Sub DesenharTable(ByRef dtAux As DataTable)

        Try

            dtAux = New DataTable
            With dtAux.Columns
                .Clear()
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

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Commits the field being edited. In add mode it appends a _dtReg row; in change mode
    ''' (_sModifica "Y") it updates the row whose Codigo and Seq match the current grid row. It then
    ''' redraws RegistroLabel, where each field is a run of its type letter at its start position,
    ''' and returns the form to grid navigation. On any error it disables the grid and puts focus on
    ''' InicioTextBox so the values can be corrected.
    ''' </summary>
    Private Sub FinalizaRegistro()

        Dim iLinha As Integer
        Dim iDif As Integer
        Dim sTipo As String = New String("")
        Dim sSeparar As String = New String("")
        Dim sPontVirg As String = New String("")
        Dim sFixo As String = New String("")
        Dim sFixoAnt As String = New String("")
        Dim sInicioAnt As String = New String("")
        Dim sAuxiliar As String = New String("")
        Dim sDecimal As String = New String("")
        Dim sComplemAnt As String = New String("")
        Dim sFinal As String = New String("")
        Dim sTamanhoAnt As String = New String("")

        Try

            iLinha = -1
            iDif = 0

            sFixoAnt = String.Empty
            sInicioAnt = String.Empty
            sTipo = String.Empty
            sSeparar = String.Empty
            sPontVirg = String.Empty
            sFixo = String.Empty
            sDecimal = CasasTextBox.Text
            ' Throws when the grid has no current row, which sends control to the error handler.
            iLinha = CampoDataGridView.CurrentRow.Index

            sTipo = CampoDataGridView.Rows(iLinha).Cells("flagtipo").Value
            ' The fixed value comes from the time combo for type "H", the date combo for type "A"
            ' and the description box for any other type.
            If sTipo <> "H" AndAlso sTipo <> "A" Then
                sFixo = DescricaoTextBox.Text
            ElseIf sTipo = "H" Then
                sFixo = HoraComboBox.Text
            ElseIf sTipo = "A" Then
                sFixo = DataComboBox.Text
            End If

            ' The decimal separator is stored as V (comma), P (point) or N (none). The alignment
            ' below is stored as D (right), E (left) or C (neither button checked).
            If VirgulaRadioButton.Checked Then
                sPontVirg = "V"
            ElseIf PontoRadioButton.Checked Then
                sPontVirg = "P"
            Else
                sPontVirg = "N"
            End If

            If DireitaRadioButton.Checked Then
                sSeparar = "D"
            ElseIf EsquerdaRadioButton.Checked Then
                sSeparar = "E"
            Else
                sSeparar = "C"
            End If

            ' The table is created on first use, so the first committed field also builds the
            ' column layout that the Rows.Add calls depend on.
            If _dtReg.Columns.Count <= 0 Then _
                DesenharTable(_dtReg)

            ' A blank decimal-places box is stored as "0" in _dtReg.
            If sDecimal.Trim = String.Empty Then sDecimal = "0"

            ' Any value other than "Y" means add mode. Seq gets the row count before the add, so
            ' the first field gets 0, the second 1, and so on. Alteracao, InicioAnt and FinalAnt
            ' start as DBNull.
            If _sModifica <> "Y" Then

                With CampoDataGridView.Rows(iLinha)
                    _dtReg.Rows.Add(.Cells("Codigo").Value,
                                    .Cells("Descricao").Value,
                                    .Cells("FlagCampo").Value,
                                    .Cells("FlagTipo").Value,
                                    .Cells("Tabela").Value,
                                    .Cells("Coluna").Value,
                                    .Cells("AUXILIAR").Value,
                                    .Cells("QTACAMPO").Value,
                                    sFixo,
                                    InicioTextBox.Text,
                                    FinalTextBox.Text,
                                    CompletarTextBox.Text,
                                    TamanhoTextBox.Text,
                                    sSeparar,
                                    sDecimal,
                                    sPontVirg,
                                    _dtReg.Rows.Count,
                                    DBNull.Value,
                                    DBNull.Value,
                                    DBNull.Value,
                                    .Cells("IDE_CAMPO").Value)
                End With

            ElseIf _dtReg.Rows.Count > 0 Then

                With CampoDataGridView.Rows(iLinha)
                    For iCampo As Integer = 0 To _dtReg.Rows.Count - 1
                        ' Both Codigo and Seq must match, so the same field code used twice in one
                        ' register is told apart by position. Only the first match is changed.
                        ' With no match, sTamanhoAnt and sFinal stay empty and the label is not
                        ' rebuilt.
                        If _dtReg.Rows(iCampo).Item("Codigo") = .Cells("Codigo").Value AndAlso
                           _dtReg.Rows(iCampo).Item("Seq") = .Cells("Seq").Value Then
                            ' The earlier values are kept so that the rebuild below only runs when
                            ' an existing row was really found.
                            sFixoAnt = _dtReg.Rows(iCampo).Item("Fixo")
                            sInicioAnt = _dtReg.Rows(iCampo).Item("Inicio")
                            sFinal = _dtReg.Rows(iCampo).Item("Final")
                            sComplemAnt = _dtReg.Rows(iCampo).Item("Complemento")
                            sTamanhoAnt = _dtReg.Rows(iCampo).Item("Tamanho")

                            _dtReg.Rows(iCampo).Item("Fixo") = sFixo
                            _dtReg.Rows(iCampo).Item("Inicio") = InicioTextBox.Text
                            _dtReg.Rows(iCampo).Item("Final") = FinalTextBox.Text
                            _dtReg.Rows(iCampo).Item("Complemento") = CompletarTextBox.Text
                            _dtReg.Rows(iCampo).Item("Tamanho") = TamanhoTextBox.Text
                            _dtReg.Rows(iCampo).Item("Alinhamento") = sSeparar
                            _dtReg.Rows(iCampo).Item("Casas") = sDecimal
                            _dtReg.Rows(iCampo).Item("Separador") = sPontVirg
                            _dtReg.Rows(iCampo).Item("Alteracao") = "S"

                            ' The grid row gets the same values so it stays in step with _dtReg.
                            ' Casas takes the raw box text here, so a blank box stays blank in the
                            ' grid but becomes "0" in the table.
                            .Cells("fixo").Value = sFixo
                            .Cells("Inicio").Value = InicioTextBox.Text
                            .Cells("Final").Value = FinalTextBox.Text
                            .Cells("Complemento").Value = CompletarTextBox.Text
                            .Cells("Tamanho").Value = TamanhoTextBox.Text
                            .Cells("Alinhamento").Value = sSeparar
                            .Cells("Casas").Value = CasasTextBox.Text
                            .Cells("Separador").Value = sPontVirg
                            .Cells("Alteracao").Value = "S"
                            Exit For
                        End If
                    Next
                End With
            Else
                ' Change mode with an empty table falls back to appending, just like add mode.
                With CampoDataGridView.Rows(iLinha)
                    _dtReg.Rows.Add(.Cells("Codigo").Value,
                                    .Cells("Descricao").Value,
                                    .Cells("FlagCampo").Value,
                                    .Cells("FlagTipo").Value,
                                    .Cells("Tabela").Value,
                                    .Cells("Coluna").Value,
                                    .Cells("AUXILIAR").Value,
                                    .Cells("QTACAMPO").Value,
                                    sFixo,
                                    InicioTextBox.Text,
                                    FinalTextBox.Text,
                                    CompletarTextBox.Text,
                                    TamanhoTextBox.Text,
                                    sSeparar,
                                    sDecimal,
                                    sPontVirg,
                                    _dtReg.Rows.Count,
                                    DBNull.Value,
                                    DBNull.Value,
                                    DBNull.Value,
                                    .Cells("IDE_CAMPO").Value)
                End With

            End If

            'Repreenche Registro de acordo com o tamanho
            iDif = Convert.ToInt32(objSTR.RetString(InicioTextBox.Text, ";", 1)) - (RegistroLabel.Text.Length + 1)
            ' iDif is the start position minus the label length plus one. With a label of 10
            ' characters and a start of 15, iDif is 4 and the label is padded to 14, so the next
            ' appended character lands at 1-based position 15.
            If iDif <> 0 Then
                RegistroLabel.Text = objSTR.PadR(RegistroLabel.Text, RegistroLabel.Text.Length + iDif, " "c)
            End If

            'recompoe o registro na tela
            If _sModifica <> "Y" Then
                sAuxiliar = String.Empty
                ' A negative iDif means the field starts inside text already in the label, so its
                ' run is spliced in and does not overwrite the tail. With "XXXXXXXXXX", start 3,
                ' size 4 and final 7, the result is "XXX", the 4-character run, then "XXX".
                If iDif < 0 Then
                    If _
                        InicioTextBox.Text.IndexOf(";") >= 0 Then
                        ' For a multi-part field, the loop count is the number of ';' in the size
                        ' box, and part iParte of the start, size and final boxes is used on each
                        ' pass.
                        For iParte As Integer = 1 To objSTR.Occurs(TamanhoTextBox.Text, ";")

                            sAuxiliar = RegistroLabel.Text
                            sAuxiliar = sAuxiliar.Substring(0, Convert.ToInt32(objSTR.RetString(InicioTextBox.Text, ";", iParte))) _
                                & objSTR.PadL(sTipo, Convert.ToInt32(objSTR.RetString(TamanhoTextBox.Text, ";", iParte)), CChar(sTipo)) _
                                & sAuxiliar.Substring(Convert.ToInt32(objSTR.RetString(FinalTextBox.Text, ";", iParte)), sAuxiliar.Length - Convert.ToInt32(objSTR.RetString(FinalTextBox.Text, ";", iParte)))
                            If sAuxiliar <> String.Empty Then
                                RegistroLabel.Text = sAuxiliar
                                sAuxiliar = String.Empty
                            End If
                        Next
                        sAuxiliar = RegistroLabel.Text
                    Else
                        sAuxiliar = RegistroLabel.Text
                        ' A label no longer than the start gets spaces up to the start, with the
                        ' run added after them, and is not spliced.
                        If sAuxiliar.Length > Convert.ToInt32(InicioTextBox.Text) Then
                            sAuxiliar = sAuxiliar.Substring(0, Convert.ToInt32(InicioTextBox.Text)) _
                                & objSTR.PadL(sTipo, Convert.ToInt32(TamanhoTextBox.Text), CChar(sTipo)) _
                                & sAuxiliar.Substring(Convert.ToInt32(FinalTextBox.Text), sAuxiliar.Length - Convert.ToInt32(FinalTextBox.Text))
                        Else
                            iDif = Convert.ToInt32(InicioTextBox.Text) - sAuxiliar.Length
                            For iEspaco As Integer = 0 To iDif - 1
                                sAuxiliar = sAuxiliar & " "
                            Next
                            sAuxiliar = sAuxiliar & objSTR.PadL(sTipo, Convert.ToInt32(TamanhoTextBox.Text), CChar(sTipo))
                        End If
                    End If
                Else
                    ' Here the label already reaches the start, so the runs for each size part are
                    ' appended one after another.
                    If _
                        TamanhoTextBox.Text.IndexOf(";") >= 0 Then
                        sAuxiliar = RegistroLabel.Text
                        For iParte As Integer = 1 To objSTR.Occurs(TamanhoTextBox.Text, ";")
                            sAuxiliar = sAuxiliar & objSTR.PadL(sTipo, Convert.ToInt32(objSTR.RetString(TamanhoTextBox.Text, ";", iParte)), CChar(sTipo))
                        Next
                    Else
                        sAuxiliar = RegistroLabel.Text & objSTR.PadL(sTipo, Convert.ToInt32(TamanhoTextBox.Text), CChar(sTipo))
                    End If
                End If
                RegistroLabel.Text = sAuxiliar
            Else
                ' Change mode rebuilds the whole label from _dtReg in table order. For each row it
                ' pads with spaces up to that row's start, then appends runs for its sizes. A
                ' start behind the current length adds no spaces, so overlapping fields are
                ' written end to end.
                If sTamanhoAnt <> String.Empty AndAlso sFinal <> String.Empty Then
                    sAuxiliar = String.Empty
                    For iReg As Integer = 0 To _dtReg.Rows.Count - 1
                        With _dtReg.Rows(iReg)
                            sTipo = .Item("flagtipo")
                            If .Item("inicio").ToString.IndexOf(";") >= 0 Then

                                For iParte As Integer = 1 To objSTR.Occurs(.Item("inicio").ToString, ";")
                                    ' Any ';' left in the returned part is removed before the
                                    ' conversion, so it does not break the integer parse.
                                    iDif = Convert.ToInt32(objSTR.RetString(CStr(.Item("inicio")), ";", iParte).Replace(";", "")) - sAuxiliar.Length

                                    If iDif > 0 Then
                                        For iEspaco As Integer = 0 To iDif - 1
                                            sAuxiliar = sAuxiliar & " "
                                        Next
                                    End If
                                Next
                            Else
                                iDif = Convert.ToInt32(.Item("inicio")) - sAuxiliar.Length
                                If iDif > 0 Then
                                    For iEspaco As Integer = 0 To iDif - 1
                                        sAuxiliar = sAuxiliar & " "
                                    Next
                                End If
                            End If

                            If .Item("Tamanho").ToString.IndexOf(";") >= 0 Then
                                For iParte As Integer = 1 To objSTR.Occurs(.Item("Tamanho").ToString, ";")
                                    sAuxiliar = sAuxiliar & objSTR.PadL(sTipo, Convert.ToInt32(objSTR.RetString(.Item("Tamanho").ToString, ";", iParte)), CChar(sTipo))
                                Next
                            Else
                                sAuxiliar = sAuxiliar & objSTR.PadL(sTipo, Convert.ToInt32(.Item("Tamanho")), CChar(sTipo))
                            End If
                        End With
                    Next
                    RegistroLabel.Text = sAuxiliar

                End If

            End If

            ' With the field committed, the edit boxes are cleared, the field-information controls
            ' are reset, and grid navigation and the F8/F12 buttons come back.
            LimpaRegistro(False)

            CamposInformacao(False)

            CampoDataGridView.Enabled = True
            CampoDataGridView.Select()
            HabBotoes(True)

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Erro FinalizaRegistro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            CampoDataGridView.Enabled = False
            InicioTextBox.Select()

        End Try

    End Sub
    ''' <summary>
    ''' Inserts the email settings from the trimmed text boxes, passing an empty string as the
    ''' fourth value. Only a successful insert goes on to GravaFtp, whose own result is ignored. The
    ''' return value only shows whether _drFtp is set after these steps, so a failed email insert
    ''' can still return True when an FTP row was already loaded.
    ''' </summary>
    Private Function GravaEmail() As Boolean

        Try

            _oComando.CommandText =
                CommandFabricante.InsertArquivoEmail(Trim(EmailTextBox.Text),
                                                     Trim(SenhaSmtpTextBox.Text),
                                                     Trim(SmtpTextBox.Text),
                                                     "",
                                                     ManufacturerCode)

            If _
                _sqlAccess.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then _
                    GravaFtp()

            Return _drFtp IsNot Nothing

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Erro VerificaEmail", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False

        End Try

    End Function
    ''' <summary>
    ''' Saves the FTP transfer settings. With no loaded _drFtp it inserts them; otherwise it updates
    ''' the loaded row, identified by IDE_ARQUIVO_FTP. After a successful run it calls CarregaFtp
    ''' and returns whether _drFtp is set. A timer box that is empty or not numeric throws on
    ''' Convert.ToInt32, which shows the message and returns False.
    ''' </summary>
    Private Function GravaFtp() As Boolean

        Dim sPassivo As String
        Dim sArquivoTipo As String

        Try
            _oComando.CommandText = String.Empty

            sPassivo = "N"
            ' The passive flag is stored as "S" or "N", and the file type as "W" when the WS
            ' option is checked, otherwise "F".
            If PassiveCheckBox.Checked Then _
                sPassivo = "S"

            sArquivoTipo = "F"
            If WSRadioButton.Checked Then _
                sArquivoTipo = "W"

            ' The path box is trimmed in place, so the comparison and saved value below use the
            ' text as it stands after AjeitaPath.
            CaminhoTextBox.Text = Trim(CaminhoTextBox.Text)
            objAUX.AjeitaPath(CaminhoTextBox.Text, "\")

            If _drFtp IsNot Nothing Then

                With _drFtp

                    ' Only host, password, file, user and path are compared with the stored row. A
                    ' change limited to the timer, passive flag or file type leaves the command
                    ' empty and saves nothing.
                    If Trim(FtpTextBox.Text) <> .Item("DSC_ARQUIVO_FTP").ToString _
                    OrElse Trim(FtpSenhaTextBox.Text) <> .Item("PWD_ARQUIVO_FTP").ToString _
                    OrElse Trim(ArquivoTextBox.Text) <> .Item("DSC_ARQUIVO").ToString _
                    OrElse Trim(UsuarioTextBox.Text) <> .Item("DSC_USUARIO").ToString _
                    OrElse Trim(CaminhoTextBox.Text) <> .Item("DSC_CAMINHO").ToString Then

                        _oComando.CommandText =
                            CommandFabricante.UpdateFtp(ManufacturerCode,
                                                        Trim(FtpTextBox.Text),
                                                        Trim(FtpSenhaTextBox.Text),
                                                        Trim(ArquivoTextBox.Text),
                                                        VerificaFlag(False),
                                                        CInt(.Item("IDE_ARQUIVO_FTP")),
                                                        Trim(UsuarioTextBox.Text),
                                                        Trim(CaminhoTextBox.Text),
                                                        Convert.ToInt32(Trim(TimerTextBox.Text)),
                                                        sPassivo,
                                                        sArquivoTipo)

                    Else
                        ' An empty command text is the signal, checked below, to skip execution
                        ' when nothing compared has changed.
                        _oComando.CommandText = String.Empty

                    End If

                End With

            Else

                _oComando.CommandText =
                    CommandFabricante.InsertFtp(ManufacturerCode,
                                                Trim(FtpTextBox.Text),
                                                Trim(FtpSenhaTextBox.Text),
                                                Trim(ArquivoTextBox.Text),
                                                VerificaFlag(False),
                                                Trim(UsuarioTextBox.Text),
                                                Trim(CaminhoTextBox.Text),
                                                Convert.ToInt32(Trim(TimerTextBox.Text)),
                                                sPassivo,
                                                sArquivoTipo)

            End If

            ' AndAlso skips the database call when there is no command, and the reload only
            ' follows a successful execution.
            If _
                _oComando.CommandText <> String.Empty AndAlso _
                _sqlAccess.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then _
                    CarregaFtp()

            Return _drFtp IsNot Nothing

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Erro VerificaFtp", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False

        End Try

    End Function
    ''' <summary>
    ''' Clears _bVerifica and attaches the shared connection to _oComando before the screen is set
    ''' up and the email settings are loaded. A failure in any step is shown as a message, and the
    ''' form still opens.
    ''' </summary>
    Private Sub FormLay001_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            _bVerifica = False

            _oComando.Connection = Conexao.GenericCommand.GenericConnection

            IniciaTela()
            CarregaEmail()

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Erro FormLay001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub
    ''' <summary>
    ''' Enables or disables the F8 and F12 buttons together. FinalizaRegistro turns them back on
    ''' once a field has been committed.
    ''' </summary>
    Private Sub HabBotoes(bHab As Boolean)

        Try
            F8Button.Enabled = bHab
            F12Button.Enabled = bHab

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Erro HabBotoes", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

End Class
