''' <summary>
''' A modal dialog that lets the operator pick one card from the public array _oCARTOES and read its
''' details before confirming it. The caller must fill _oCARTOES before the form loads, and the
''' array must hold at least one card. On load, PreencherCombo adds one combo entry per card, and
''' ComponentesPropriedades styles the fields and fills them with placeholders. Load then sets
''' SelectedIndex to 0, which fires SelectedIndexChanged so PreencherTela shows the first card. F12
''' closes with OK only if IsBloqueado finds the card, holder and company all flagged "S", while F9
''' closes with Cancel; the function keys reach the button handlers through KeyPreview.
''' </summary>
Public Class FormMConsultarCartoes

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        ' The KeyDown handler calls this method directly, so this guard stops a key press from
        ' acting while Habilitar has the buttons disabled.
        If (F9Button.Enabled = False) Then Exit Sub
        Habilitar(False)
        ' In a modal dialog, setting DialogResult closes the form, so the controls are left
        ' disabled.
        DialogResult = DialogResult.Cancel
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click

        If (F12Button.Enabled = False) Then Exit Sub
        ' Disabling the buttons and combo during the check stops a second F12 from re-entering the
        ' handler.
        Habilitar(False)

        Try
            If (IsBloqueado() = False) Then
                ' Exit Sub inside the Try still runs the Finally block, so Habilitar(True) runs
                ' even on the OK path as the dialog closes.
                DialogResult = DialogResult.OK
                Exit Sub
            End If
            ' This is reached only when IsBloqueado is True, and the form stays open so the
            ' operator can pick another card.
            MessageBox.Show(Me, "Verifique Informações da Tela !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show("F12Button_Click" & Chr(13) & ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' The Finally block re-enables the controls on every path, including after an
            ' exception.
            Habilitar(True)
        End Try
    End Sub

    Private Sub ComboBoxConveniado_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxConveniado.SelectedIndexChanged
        ' This also fires when Load sets SelectedIndex to 0, which is how the first card gets
        ' displayed.
        PreencherTela(ComboBoxConveniado.SelectedIndex)
    End Sub

    ''' <summary>
    ''' It sets anchors, alignment, colours, read-only flags and placeholder texts. Load runs it
    ''' before selecting index 0, so PreencherTela overwrites the placeholders straight away.
    ''' lblCartao_Lib is not set here.
    ''' </summary>
    Private Sub ComponentesPropriedades()

        ComboBoxConveniado.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

        lblEmpresa_Nome.Anchor = AnchorStyles.Left
        txtEmpresa_Nome.Anchor = AnchorStyles.Left Or AnchorStyles.Right
        lblEmpresa_Lib.Anchor = AnchorStyles.Left

        lblTitular_Nome.Anchor = AnchorStyles.Left
        txtTitular_Nome.Anchor = AnchorStyles.Left Or AnchorStyles.Right
        lblTitular_Lib.Anchor = AnchorStyles.Left

        lblCartao_Numero.Anchor = AnchorStyles.Left
        txtCartao_Numero.Anchor = AnchorStyles.Left
        lblTitular_Matricula.Anchor = AnchorStyles.None
        txtTitular_Matricula.Anchor = AnchorStyles.None
        txtCartao_Importacao.Anchor = AnchorStyles.Right
        lblCartao_Importacao.Anchor = AnchorStyles.Right

        lblStatus_Cartao.Anchor = AnchorStyles.Left

        lblFidelidade.Anchor = AnchorStyles.Left
        txtFidelidade.Anchor = AnchorStyles.Left
        lblSaldo_Pontos.Anchor = AnchorStyles.Left
        txtSaldo_Pontos.Anchor = AnchorStyles.Left

        lblTitular_LimiteMes.Anchor = AnchorStyles.Left
        txtTitular_LimiteMes.Anchor = AnchorStyles.Left
        lblSaldo_Devedor.Anchor = AnchorStyles.None
        txtSaldo_Devedor.Anchor = AnchorStyles.None
        lblSaldo_Restante.Anchor = AnchorStyles.Right
        txtSaldo_Restante.Anchor = AnchorStyles.Right


        lblObsEmpresa.Anchor = AnchorStyles.Left
        rtbObsEmpresa.Anchor = AnchorStyles.Left

        lblObsConveniado.Anchor = AnchorStyles.Right
        rtbObsConveniado.Anchor = AnchorStyles.Right

        F9Button.Anchor = AnchorStyles.Bottom
        F12Button.Anchor = AnchorStyles.Bottom

        txtSaldo_Pontos.TextAlign = HorizontalAlignment.Right
        txtTitular_LimiteMes.TextAlign = HorizontalAlignment.Right
        txtSaldo_Devedor.TextAlign = HorizontalAlignment.Right
        txtSaldo_Restante.TextAlign = HorizontalAlignment.Right

        ' These placeholder values stay visible only until PreencherTela fills the fields.
        lblEmpresa_Lib.Text = "(Liberado: SIM)"
        txtEmpresa_Nome.Text = "[ ]"

        lblTitular_Lib.Text = "(Liberado: SIM)"
        txtTitular_Nome.Text = "[ ]"

        lblStatus_Cartao.Text = "(Venda Liberada)"
        txtCartao_Numero.Text = "[ ]"
        txtTitular_Matricula.Text = "[ ]"
        txtCartao_Importacao.Text = "[ ]"

        txtFidelidade.Text = ""
        txtSaldo_Pontos.Text = "0"

        txtTitular_LimiteMes.Text = "0,00"

        txtSaldo_Devedor.Text = "0,00"
        txtSaldo_Restante.Text = "0,00"

        rtbObsEmpresa.Clear()
        rtbObsConveniado.Clear()


        lblStatus_Cartao.ForeColor = Drawing.Color.Maroon

        ' Giving the read-only boxes the form's background makes them look like labels rather than
        ' input fields.
        txtEmpresa_Nome.BackColor = Me.BackColor
        txtTitular_Nome.BackColor = Me.BackColor
        txtCartao_Numero.BackColor = Me.BackColor
        txtTitular_Matricula.BackColor = Me.BackColor
        txtCartao_Importacao.BackColor = Me.BackColor

        txtFidelidade.BackColor = Me.BackColor
        txtSaldo_Pontos.BackColor = Me.BackColor

        txtTitular_LimiteMes.BackColor = Me.BackColor
        txtSaldo_Devedor.BackColor = Me.BackColor
        txtSaldo_Restante.BackColor = Me.BackColor

        rtbObsEmpresa.BackColor = Me.BackColor
        rtbObsConveniado.BackColor = Me.BackColor

        txtEmpresa_Nome.ForeColor = Drawing.Color.Maroon
        txtTitular_Nome.ForeColor = Drawing.Color.Maroon
        txtCartao_Numero.ForeColor = Drawing.Color.Maroon
        txtTitular_Matricula.ForeColor = Drawing.Color.Maroon
        txtCartao_Importacao.ForeColor = Drawing.Color.Maroon

        txtFidelidade.ForeColor = Drawing.Color.Maroon
        txtSaldo_Pontos.ForeColor = Drawing.Color.Maroon

        txtTitular_LimiteMes.ForeColor = Drawing.Color.Maroon
        txtSaldo_Devedor.ForeColor = Drawing.Color.Maroon
        txtSaldo_Restante.ForeColor = Drawing.Color.Maroon

        rtbObsEmpresa.ForeColor = Drawing.Color.Maroon
        rtbObsConveniado.ForeColor = Drawing.Color.Maroon

        ' objetos de consulta somente leitura
        txtEmpresa_Nome.ReadOnly = True
        txtTitular_Nome.ReadOnly = True
        txtCartao_Numero.ReadOnly = True
        txtTitular_Matricula.ReadOnly = True

        txtCartao_Importacao.ReadOnly = True

        txtFidelidade.ReadOnly = True
        txtSaldo_Pontos.ReadOnly = True

        txtTitular_LimiteMes.ReadOnly = True
        txtSaldo_Devedor.ReadOnly = True
        txtSaldo_Restante.ReadOnly = True

        rtbObsEmpresa.ReadOnly = True
        rtbObsConveniado.ReadOnly = True
    End Sub

    Private Sub FormMConsultarCartoes_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' KeyPreview lets the form's KeyDown handler see F9 and F12 before the focused control
        ' does.
        Me.KeyPreview = True
        DialogResult = DialogResult.None

        ComboBoxConveniado.Font = New System.Drawing.Font("Courier New", 9.0!)
        ' DropDownList rules out free text, so any selection is an item index, and that index
        ' matches the _oCARTOES position.
        ComboBoxConveniado.DropDownStyle = ComboBoxStyle.DropDownList
        PreencherCombo()
        ComponentesPropriedades()

        ' This fires SelectedIndexChanged, which calls PreencherTela(0). It needs at least one
        ' item in the combo.
        ComboBoxConveniado.SelectedIndex = 0

        Me.Visible = True
        Me.ActiveControl = ComboBoxConveniado
    End Sub

    Private Sub Habilitar(bHabilita As Boolean)
        ComboBoxConveniado.Enabled = bHabilita
        F12Button.Enabled = bHabilita
        F9Button.Enabled = bHabilita
    End Sub

    Private Function IsBloqueado() As Boolean
        ' The default is blocked, so an empty combo or no selection never lets F12 return OK.
        IsBloqueado = True

        If ComboBoxConveniado.Items Is Nothing Then Exit Function
        If ComboBoxConveniado.SelectedIndex < 0 Then Exit Function

        Dim iIndex = ComboBoxConveniado.SelectedIndex
        ' Each flag must equal "S" exactly, with case-sensitive comparison. For example, flags
        ' "S", "S" and "N" give True, which means blocked, and a Nothing flag compares as an empty
        ' string and also blocks.
        IsBloqueado = (_oCARTOES(iIndex).CARTAO_LIB <> "S" OrElse
                       _oCARTOES(iIndex).TITULAR_LIB <> "S" OrElse
                       _oCARTOES(iIndex).EMPRESA_LIB <> "S")

    End Function

    ''' <summary>
    ''' The items are added in array order, which keeps each combo index equal to its card's index
    ''' in _oCARTOES.
    ''' </summary>
    Private Sub PreencherCombo()

        ComboBoxConveniado.Items.Clear()

        For Each item In _oCARTOES
            ComboBoxConveniado.Items.Add(item.CARTAO_NOME)
        Next

    End Sub
    ''' <summary>
    ''' The caller assigns this array before showing the form, and both the combo and PreencherTela
    ''' index into it.
    ''' </summary>
    Public _oCARTOES As M_CONSULTAR_CARTOES_RET.CARTAO()

    Private Sub PreencherTela(iIndex As Integer)

        ' These checks ignore indexes outside the combo's item range, for example the -1 reported
        ' when nothing is selected.
        If iIndex < 0 Then Exit Sub
        If ComboBoxConveniado.Items Is Nothing Then Exit Sub
        If iIndex > ComboBoxConveniado.Items.Count - 1 Then Exit Sub

        Dim viLimite As Decimal

        viLimite = 0

        ' The notes below are only written when their fields are non-empty, so clearing here stops
        ' the previous card's notes from remaining on screen.
        rtbObsEmpresa.Clear()
        rtbObsConveniado.Clear()

        If _oCARTOES(iIndex).CARTAO_LIB = "S" Then
            lblCartao_Lib.Text = "(Liberado: Sim)"
            lblCartao_Lib.ForeColor = Color.Blue
        Else
            lblCartao_Lib.Text = "(Liberado: NÃO)"
            lblCartao_Lib.ForeColor = Color.Red
        End If

        If _oCARTOES(iIndex).EMPRESA_LIB = "S" Then
            lblEmpresa_Lib.Text = "(Liberada: Sim)"
            lblEmpresa_Lib.ForeColor = Color.Blue
        Else
            lblEmpresa_Lib.Text = "(Liberada: NÃO)"
            lblEmpresa_Lib.ForeColor = Color.Red
        End If

        txtEmpresa_Nome.Text = _oCARTOES(iIndex).EMPRESA_ID + " - " + _oCARTOES(iIndex).EMPRESA_NOME

        If _oCARTOES(iIndex).TITULAR_LIB = "S" Then
            lblTitular_Lib.Text = "(Liberado: Sim)"
            lblTitular_Lib.ForeColor = Color.Blue
        Else
            lblTitular_Lib.Text = "(Liberado: NÃO)"
            lblTitular_Lib.ForeColor = Color.Red
        End If

        txtTitular_Nome.Text = _oCARTOES(iIndex).TITULAR_NOME


        ' The status text is wrapped in brackets and turns blue if it contains "liberada" in any
        ' case. For example, "Venda Liberada" turns blue and any other text turns red.
        lblStatus_Cartao.Text = "(" & _oCARTOES(iIndex).STATUS_CARTAO & ")"
        If lblStatus_Cartao.Text.IndexOf("liberada", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
            lblStatus_Cartao.ForeColor = Color.Blue
        Else
            lblStatus_Cartao.ForeColor = Color.Red
        End If

        ' The card number and its check digit are joined with no separator.
        txtCartao_Numero.Text = _oCARTOES(iIndex).CARTAO_NUMERO + _oCARTOES(iIndex).CARTAO_DIGITO
        txtTitular_Matricula.Text = _oCARTOES(iIndex).TITULAR_MATRICULA


        txtCartao_Importacao.Text = _oCARTOES(iIndex).CARTAO_IMPORTACAO
        ' The points field is shown only when FIDELIDADE is "true", compared without regard to
        ' case; otherwise it is hidden and reset to "0".
        If _oCARTOES(iIndex).FIDELIDADE.Equals("true", StringComparison.InvariantCultureIgnoreCase) Then
            txtFidelidade.Text = "Sim"
            lblSaldo_Pontos.Visible = True
            txtSaldo_Pontos.Visible = True
            txtSaldo_Pontos.Text = _oCARTOES(iIndex).SALDO_PONTOS
        Else
            txtFidelidade.Text = "NÃO"
            lblSaldo_Pontos.Visible = False
            txtSaldo_Pontos.Visible = False
            txtSaldo_Pontos.Text = "0"
        End If

        ' The amounts arrive as whole numbers of cents and are divided by 100, formatted to two
        ' decimals by FormatDec, and then any dots are replaced with commas. For example, "12345"
        ' becomes 123.45 before formatting.
        Decimal.TryParse(_oCARTOES(iIndex).TITULAR_LIMITEMES, viLimite)
        txtTitular_LimiteMes.Text = Auxiliares.Publicas.objAUX.FormatDec((viLimite / 100).ToString(), 2, True).Replace(".", ",")

        ' If TryParse fails it sets viLimite to 0, so a failed parse shows zero instead of the
        ' previous amount.
        Decimal.TryParse(_oCARTOES(iIndex).SALDO_DEVEDOR, viLimite)
        txtSaldo_Devedor.Text = Auxiliares.Publicas.objAUX.FormatDec((viLimite / 100).ToString(), 2, True).Replace(".", ",")

        Decimal.TryParse(_oCARTOES(iIndex).SALDO_RESTANTE, viLimite)
        txtSaldo_Restante.Text = Auxiliares.Publicas.objAUX.FormatDec((viLimite / 100).ToString(), 2, True).Replace(".", ",")


        ' The first note is assigned with = and later ones are appended with &=, each ending in CR
        ' LF. If OBS1 is empty, OBS2 is appended to the box that was cleared earlier.
        If Not String.IsNullOrEmpty(_oCARTOES(iIndex).EMPRESA_OBS1) Then rtbObsEmpresa.Text = _oCARTOES(iIndex).EMPRESA_OBS1 + Chr(13) + Chr(10)
        If Not String.IsNullOrEmpty(_oCARTOES(iIndex).EMPRESA_OBS2) Then rtbObsEmpresa.Text &= _oCARTOES(iIndex).EMPRESA_OBS2 + Chr(13) + Chr(10)
        If Not String.IsNullOrEmpty(_oCARTOES(iIndex).EMPRESA_OBS3) Then rtbObsEmpresa.Text &= _oCARTOES(iIndex).EMPRESA_OBS3 + Chr(13) + Chr(10)

        ' Holder notes work the same way but use only two fields.
        If Not String.IsNullOrEmpty(_oCARTOES(iIndex).TITULAR_OBS1) Then rtbObsConveniado.Text = _oCARTOES(iIndex).TITULAR_OBS1 + Chr(13) + Chr(10)
        If Not String.IsNullOrEmpty(_oCARTOES(iIndex).TITULAR_OBS2) Then rtbObsConveniado.Text &= _oCARTOES(iIndex).TITULAR_OBS2 + Chr(13) + Chr(10)

    End Sub

    Private Sub FormMConsultarCartoes_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' Key combinations with Shift, Ctrl or Alt are ignored, so only a bare F9 or F12 acts.
        If e.Modifiers <> Keys.None Then Exit Sub
        Select Case e.KeyCode

            Case Keys.F9
                ' The handlers do not read e, so passing Nothing is enough.
                F9Button_Click(sender, Nothing)
                Exit Sub

            Case Keys.F12
                F12Button_Click(sender, Nothing)
                Exit Sub

        End Select
    End Sub
End Class
