' A picker form that lists the clients in _oCLIENTES by name in a drop-down and shows the chosen
' client's card number, CPF, phone and address in read-only fields. Loading fills the combo from
' the list, styles the fields, then selects the first entry, which raises the selection event that
' fills the fields. Combo positions match list positions. F9 closes the form with Cancel and F12
' with OK, from either the buttons or the keys.
Imports Auxiliares.FuncoesAuxiliaresTexto

Public Class FormBuscarClienteExibir
    ''' <summary>
    ''' Must be assigned before the form loads and hold at least one client, because Load selects
    ''' index 0.
    ''' </summary>
    Public _oCLIENTES As List(Of clsBUSCAR_CLIENTE_RET.Cliente)

#Region "Eventos"

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        If F9Button.Enabled Then
            ' Disabling first makes the Enabled check above reject a repeated click or key press
            ' while the form closes.
            Habilitar(False)
            Me.DialogResult = DialogResult.Cancel
        End If
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        If F12Button.Enabled Then
            Habilitar(False)
            Try
                Me.DialogResult = DialogResult.OK
            Catch ex As Exception
                MessageBox.Show("F12Button_Click" & vbCr & ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Finally
                Habilitar(True)
            End Try
        End If
    End Sub

    Private Sub ComboBoxConveniado_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxConveniado.SelectedIndexChanged
        PreencherTela(ComboBoxConveniado.SelectedIndex)
    End Sub

#End Region

#Region "Métodos"

    Private Sub ComponentesPropriedades()
        ComboBoxConveniado.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
        lblNumero_Cartao.Anchor = AnchorStyles.Left
        txtNumero_Cartao.Anchor = AnchorStyles.Left
        lblCPF.Anchor = AnchorStyles.None
        txtCPF.Anchor = AnchorStyles.None
        txtTelefone.Anchor = AnchorStyles.Right
        lblTelefone.Anchor = AnchorStyles.Right
        lblEndereco.Anchor = AnchorStyles.Left
        rtbEndereco.Anchor = AnchorStyles.Left

        F9Button.Anchor = AnchorStyles.Bottom
        F12Button.Anchor = AnchorStyles.Bottom

        ' These placeholders only show until the first selection overwrites them.
        txtNumero_Cartao.Text = "[ ]"
        txtCPF.Text = "[ ]"
        txtTelefone.Text = "[ ]"
        rtbEndereco.Clear()

        txtNumero_Cartao.BackColor = Me.BackColor
        txtCPF.BackColor = Me.BackColor
        txtTelefone.BackColor = Me.BackColor
        rtbEndereco.BackColor = Me.BackColor

        txtNumero_Cartao.ForeColor = Color.Maroon
        txtCPF.ForeColor = Color.Maroon
        txtTelefone.ForeColor = Color.Maroon
        rtbEndereco.ForeColor = Color.Maroon

        txtNumero_Cartao.ReadOnly = True
        txtCPF.ReadOnly = True
        txtTelefone.ReadOnly = True
        rtbEndereco.ReadOnly = True
    End Sub

    Private Sub FormBuscarCliente_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.KeyPreview = True
        Me.DialogResult = DialogResult.None

        ComboBoxConveniado.Font = New Font("Courier New", 9)
        ComboBoxConveniado.DropDownStyle = ComboBoxStyle.DropDownList

        PreencherCombo()

        ComponentesPropriedades()

        ' This raises SelectedIndexChanged, so PreencherTela(0) fills the fields before the form
        ' is shown. ComponentesPropriedades must run earlier, or its placeholders would overwrite
        ' that data.
        ComboBoxConveniado.SelectedIndex = 0

        Me.Visible = True
        Me.ActiveControl = ComboBoxConveniado
    End Sub

    Private Sub Habilitar(bHabilita As Boolean)
        ComboBoxConveniado.Enabled = bHabilita
        F12Button.Enabled = bHabilita
        F9Button.Enabled = bHabilita
    End Sub

    Private Sub PreencherCombo()
        ComboBoxConveniado.Items.Clear()

        For Each cliente As clsBUSCAR_CLIENTE_RET.Cliente In _oCLIENTES
            Dim sNome As String
            sNome = cliente.nome

            ComboBoxConveniado.Items.Add(sNome)
        Next
    End Sub

    Private Sub PreencherTela(iIndex As Integer)
        ' Rejects -1 (no selection) and any index past the combo's count. The combo's count serves
        ' as the list's bound because PreencherCombo adds one item per client.
        If ((iIndex >= 0) AndAlso (ComboBoxConveniado.Items IsNot Nothing) AndAlso ((iIndex) <= ComboBoxConveniado.Items.Count - 1)) Then
            ' Clearing first means a client with no address shows a blank box, not the previous
            ' client's address.
            rtbEndereco.Clear()

            txtNumero_Cartao.Text = _oCLIENTES(iIndex).numero_cartao
            txtCPF.Text = _oCLIENTES(iIndex).cpf
            txtTelefone.Text = _oCLIENTES(iIndex).telefone

            If Not String.IsNullOrEmpty(_oCLIENTES(iIndex).endereco) Then
                rtbEndereco.Text = _oCLIENTES(iIndex).endereco & vbNewLine
            End If
        End If
    End Sub

#End Region

    Private Sub FormBuscarCliente_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' KeyPreview, set on load, lets the form see keys before the focused control does. Only
        ' unmodified F9 and F12 act, and they go through the button handlers so the same Enabled
        ' guard applies.
        If e.Modifiers = Keys.None Then
            Select Case e.KeyCode
                Case Keys.F9
                    F9Button_Click(sender, Nothing)
                Case Keys.F12
                    F12Button_Click(sender, Nothing)
            End Select
        End If
    End Sub
End Class
