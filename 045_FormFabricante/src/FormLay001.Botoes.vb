' Event handlers and helpers for a form that manages the FTP/URL settings and numbered layout
' records of a manufacturer. The records are listed in RegistrosComboBox as "REGISTRO n", with an
' "ADICIONAR" entry for adding one. Deleting a record builds one SQL batch on the shared
' _oComando: the delete for the chosen number, then a rewrite line for each row that
' AlteraRegistro reads back. After a successful run the list is reloaded through CarregaRegistro.
' CamposFTP and CamposInformacao switch groups of input controls on or off, and enabling the FTP
' group also reloads its data.
Imports Auxiliares.Auxiliares
Imports Conexao.Codigo
Imports FormFabricante.CommandFabricante
Imports System.Data.SqlClient
Imports Conexao.ADOSeven


Partial Public Class FormLay001
    Inherits System.Windows.Forms.Form

#Region "Variaveis"

#End Region

#Region "Metodos"

    Private Sub ExcluirButton_Click(sender As Object, e As EventArgs) Handles ExcluirButton.Click
        Dim nCont As Integer = -1
        Dim sComando As String = String.Empty
        Try

            ' "ADICIONAR" and empty text are excluded here because the CInt parse below would
            ' throw on them.
            If ExcluirButton.Enabled AndAlso RegistrosComboBox.Text <> String.Empty AndAlso RegistrosComboBox.Text <> "ADICIONAR" Then
                ' Disabling the button while it works stops a second click from running the delete
                ' twice. It is enabled again after the work and in the Catch.
                ExcluirButton.Select() : ExcluirButton.Enabled = False
                If MessageBox.Show("Confirma Exclusão " + RegistrosComboBox.Text + "?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    ' AlteraRegistro runs first because it also uses _oComando for its select. The
                    ' CommandText assigned next replaces that select, and its script is appended
                    ' after the delete.
                    sComando = AlteraRegistro(True)
                    ' For example, "REGISTRO 3" becomes "3" and then nCont = 3.
                    nCont = CInt(RegistrosComboBox.Text.Replace("REGISTRO ", ""))
                    If nCont > 0 Then
                        _oComando.CommandText = CommandFabricante.DeletaRegistro(CStr(_drFtp.Item("IDE_ARQUIVO_FTP")), nCont, VerificaFlag(False))
                        ' The delete and the rewrite lines travel as one CrLf-separated batch in a
                        ' single execution.
                        _oComando.CommandText += ControlChars.CrLf + sComando
                        ' Only a successful execution reloads the record list. On failure the list
                        ' is left as it was and the user is told.
                        If _sql.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                            CarregaRegistro()
                        Else
                            MessageBox.Show("Registro Não Deletado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        MessageBox.Show("Registro Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                End If
                ExcluirButton.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ExcluirButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ExcluirButton.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Both radio buttons raise this handler when the choice switches, so the label is set from
    ''' FtpRadioButton alone: "FTP" when checked, "URL" otherwise.
    ''' </summary>
    Private Sub FtpRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles FtpRadioButton.CheckedChanged, WSRadioButton.CheckedChanged

        Try
            If FtpRadioButton.Checked Then
                FtpLabel.Text = "FTP"
            Else
                FtpLabel.Text = "URL"
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

#Region "Botoes"

    Private Sub F8Button_Click(sender As Object, e As EventArgs) Handles F8Button.Click
        Try
            If F8Button.Enabled Then
                F8Button.Select() : F8Button.Enabled = False
                If _dtReg.Rows.Count > 0 Then MessageBox.Show("Confirma Eliminação de  Todos os Registros ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                F8Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F8Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click

        Try
            If F9Button.Enabled Then
                ' The button is disabled before Sair runs and enabled again only if Sair returns
                ' without throwing.
                F9Button.Focus() : F9Button.Select() : F9Button.Enabled = False
                Sair()
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click

        Try
            If F12Button.Enabled Then
                F12Button.Select() : F12Button.Enabled = False
                ' E-mail and FTP data are saved before the identifier check, so both are stored
                ' even when the check fails and the record is not verified.
                GravaEmail()
                GravaFtp()
                If VerificaIdentificador() Then
                    VerificaRegistro(True)
                Else
                    MessageBox.Show("Informe Identificador e Confirme Novamente !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    CampoDataGridView.Select()
                End If
                F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

#End Region
    ''' <summary>
    ''' A checked passive-mode box is shown in red, an unchecked one in black.
    ''' </summary>
    Private Sub PassiveCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles PassiveCheckBox.CheckedChanged

        Try
            If PassiveCheckBox.Checked Then
                PassiveCheckBox.ForeColor = Color.Red
            Else
                PassiveCheckBox.ForeColor = Color.Black
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Bound to MouseClick rather than CheckedChanged, so it reacts only to mouse clicks on header,
    ''' body or footer. It always enables the record fields.
    ''' </summary>
    Private Sub Registro_Click(sender As Object, e As EventArgs) Handles RodapeRadioButton.MouseClick, CorpoRadioButton.MouseClick, CabecalhoRadioButton.MouseClick
        Try
                CamposRegistro(True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Registro_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub


    Private Sub Tipo_Click(sender As Object, e As EventArgs) Handles EntradaRadioButton.MouseClick, SaidaRadioButton.MouseClick, PrecoRadioButton.MouseClick, PromocaoRadioButton.MouseClick

        Try
            ' The late-bound read of sender.Checked enables and reloads the FTP fields only when
            ' the clicked type button ends up checked.
            If sender.Checked Then CamposFTP(True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Tipo_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Returns a CrLf-separated script with one CommandFabricante.AlteraRegistro line for each row
    ''' of the select. It returns an empty string when there are no rows, when the number is not
    ''' positive, or when any error occurs.
    ''' </summary>
    Private Function AlteraRegistro(bRegistro As Boolean) As String
        Dim nCont As Integer = -1
        Dim dtSelect As New DataTable
        Dim oParam As Conexao.GenericParameter

        Try
            AlteraRegistro = String.Empty
            ' The parse runs before bRegistro is tested. Text such as "ADICIONAR" therefore
            ' throws, and the Catch returns an empty string even when bRegistro is False.
            nCont = CInt(RegistrosComboBox.Text.Replace("REGISTRO ", ""))
            _oComando.CommandText = SelectRegistroUnico(bRegistro)
            If bRegistro AndAlso nCont <= 0 Then
                AlteraRegistro = String.Empty
                Exit Function
            Else
                ' Parameters are cleared before being added, so values from an earlier use of the
                ' shared command are not carried over.
                oParam = _oComando.Parameters : oParam.Clear()
                oParam.AddWithValue("@CODARQUIVOFTP", _drFtp.Item("IDE_ARQUIVO_FTP"))
                oParam.AddWithValue("@FLAGARQUIVOLAYOUT", VerificaFlag(False))
                oParam.AddWithValue("@CODFABRICANTE", ManufacturerCode)
                ' Both flag parameters receive the same VerificaFlag(False) value.
                oParam.AddWithValue("@FLAGARQUIVOFTP", VerificaFlag(False))
                ' The record number filters the select only when bRegistro is True.
                If bRegistro Then oParam.AddWithValue("@QTAREGISTRO", nCont)

                If _sql.GenericReadSql(dtSelect, _oComando, "REGISTRO", Nothing, True) AndAlso dtSelect.Rows.Count > 0 Then
                    For Each dr As DataRow In dtSelect.Rows
                        AlteraRegistro += CommandFabricante.AlteraRegistro(CStr(_drFtp.Item("IDE_ARQUIVO_FTP")), CInt(dr.Item("QTA_REGISTRO"))) + ControlChars.CrLf
                    Next
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            AlteraRegistro = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' The timer interval applies only to the entry and exit types. The file name is enabled for
    ''' any other type, or when no type is checked.
    ''' </summary>
    Private Sub CamposFTP(bHab As Boolean)
        Try

            FtpTextBox.Enabled = bHab
            FtpSenhaTextBox.Enabled = bHab
            UsuarioTextBox.Enabled = bHab
            CaminhoTextBox.Enabled = bHab
            RegistrosComboBox.Enabled = bHab
            RegistroPanel.Enabled = bHab
            PassiveCheckBox.Enabled = bHab
            If EntradaRadioButton.Checked OrElse SaidaRadioButton.Checked Then
                TimerTextBox.Enabled = bHab
                ArquivoTextBox.Enabled = False
            Else
                TimerTextBox.Enabled = False
                ArquivoTextBox.Enabled = bHab
            End If
            ' Only enabling the group resets the record fields and reloads FTP and record data.
            ' Disabling just locks the controls.
            If bHab Then
                CamposRegistro(Not bHab)
                CarregaFtp()
                CarregaRegistro()

            End If

            ' Focus moves to the FTP box in both cases, but a disabled control cannot take it.
            FtpTextBox.Select()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CamposFTP", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Switches only the detail input controls of a field and loads no data.
    ''' </summary>
    Private Sub CamposInformacao(bHab As Boolean)
        Try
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
