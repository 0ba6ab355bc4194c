' ***********************************************************************
'  Classe com o formulário do Layout
' ***********************************************************************
Partial Public Class FormLay00
    Inherits System.Windows.Forms.Form

#Region "Declares"
#End Region

#Region "Delegates e Events"

#End Region

#Region "Eventos do Formulário"

    ' ********************************************************************************
    '   Subrotina que trata o Click do Botão Excluir - ExcluirButton
    Private Sub ExcluirButton_Click(sender As System.Object, e As System.EventArgs) Handles ExcluirButton.Click
        ' Starts at -1 so the register number counts as invalid until it is parsed from the combo
        ' text.
        Dim iQtaArquivoLayout As Integer = -1
        Dim sUpdate As String
        sUpdate = String.Empty
        Try
            ' Acts only on a real register entry: an empty selection or the "ADICIONAR" entry has
            ' nothing to delete.
            If (ExcluirButton.Enabled) AndAlso
               (RegistrosComboBox.Text <> String.Empty) AndAlso
               (RegistrosComboBox.Text <> "ADICIONAR") Then
                ExcluirButton.Select()
                ' The button stays disabled while the dialog and the database call run, so a
                ' second click cannot start another delete. It is re-enabled at the end or in the
                ' Catch.
                ExcluirButton.Enabled = False
                If MessageBox.Show("Confirma Exclusão " & RegistrosComboBox.Text & "?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                    ' The renumbering statements must be built before CommandText is replaced
                    ' below, because AlteraRegistro itself loads a query into _oComando, sets its
                    ' parameters and reads from it.
                    sUpdate = AlteraRegistro(True)
                    ' Relies on implicit String-to-Integer conversion, so "REGISTRO 3" gives 3.
                    ' Text that is not numeric after the replace throws, and the Catch reports it.
                    iQtaArquivoLayout = RegistrosComboBox.Text.Replace("REGISTRO ", "")
                    ' Zero or a negative number is not a deletable register.
                    If iQtaArquivoLayout > 0 Then
                        _oComando.CommandText = CommandFabricante.DeletaRegistro(_drFtp("IDE_ARQUIVO_FTP"), iQtaArquivoLayout, VerificaFlag(False))
                        ' The update statements go after the delete in the same command text, so
                        ' the delete and the renumbering are sent in one execution.
                        _oComando.CommandText += vbCrLf + sUpdate
                        If _sqlAccess.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                            ' Reloads the register list only when the batch succeeded, so the
                            ' combo reflects the new numbering.
                            CarregaRegistro()
                        Else
                            MessageBox.Show("Registro Não Deletado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        MessageBox.Show("Registro Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                End If
                ExcluirButton.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ExcluirButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ExcluirButton.Enabled = True
        End Try
    End Sub

    ' ********************************************************************************
    '   Subrotina que trata se alterar o RadioButton do WebService ou do FTP
    Private Sub FtpRadioButton_CheckedChanged(sender As System.Object, e As System.EventArgs) _
    Handles FtpRadioButton.CheckedChanged, WSRadioButton.CheckedChanged
        Try
            ' The same handler serves both radio buttons, so the label follows whichever one is
            ' now checked.
            If FtpRadioButton.Checked Then
                FtpLabel.Text = "FTP"
            Else
                FtpLabel.Text = "URL"
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' ********************************************************************************
    '   Subrotina que trata o Click do Botão Excluir - F8Button
    Private Sub F8Button_Click(sender As System.Object, e As System.EventArgs) Handles F8Button.Click
        Try
            If F8Button.Enabled Then
                F8Button.Select()
                F8Button.Enabled = False
                ' The confirmation is offered only when the register table has rows.
                If _dtReg.Rows.Count > 0 Then
                    MessageBox.Show("Confirma Eliminação de  Todos os Registros ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                End If
                F8Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F8Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' ********************************************************************************
    '   Subrotina que trata o Click do Botão SAIR - F9Button
    Private Sub F9Button_Click(sender As System.Object, e As System.EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled Then
                F9Button.Focus()
                F9Button.Select()
                ' Disabled around Sair so that repeated clicks do not call it again while it runs.
                F9Button.Enabled = False
                Sair()
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' ********************************************************************************
    '   Subrotina que trata o Click do Botão GRAVAR - F12Button
    Private Sub F12Button_Click(sender As System.Object, e As System.EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled Then
                F12Button.Select()
                F12Button.Enabled = False
                ' Email and FTP data are saved before the identifier check, so they are written
                ' even when the register step is refused.
                GravaEmail()
                GravaFtp()
                If VerificaIdentificador() Then
                    ' Register processing runs only after a valid identifier is confirmed.
                    VerificaRegistro(True)
                Else
                    MessageBox.Show("Informe Identificador e Confirme Novamente !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Moves focus to the field grid, where the identifier is expected to be filled
                    ' in.
                    CampoDataGridView.Select()
                End If
                F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' ********************************************************************************
    '   Subrotina que trata se alterar o CheckBox do PassiveCheckBox
    Private Sub PassiveCheckBox_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles PassiveCheckBox.CheckedChanged
        Try
            If PassiveCheckBox.Checked Then
                ' Red marks the option as switched on, and black restores the normal look.
                PassiveCheckBox.ForeColor = Color.Red
            Else
                PassiveCheckBox.ForeColor = Color.Black
            End If
        Catch ex As Exception

        End Try
    End Sub

    ' ********************************************************************************
    '   Subrotina que trata o Click do RadioButton do Mouse na Seleção do Registro
    Private Sub Registro_Click(sender As System.Object, e As System.EventArgs) Handles RodapeRadioButton.MouseClick, CorpoRadioButton.MouseClick, CabecalhoRadioButton.MouseClick
        Try
            ' Any of the three register-type radio buttons (header, body, footer) re-enables the
            ' register fields on a mouse click.
            CamposRegistro(True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Registro_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' ********************************************************************************
    '   Subrotina que trata o Click do RadioButton do Mouse na Seleção do Tipo
    Private Sub Tipo_Click(sender As System.Object, e As System.EventArgs) _
    Handles PromocaoRadioButton.MouseClick, EntradaRadioButton.MouseClick, SaidaRadioButton.MouseClick, PrecoRadioButton.MouseClick
        Try
            ' Late-bound access to Checked on the sender. CamposFTP runs only when the clicked
            ' button ended up checked.
            If sender.Checked Then CamposFTP(True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Tipo_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "Funções do Formulário"

    ' *********************************************************************************
    '   Função que monta o comando para a alteração do Número de Registro
    Private Function AlteraRegistro(ByVal bRegistro As Boolean) As String
        ' Builds the renumbering commands as text and executes nothing itself. The caller appends
        ' them to its own command.
        Dim sRetorno As String
        Dim iQtaArquivoLayout As Integer
        Dim dtRetorno As New DataTable
        Dim drRetorno As DataRow

        iQtaArquivoLayout = -1
        Try
            sRetorno = String.Empty
            ' Uses the same "REGISTRO n" parsing as the delete handler. A non-numeric value throws
            ' and falls to the Catch, which returns an empty string.
            iQtaArquivoLayout = RegistrosComboBox.Text.Replace("REGISTRO ", "")
            ' CommandText is set before the early return below, so even an empty result leaves
            ' _oComando holding this select.
            _oComando.CommandText = CommandFabricante.SelectRegistroUnico(bRegistro)
            ' With bRegistro set, register number 0 or below yields no commands at all. Without
            ' bRegistro the number is never used.
            If (bRegistro) AndAlso (iQtaArquivoLayout <= 0) Then
                Return String.Empty
            End If
            With _oComando.Parameters
                ' Clears any parameters left on the shared command before adding the ones this
                ' query needs.
                .Clear()
                .AddWithValue("@CODARQUIVOFTP", _drFtp("IDE_ARQUIVO_FTP"))
                ' Both flag parameters receive the same VerificaFlag(False) value.
                .AddWithValue("@FLAGARQUIVOLAYOUT", VerificaFlag(False))
                .AddWithValue("@CODFABRICANTE", ManufacturerCode)
                .AddWithValue("@FLAGARQUIVOFTP", VerificaFlag(False))
                If bRegistro Then
                    ' The register-number filter is bound only when bRegistro is set, matching the
                    ' query chosen for that flag.
                    .AddWithValue("@QTAREGISTRO", iQtaArquivoLayout)
                End If
            End With
            If _sqlAccess.GenericReadSql(dtRetorno, _oComando, "REGISTRO", Nothing, True) Then
                If dtRetorno.Rows.Count > 0 Then
                    ' Emits one statement per returned row, each ending in a line break. For
                    ' example, rows with QTA_REGISTRO 4 and 5 give two lines, built from the FTP
                    ' file id and 4, then 5.
                    For iReg As Integer = 0 To dtRetorno.Rows.Count - 1
                        drRetorno = dtRetorno.Rows(iReg)
                        sRetorno += CommandFabricante.AlteraRegistro(_drFtp("IDE_ARQUIVO_FTP"),
                                                                     drRetorno("QTA_REGISTRO")) + vbCrLf
                    Next
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' On any failure the caller gets an empty string, so nothing extra is appended to its
            ' command.
            sRetorno = String.Empty
        End Try
        Return sRetorno
    End Function

    ' ********************************************************************************
    '   Subrotina que trata a Habilitação dos Campos FTP
    Private Sub CamposFTP(ByVal bHab As Boolean)
        Try
            ' The connection fields, register selector and passive option all follow bHab
            ' together.
            FtpTextBox.Enabled = bHab
            FtpSenhaTextBox.Enabled = bHab
            UsuarioTextBox.Enabled = bHab
            CaminhoTextBox.Enabled = bHab
            RegistrosComboBox.Enabled = bHab
            RegistroPanel.Enabled = bHab
            PassiveCheckBox.Enabled = bHab
            ' Inbound and outbound types use the timer field and lock the file-name field. Price
            ' and promotion types do the reverse.
            If (EntradaRadioButton.Checked) OrElse (SaidaRadioButton.Checked) Then
                TimerTextBox.Enabled = bHab
                ArquivoTextBox.Enabled = False
            Else
                TimerTextBox.Enabled = False
                ArquivoTextBox.Enabled = bHab
            End If
            If bHab Then
                ' On enabling, the register fields are first switched off. Then the FTP data and
                ' the register list are reloaded in that order.
                CamposRegistro(Not bHab)
                CarregaFtp()
                CarregaRegistro()
            End If
            ' Focus goes to the FTP field whether the controls were enabled or disabled.
            FtpTextBox.Select()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CamposFTP", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' ********************************************************************************
    '   Subrotina que trata a Habilitação dos Campos Informação
    Private Sub CamposInformacao(ByVal bHab As Boolean)
        Try
            ' All description, position, size, date/time, alignment, decimal and separator inputs
            ' are enabled or disabled as one group.
            DescricaoTextBox.Enabled = bHab
            InicioTextBox.Enabled = bHab
            FinalTextBox.Enabled = bHab
            CompletarTextBox.Enabled = bHab
            TamanhoTextBox.Enabled = bHab
            DataComboBox.Enabled = bHab
            HoraComboBox.Enabled = bHab
            AlinhamentoPanel.Enabled = bHab
            CasasTextBox.Enabled = bHab
            SeparadorPanel.Enabled = bHab
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CamposInformacao", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

End Class
