' Handles the toolbar buttons of a table-maintenance form: searching for a record, starting an
' insert, confirming an insert or update, deleting, cancelling, opening a linked dialog and
' leaving. Most handlers disable their own button on entry and re-enable it on failure or
' exception, so a second click cannot start the same action while one is running. The row chosen
' in the search dialog is kept in _drPesquisa, which the F7 handler reads. The combo box's
' selected value picks the table, and the enabled state of CodigoTextBox tells Confirmar whether
' to update or insert.
Imports Conexao
Imports Conexao.ADOSeven
Imports System.Data
Imports System.Data.SqlClient

Imports TorneRia
Imports BotoesGrid
Imports AlmeVik.StringConexao

Imports Auxiliares
Imports Auxiliares.RotGeraisNTD
Imports System.Windows.Forms.MaskedTextBox
Partial Public Class FormTab001
    Inherits System.Windows.Forms.Form


    Private Sub CancelarButton_Click(sender As Object, e As EventArgs) Handles CancelarButton.Click

        Try

            ' The Enabled check plus immediate disabling guards against re-entry; every exit path
            ' below, including the Catch, turns the button back on.
            If CancelarButton.Enabled Then

                CancelarButton.Enabled = False

            ' Selecao runs first, then GenericExecSqlNonQuery executes the shared _oComando, and
            ' only a True result leads to PreencheTela.
            Selecao()

                If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                    PreencheTela()
                Else
                    CancelarButton.Enabled = True
                    Exit Sub
                End If

                CancelarButton.Enabled = True
            End If

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro CancelarButton", MessageBoxButtons.OK, MessageBoxIcon.Error)
            CancelarButton.Enabled = True
        End Try


    End Sub

    Private Sub ConfirmarButton_Click(sender As Object, e As EventArgs) Handles ConfirmarButton.Click
        Try

            ' Focusing the button makes the control being edited lose focus, so its Leave and
            ' validation events run before the values are checked.
            ConfirmarButton.Focus()

        ' Button2 makes No the default, so pressing Enter does not confirm by accident.
        If MessageBox.Show(Me, "Confirma Alterações ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
            If VerCampos() Then

                ' A disabled CodigoTextBox marks an existing record, which is updated; an enabled
                ' one marks a new record, which is inserted.
                If CodigoTextBox.Enabled = False Then

                    If Atualiza() Then
                        MessageBox.Show(Me, "Cadastro " & TabelaComboBox.Text.Trim() & " Atualizado com Sucesso !", "Informação", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Else
                        MessageBox.Show(Me, "Cadastro " & TabelaComboBox.Text.Trim() & " Não foi Atualizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                Else

                    ' An insert needs a code; with an empty code the handler stops before
                    ' Cadastra, so nothing is sent.
                    If CodigoTextBox.Text = "" Then
                        MessageBox.Show(Me, "Informe o Código!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        CodigoTextBox.Focus() : CodigoTextBox.Select()
                        Exit Sub
                    End If


                    ' F4Button, disabled when the insert began, is enabled again only after a
                    ' successful Cadastra; on failure it stays disabled so the user can correct
                    ' the fields and confirm again.
                    If Cadastra() Then
                        F4Button.Enabled = True
                            HabCampo()
                            MessageBox.Show(Me, "Cadastro " & TabelaComboBox.Text.Trim() & " Inserido Com Sucesso !", "Informação", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        Else
                            MessageBox.Show(Me, "Cadastro " & TabelaComboBox.Text.Trim() & " Não Foi Inserido !", "Alerta", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        End If
                End If

            End If

        End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ConfirmarButton", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F7Button_Click(sender As Object, e As EventArgs) Handles F7Button.Click
        ' Created outside Try so the Finally block disposes it on every path, including when the
        ' table is not CFOP and the dialog is never shown.
        Dim frmFiscal As New FormContabeis()

        Try
            If F7Button.Enabled = True Then
                F7Button.Enabled = False

                ' Only the CFOP table has a linked dialog; for any other selection the button just
                ' toggles back on.
                Select Case TabelaComboBox.SelectedValue
                    Case Tb_Auxiliares.Código_Fiscal_de_Operação_CFOP

                        ' Needs _drPesquisa loaded by an earlier search; a missing row or a DBNull
                        ' value makes this throw, which the Catch reports before re-enabling the
                        ' button.
                        frmFiscal._iIdeCfop = CInt(_drPesquisa.Item("IDE_CFOP"))
                        frmFiscal._sCfop = _drPesquisa.Item("COD_CFOP").ToString
                        frmFiscal.ShowDialog(Me)
                End Select

                F7Button.Enabled = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F7Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F7Button.Enabled = True
        Finally
            frmFiscal.Dispose()
        End Try

    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            Sair()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ExcluirButton_Click(sender As Object, e As EventArgs) Handles ExcluirButton.Click
        Try
            ' Button2 makes No the default answer for the deletion prompt.
            If MessageBox.Show(Me, "Confirma Eliminação de Registro ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
                ExcluirButton.Enabled = False

                ' On success the button stays disabled and Inativar is called; on failure or when
                ' the user answers No it is re-enabled.
                If Deletar() Then
                    MessageBox.Show(Me, TabelaComboBox.Text.Trim() & " Excluído Com Sucesso!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Inativar()

                Else
                    ExcluirButton.Enabled = True
                End If
            Else
                ExcluirButton.Enabled = True

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ExcluirButton", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ExcluirButton.Enabled = True


        End Try
    End Sub

    ''' <summary>
    ''' Wired to F4Button. Puts the form in insert mode: search and delete are disabled, confirm and
    ''' exit enabled, and F4 stays disabled until ConfirmarButton inserts the record.
    ''' </summary>
    Private Sub InserirButton_Click(sender As Object, e As EventArgs) Handles F4Button.Click
        Dim m_dtbAuxiliar As New DataTable

        Try
            If F4Button.Enabled Then
                F4Button.Enabled = False
                ProcurarButton.Enabled = False
                ExcluirButton.Enabled = False
                ConfirmarButton.Enabled = True
                SairButton.Enabled = True

                LimpaTela()
                HabCampo()

                ' For Classificacao_Fiscal a code is proposed from the query built by CodClassfis:
                ' the CODIGO of the first returned row fills CodigoTextBox and focus moves to the
                ' description. With no row or a failed read the code stays empty and must be typed
                ' before confirming.
                If TabelaComboBox.SelectedValue = Tb_Auxiliares.Classificacao_Fiscal Then
                    _oComando.CommandText = CodClassfis()
                    If _oAdo.GenericReadSql(m_dtbAuxiliar, _oComando, "Classfis", Nothing, True) Then
                        If m_dtbAuxiliar.Rows.Count > 0 Then
                            CodigoTextBox.Text = m_dtbAuxiliar.Rows(0).Item("CODIGO").ToString
                            DescricaoTextBox.Select()
                        End If
                    End If
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro InserirButton", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    Private Sub ProcurarButton_Click(sender As Object, e As EventArgs) Handles ProcurarButton.Click
        Try

            If ProcurarButton.Enabled Then

                ProcurarButton.Enabled = False

                Dim m_frmPesquisaForm As New PesquisaForm

                ' The selected table value tells the search dialog which table to search.
                m_frmPesquisaForm._iTipo = CInt(TabelaComboBox.SelectedValue)

                m_frmPesquisaForm.ShowDialog()

                ' A row chosen in the dialog becomes _drPesquisa and is shown with PreencheTela,
                ' leaving this button disabled; closing without a choice re-enables it.
                If m_frmPesquisaForm._drPesquisa IsNot Nothing Then
                    _drPesquisa = m_frmPesquisaForm._drPesquisa
                    PreencheTela()

                Else

                    ProcurarButton.Enabled = True

                End If

                m_frmPesquisaForm.Dispose()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProcurarButton", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub


End Class
