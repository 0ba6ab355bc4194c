' Routes the field editor's events: selecting a grid row calls VerDados, and each edit field's
' Validated event is sent by the sender's name to its own Verifica routine or to FinalizaRegistro.
' The _bVerifica flag gates this routing. GotFocus clears it and a finished Validated pass sets it
' again, so one visit to a field yields one check. Changing RegistrosComboBox can first hand
' pending rows to VerificaRegistro(True), then always resets the table, grid and label, while
' leaving that combo calls VerificaRegistro(False). Each handler shows any exception in a message
' box rather than letting it propagate.
Partial Public Class FormLay001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Two members share the value 12, so converting 12 back to this enum gives only one of those
    ''' names.
    ''' </summary>
    Enum Identificador
        EntSaiCabecalho = 12
        EntSaiCorpo = 7
        EntSaiRodape = 12
        PromoCabecalho = 8
        PromoCorpo = 5
    End Enum

    Private Sub CampoDataGridView_SelectionChanged(sender As Object, e As EventArgs) Handles CampoDataGridView.SelectionChanged
        Try
            VerDados()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CampoDataGridView_SelectionChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' CasasTextBox and SeparadorPanel are not listed here, so their Validated branches run only
    ''' while the flag is still False from another field.
    ''' </summary>
    Private Sub Campos_Verificacao(sender As Object, e As EventArgs) Handles InicioTextBox.GotFocus, FinalTextBox.GotFocus, DescricaoTextBox.GotFocus,
                                                                           TamanhoTextBox.GotFocus,
                                                                           DataComboBox.GotFocus, HoraComboBox.GotFocus
        Try
            _bVerifica = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Campos_Verificacao", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Campos_Validated(sender As Object, e As EventArgs) Handles CasasTextBox.Validated, SeparadorPanel.Validated,
                                                                           DescricaoTextBox.Validated, InicioTextBox.Validated, FinalTextBox.Validated,
                                                                           TamanhoTextBox.Validated,
                                                                           DataComboBox.Validated, HoraComboBox.Validated
        Try
            If Not _bVerifica Then
                ' Late-bound Name lookup on sender; the Case strings must match the control names
                ' exactly, or the event passes without any check.
                Select Case sender.name
                    Case "CasasTextBox"
                        If SeparadorPanel.Enabled AndAlso Not _bFinaliza Then
                            FinalizaRegistro()
                        End If
                    Case "DescricaoTextBox"
                        ' ToUpper makes the test case-insensitive, so both "y" and "Y" keep the
                        ' positions already typed.
                        If _sModifica.ToUpper <> "Y" Then
                            ' Positions follow the text already in RegistroLabel: with a
                            ' 10-character label and description "ABC", size is 3, start 11 and
                            ' end 13.
                            TamanhoTextBox.Text = CStr(DescricaoTextBox.Text.Length)
                            InicioTextBox.Text = CStr(RegistroLabel.Text.Length + 1)
                            FinalTextBox.Text = CStr(RegistroLabel.Text.Length + Convert.ToInt32(TamanhoTextBox.Text))
                        End If
                        InicioTextBox.Select()
                    Case "InicioTextBox"
                        VerificaInicio()
                    Case "FinalTextBox"
                        VerificaFinal()
                    Case "TamanhoTextBox"
                        VerificaTamanho(False)
                    Case "DataComboBox"
                        VerificaData()
                    Case "HoraComboBox"
                        VerificaHora()
                    Case "SeparadorPanel"
                        If Not _bFinaliza Then
                            FinalizaRegistro()
                        End If
                End Select
                ' Cleared after any branch, so the _auxFlag test in RegistrosComboBox_Validated no
                ' longer blocks VerificaRegistro.
                _auxFlag = False
                _bVerifica = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Campos_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub CompletarTextBox_Validated(sender As Object, e As EventArgs) Handles CompletarTextBox.Validated
        Try
            VerificaComplemento()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CompletarTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub RegistrosComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RegistrosComboBox.SelectedIndexChanged
        Try
            If _dtReg.Rows.Count > 0 Then
                'se tiver dados, pergunta antes de gravar
                If MessageBox.Show("Confirma Operação  ? ", "Atenção",
                                  MessageBoxButtons.YesNo,
                                  MessageBoxIcon.Information,
                                  MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                    ' Only a Yes answer reaches VerificaRegistro; on No the rows are dropped by
                    ' the reset below.
                    VerificaRegistro(True)
                End If

            End If
            _dtReg = New DataTable
            CampoDataGridView.Rows.Clear()
            RegistroLabel.Text = String.Empty
            ' Pending window messages are processed before the emptied grid is refreshed.
            Application.DoEvents()
            CampoDataGridView.Refresh()


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro RegistrosComboBox_SelectedIndexChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Sub RegistrosComboBox_Validated(sender As Object, e As EventArgs) Handles RegistrosComboBox.Validated
        Try
            ' Skipped when focus has moved to F9Button, when _auxFlag is set, and for empty text
            ' or the ADICIONAR entry, so only other entries are checked.
            If Not F9Button.Focused AndAlso Not _auxFlag AndAlso
                RegistrosComboBox.Text <> String.Empty AndAlso
                RegistrosComboBox.Text <> "ADICIONAR" AndAlso
                Not F9Button.Focused Then
                VerificaRegistro(False)

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro RegistrosComboBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


End Class
