' Handles the fiscal form's function-key buttons: F4 prepares the screen to add fiscal data for
' the selected classification, F6 opens a FormEsp001 dialog filled from the current screen for a
' principal operation, and F9 calls Sair. The handlers share form state such as _drClassificacao,
' _drOperacao, _bSelOper, _sTela and _sTabela. Each handler disables its button on entry to block
' re-entry and re-enables it on failure or when finished.
Imports System.Data.SqlClient
Imports Auxiliares.Publicas
Imports System.Runtime.InteropServices.Marshal
Imports Conexao.SGBD
Imports TorneRia.ControlesPadrao
Imports system.Net.NetworkInformation
Imports Auxiliares
Imports Almevik.ProPublicas
Imports FormTab001.FormEsp001

Partial Public Class FormFiscal001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so Handles clauses can bind their events, as the F6Button.Click handler
    ''' below does.
    ''' </summary>
    Private WithEvents PrincipalcheckBox As CheckBox
    Private WithEvents Estadopanel As Panel
    Private WithEvents IOpanel As Panel
    Private WithEvents Cgcpfpanel As Panel
    Private WithEvents Label8 As Label
    Private WithEvents Label9 As Label
    Private WithEvents F6Button As Button
    Private WithEvents SituacaoTextBox As TextBox
    Private WithEvents Label10 As Label
    Private WithEvents DesoneradoComboBox As ComboBox
    Private WithEvents DesoneradoTextBox As TextBox
    Private WithEvents Label11 As Label

    Private Sub F4button_Click(sender As Object, e As EventArgs) Handles F4button.Click
        Try
            If F4button.Enabled = True Then
                ' F4 and F6 are both disabled while F4 runs, so a second click on either cannot
                ' start a concurrent action.
                F4button.Enabled = False
                F6Button.Enabled = False
                ' _bSelOper stays True only for the duration of this handler; the Finally block
                ' clears it on every path.
                _bSelOper = True
                If _drClassificacao Is Nothing Then
                    MessageBox.Show(Me, "Para Adicionar Dados Fiscais é Necessário Selecionar Classificação !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Both buttons are re-enabled before Exit Sub, because the Catch block only
                    ' restores them when an exception occurs.
                    F4button.Enabled = True
                    F6Button.Enabled = True
                    Exit Sub
                End If
                ' The screen is cleared only when _bAdiciona is False.
                If _bAdiciona = False Then
                    If TipoComboBox.Enabled = True Then
                        TipoComboBox.Select()
                    End If
                    LimpaTela(False, True)
                End If
                Habilita(True, False)
                Auxiliar.TabWindows()
                If _drClassificacao IsNot Nothing Then
                    If TipoComboBox.Enabled Then
                        TipoComboBox.Select()
                        TipoComboBox.SelectAll()
                    End If
                Else
                    ClassificacaotextBox.Select()
                    ClassificacaotextBox.SelectAll()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F4Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F4button.Enabled = True
            F6Button.Enabled = True
        Finally
            ' Finally also runs after the Exit Sub above, so the flag is reset even when no
            ' classification was selected.
            If _bSelOper = True Then
                _bSelOper = False
            End If
        End Try
    End Sub

    Private Sub F6Button_Click(sender As Object, e As EventArgs) Handles F6Button.Click
        ' Created outside the Try so the Finally block can dispose it on every path, including
        ' after an exception.
        Dim objICMS As New FormEsp001
        Try
            If F6Button.Enabled = True Then
                F6Button.Enabled = False
                ' An operation row, an enabled type combo and non-empty type text are all
                ' required; otherwise only a message is shown.
                If _drOperacao IsNot Nothing AndAlso TipoComboBox.Enabled = True AndAlso TipoComboBox.Text <> String.Empty Then
                    lertela(_sTela)
                    ' After lertela is called with _sTela, a difference from _sTabela runs the F12
                    ' button's handler first.
                    If _sTela <> _sTabela Then
                        F12button_Click(sender, New EventArgs)
                        ' The F12 handler may have re-enabled F6, so it is disabled again until
                        ' this handler reaches its end.
                        If F6Button.Enabled = True Then
                            F6Button.Enabled = False
                        End If
                    End If
                    If PrincipalcheckBox.Checked = True Then
                        With objICMS._strOperacao
                            .sCodClasfis = _drClassificacao("COD_CLASSIFICACAO")
                            ' Convert.ToDecimal throws on non-numeric text, and the Catch block
                            ' then shows the message and re-enables F6.
                            .dTrib = Convert.ToDecimal(TributacaotextBox.Text)
                            .sCodLoja = sCodLoja
                            .sCodProd = _sCodProd
                            .sDscProd = _sDscProd
                            .sDscSit = SituacaocomboBox.Text
                            .sDscTrib = TributacaocomboBox.Text
                            ' Each radio pair becomes a one-letter flag: CPF checked gives "N",
                            ' otherwise "S"; Dentro gives "D", otherwise "F"; Saida gives "S",
                            ' otherwise "N".
                            If CpfradioButton.Checked = True Then
                                .sFlgCgcpf = "N"
                            Else
                                .sFlgCgcpf = "S"
                            End If
                            If DentroradioButton.Checked = True Then
                                .sFlgEstado = "D"
                            Else
                                .sFlgEstado = "F"
                            End If
                            If SaidaradioButton.Checked = True Then
                                .sFlgOperacao = "S"
                            Else
                                .sFlgOperacao = "N"
                            End If
                            .sFlgTipoOperacao = GetCodTab(TipoComboBox.Text, "TIPO_OPERACAO", DBNull.Value, Nothing)
                            ' The situation code comes from objSTR.RetString applied to the combo
                            ' text with separator "-" and argument 1, then trimmed.
                            .sCodSit = objSTR.RetString(SituacaocomboBox.Text, "-", 1).Trim
                            .sCodTrib = GetCodTab(TributacaocomboBox.Text, "TRIBUTACAO", DBNull.Value, Nothing)
                        End With
                        ' ShowDialog is modal, so F6 is re-enabled below only after the dialog
                        ' closes.
                        objICMS.ShowDialog(Me)
                    Else
                        MessageBox.Show(Me, "Cadastro de Especial Somente Para Operação Principal!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Else
                    MessageBox.Show(Me, "Tipo de Operação Inválido!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                ' Reached after the dialog or after either warning message, so F6 is always usable
                ' again on a normal exit.
                F6Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F6Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F6Button.Enabled = True
        Finally
            objICMS.Dispose()
        End Try
    End Sub

    Private Sub F9button_Click(sender As Object, e As EventArgs) Handles F9button.Click
        Try
            ' Any exception from Sair is caught here and shown in a message box instead of
            ' propagating.
            Sair()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
