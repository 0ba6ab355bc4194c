' Validation handlers for the client registration form's input fields: each one runs after its
' control loses focus, normalises the typed value or rejects it, and sends focus back to the field
' when the value is refused. Several handlers read form-wide state: drpesquisar, the client row
' already loaded; cConvenio; bF4; and the shared oComando and oMsg objects. Rejected fields regain
' focus through BeginInvoke, so the focus move that triggered validation finishes first. The due
' date handler switches oData's culture with CultureChange("A") and always restores it with
' CultureChange("V").
Option Explicit On


Partial Public Class FormCli001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Atualiza Valores Se Tiver Cliente Antigo
    ''' </summary>
    Private Sub FaturaMaskedTextBox_Validated(sender As Object, e As EventArgs) Handles FaturaMaskedTextBox.Validated
        Dim sValor As String = String.Empty
        Try
            ' Runs only for a client already loaded whose typed percentage differs from the stored
            ' PERCT_FATURA, so new clients and unchanged values are left alone.
            If drpesquisar IsNot Nothing AndAlso
                CDec(Val(FaturaMaskedTextBox.Text.Replace(",", "."))) <> CDec(drpesquisar("PERCT_FATURA")) Then
                ' sValor is read right after this call. Any result other than empty or "0,00"
                ' blocks the percentage change.
                frmimprime.AtualizaValores(sValor, drpesquisar)
                If sValor <> String.Empty AndAlso sValor <> "0,00" Then
                    MessageBox.Show("Cliente Possui Dívida, Não Foi Possível Atualizar o Cadastro !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    ' Puts back the stored percentage, padded with spaces to 6 characters by PadL.
                    FaturaMaskedTextBox.Text = Auxiliares.Publicas.objSTR.PadL(drpesquisar("PERCT_FATURA").ToString, 6, " "c)
                    ' Select is posted to the message queue rather than called directly, so it
                    ' runs after the pending focus change and puts the cursor back in this field.
                    BeginInvoke(New MethodInvoker(AddressOf FaturaMaskedTextBox.Select))
                Else
                    ' Empty text gives Val 0, so it lands here too. Any value under 1, such as
                    ' "0,50" (0.5), falls back to "100,00".
                    If CDec(Val(FaturaMaskedTextBox.Text.Replace(",", "."))) < 1 OrElse FaturaMaskedTextBox.Text = String.Empty OrElse FaturaMaskedTextBox.Text = "" Then
                        FaturaMaskedTextBox.Text = "100,00"
                    Else
                        oFuncao.Valor(Nothing, FaturaMaskedTextBox.Text, 5, 2)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FaturaMaskedTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Ajusta Formatação do Telefone
    ''' </summary>
    Private Sub Fonemaskedtextbox_Validated(sender As Object, e As EventArgs) Handles FoneTextBox.Validated
        Dim objSTR As New Auxiliares.SStrings
        ' Trims the phone number, then pads it with spaces to 9 characters through PadL.
        FoneTextBox.Text = objSTR.PadL(Trim(FoneTextBox.Text), 9, " "c)
    End Sub

    ''' <summary>
    ''' Valida Campo De Juros
    ''' </summary>
    Private Sub JurosdiaMaskedTextBox_Validated(sender As Object, e As EventArgs) Handles JurosdiaMaskedTextBox.Validated
        ' An empty interest field becomes "0,00" rather than being left blank.
        If JurosdiaMaskedTextBox.Text = String.Empty Then
            JurosdiaMaskedTextBox.Text = "0,00"
        Else
            oFuncao.Valor(Nothing, JurosdiaMaskedTextBox.Text, 5, 2)
        End If
    End Sub

    ''' <summary>
    '''  Limite Disponível Maxímo
    ''' </summary>
    Private Sub Limitemaskedtextbox_lostfocus(sender As Object, e As EventArgs) Handles LimiteMaskedTextBox.LostFocus
        ' Uses LostFocus rather than Validated. Empty still becomes "0,00", and the value goes to
        ' oFuncao.Valor with 9 and 2, where the percentage fields use 5 and 2.
        If LimiteMaskedTextBox.Text = String.Empty Then
            LimiteMaskedTextBox.Text = "0,00"
        Else
            oFuncao.Valor(Nothing, LimiteMaskedTextBox.Text, 9, 2)
        End If
    End Sub

    ''' <summary>
    ''' Valida Promocao
    ''' </summary>
    Private Sub PromocaoTextBox_Validated(sender As Object, e As EventArgs) Handles PromocaoTextBox.Validated
        Try
            ' The question appears only when a promotion code was typed, and No is the default
            ' button. Any other answer, or a blank field, stores "N" in the label.
            If Trim(Me.PromocaoTextBox.Text) <> "" AndAlso MessageBox.Show("Fixa Tabela de Promoção ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
                Me.PromocaosnLabel.Text = "S"
            Else
                Me.PromocaosnLabel.Text = "N"
            End If
            ' The check for cConvenio is against the digit "0". VerificaPromocao runs only then,
            ' only while bValPromocao is False, and only with non-empty text.
            If cConvenio = "0" AndAlso bValPromocao = False Then
                If Me.PromocaoTextBox.Text <> "" OrElse Me.PromocaoTextBox.Text <> String.Empty Then
                    VerificaPromocao()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PromocaoTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Valida Usuario
    ''' </summary>
    Private Sub Responsaveltextbox_Validated(sender As Object, e As EventArgs) Handles ResponsavelTextBox.Validated
        Dim dtauxi As New DataTable
        Try
            ' With no responsible user, the sales commission is zeroed and locked, so it cannot
            ' hold a value without a user.
            If ResponsavelTextBox.Text = String.Empty Then
                Me.ComissaodevendaMaskedTextBox.Text = "0,00"
                Me.ComissaodevendaMaskedTextBox.Enabled = False
            Else
                oMsg = New Auxiliares.FrmShowAlert
                oMsg.lblMSG.Text = "Verificando Usuário..."
                oMsg.Show(Me)
                ' Both Refresh calls paint the alert at once, so it is visible during the database
                ' query that follows.
                oMsg.lblMSG.Refresh()
                oMsg.Refresh()

                ' The check here is against the letter "O". In any other case no lookup happens
                ' and the commission field's enabled state is left as it was.
                If cConvenio = "O" Then
                    oComando.CommandText = TorneRia.ComandoTxt.Codigo_Usuario()
                    With oComando.Parameters
                        ' oComando is shared, so its parameters are cleared to keep earlier values
                        ' from reaching this query.
                        .Clear()
                        .AddWithValue("@CODUSUARIOSISTEMA", Trim(ResponsavelTextBox.Text))
                    End With
                    ' The user counts as found only if the read succeeds and returns at least one
                    ' row. The commission field is then unlocked and focused.
                    If _oAdo.GenericReadSql(dtauxi, oComando, "Usuario") AndAlso dtauxi.Rows.Count > 0 Then
                        Me.ComissaodevendaMaskedTextBox.Enabled = True : ComissaodevendaMaskedTextBox.Focus()
                    Else
                        ' Closes the alert before the message box, so it does not stay over the
                        ' warning.
                        Auxiliares.Auxiliar.FechaShow(oMsg)
                        MessageBox.Show("Usuário Não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' Posts the reselect, then puts the caret after the typed code so the user
                        ' can edit it.
                        BeginInvoke(New MethodInvoker(AddressOf ResponsavelTextBox.Select)) : ResponsavelTextBox.SelectionStart = ResponsavelTextBox.Text.Length
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Responsaveltextbox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on every exit, whether the lookup succeeds, fails or throws.
            Auxiliares.Auxiliar.FechaShow(oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Valida Sobre
    ''' </summary>
    Private Sub SobreComboBox_Leave(sender As Object, e As EventArgs) Handles SobreComboBox.Leave
        ' Sobre decides whether the choice is acceptable. On False, focus goes back to the combo
        ' box.
        If Sobre() = False Then SobreComboBox.Focus()
    End Sub

    ''' <summary>
    ''' Valida Data De Vencimento
    ''' </summary>
    Private Sub Vencimentomaskedtextbox_Validated(sender As Object, e As EventArgs) Handles VencimentoMaskedTextBox.Validated
        Try
            ' "  /  /" is the text of the empty date mask. bF4 chooses between the two checks
            ' below.
            If VencimentoMaskedTextBox.Text <> "  /  /" And bF4 = False Then
                DiasdeCarenciaLabel.Text = "Dias Carência"
                ' If the date matches the client's stored due date, nothing else is checked. The
                ' Finally block still restores the culture.
                If drpesquisar IsNot Nothing AndAlso drpesquisar("dta_vencimento").ToString <> "" _
                AndAlso VencimentoMaskedTextBox.Text = oData.DToC(CDate(drpesquisar("dta_vencimento"))) Then
                    Exit Sub
                End If
                If Auxiliares.Publicas.objAUX.TestData(VencimentoMaskedTextBox.Text) Then
                    oData.CultureChange("A"c)
                Else
                    ' An invalid date here keeps its text and only sends focus back. The bF4
                    ' branch below also clears the text.
                    If Auxiliares.Publicas.objAUX.TestData(VencimentoMaskedTextBox.Text) = False Then
                        MessageBox.Show("Data Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        BeginInvoke(New MethodInvoker(AddressOf VencimentoMaskedTextBox.Select))
                    End If
                End If
            ElseIf VencimentoMaskedTextBox.Text <> "  /  /" And bF4 = True Then
                If Auxiliares.Publicas.objAUX.TestData(VencimentoMaskedTextBox.Text) Then
                    oData.CultureChange("A"c)
                    ' Compared with the company's DTA_FATURAMENTO. A later date is accepted, an
                    ' earlier one is cleared and refused, and an equal date changes nothing.
                    If Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO") < oData.CToD(VencimentoMaskedTextBox.Text) Then
                        DiasdeCarenciaLabel.Text = "Dias Carência"
                    ElseIf Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO") > oData.CToD(VencimentoMaskedTextBox.Text) Then
                        MessageBox.Show("Data Digitada  Menor Que  Data Atual !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        VencimentoMaskedTextBox.Text = String.Empty : BeginInvoke(New MethodInvoker(AddressOf VencimentoMaskedTextBox.Select))
                    End If
                Else
                    MessageBox.Show("Data Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    VencimentoMaskedTextBox.Text = String.Empty : BeginInvoke(New MethodInvoker(AddressOf VencimentoMaskedTextBox.Select))
                End If
            Else
                ' With the mask empty, the label switches to the at-term wording instead of grace
                ' days.
                DiasdeCarenciaLabel.Text = "Dias a Prazo"
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            ' Runs on every path, including the early Exit Sub, so the culture set by
            ' CultureChange("A") never stays active.
            oData.CultureChange("V"c)
        End Try
    End Sub

    ''' <summary>
    ''' Valida Campo Transportadora
    ''' </summary>
    Private Sub TransportadorTextBox_Validated(sender As Object, e As EventArgs) Handles TransportadorTextBox.Validated
        Dim cdescrTrans, cCodTrans As String
        cdescrTrans = New String(String.Empty) : cCodTrans = New String(String.Empty)
        Try
            If TransportadorTextBox.Text.Trim <> String.Empty Then
                ' Looks the typed text up in the TRANSPORTADOR table. If no code comes back, the
                ' field is cleared, so only known carriers stay.
                If CStr(TorneRia.Diversos.GetCodTab(TransportadorTextBox.Text.Trim, "TRANSPORTADOR", "")) = String.Empty Then
                    TransportadorTextBox.Text = String.Empty
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TransportadorTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
