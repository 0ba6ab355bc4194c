' Event handlers for the field editor of the layout form. Each field control clears _bVerifica
' when it gains focus. Its Validated event then runs that field's own check once, after which
' _bVerifica is set back to True and _accepted to False. Selecting a grid row shows the row's data
' through VerDados. Changing the record type can first confirm and save the pending rows through
' VerificaRegistro(True), then discards them. Leaving the record-type combo runs
' VerificaRegistro(False) unless F9 has focus, the entry is already accepted, the text is empty,
' or the text is "ADICIONAR".
Imports System.Data.SqlClient
Imports Auxiliares.Auxiliar
Imports Auxiliares.CtrAux
Imports System.Drawing.Printing
Imports Almevik.Apoio

Partial Public Class FormLay00
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The members are plain integers, and EntSaiCabecalho and EntSaiRodape both hold 12, so the
    ''' number alone does not tell those two apart.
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

    Private Sub Campos_Verificacao(sender As Object, e As EventArgs) Handles InicioTextBox.GotFocus, FinalTextBox.GotFocus, DescricaoTextBox.GotFocus, TamanhoTextBox.GotFocus, DataComboBox.GotFocus, HoraComboBox.GotFocus
        Try
            ' Clearing the flag arms Campos_Validated for this control. CasasTextBox and
            ' SeparadorPanel are not in this list, so their checks run only if the flag is still
            ' False from an earlier field.
            _bVerifica = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Campos_Verificacao", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Campos_Validated(sender As Object, e As EventArgs) Handles InicioTextBox.Validated, FinalTextBox.Validated, SeparadorPanel.Validated, CasasTextBox.Validated, DescricaoTextBox.Validated, TamanhoTextBox.Validated, DataComboBox.Validated, HoraComboBox.Validated
        Try
            ' The Validated event fires every time a control loses focus. The flag limits the
            ' check to the first time focus leaves after the control was entered.
            If Not _bVerifica Then
                Select Case sender.name
                    Case "CasasTextBox"
                        If SeparadorPanel.Enabled Then
                            ' _bFinaliza keeps FinalizaRegistro from running twice when both Casas
                            ' and the separator panel lose focus.
                            If Not _bFinaliza Then
                                FinalizaRegistro()
                            End If
                        End If
                    Case "DescricaoTextBox"
                        ' When _sModifica is not "Y" (in any case), size and position come from
                        ' the description. For example, "Nome" with a RegistroLabel text of 10
                        ' characters gives Tamanho 4, Inicio 11 and Final 14, placing the field
                        ' right after the text built so far.
                        If _sModifica.ToUpper <> "Y" Then
                            TamanhoTextBox.Text = DescricaoTextBox.Text.Length
                            InicioTextBox.Text = RegistroLabel.Text.Length + 1
                            FinalTextBox.Text = RegistroLabel.Text.Length + Convert.ToInt32(TamanhoTextBox.Text)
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
                ' Resetting _accepted makes the next RegistrosComboBox_Validated run its record
                ' check again.
                _accepted = False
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
                If MessageBox.Show("Confirma Operação  ? " _
                               , "Atenção" _
                               , MessageBoxButtons.YesNo _
                               , MessageBoxIcon.Information _
                               , MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                    VerificaRegistro(True)
                End If
            End If
            ' The table is replaced even when the user answers No, so rows that were not saved are
            ' dropped on every change of record type.
            _dtReg = New DataTable
            CampoDataGridView.Rows.Clear()
            RegistroLabel.Text = String.Empty
            ' Pending window messages are handled first, so the cleared grid and label repaint
            ' before the handler returns.
            Application.DoEvents()
            CampoDataGridView.Refresh()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro RegistrosComboBox_SelectedIndexChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub RegistrosComboBox_Validated(sender As Object, e As EventArgs) Handles RegistrosComboBox.Validated
        Try
            If Not F9Button.Focused Then
                If Not _accepted Then
                    If RegistrosComboBox.Text <> String.Empty Then
                        If RegistrosComboBox.Text <> "ADICIONAR" Then
                            If Not F9Button.Focused Then
                                VerificaRegistro(False)
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro RegistrosComboBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
