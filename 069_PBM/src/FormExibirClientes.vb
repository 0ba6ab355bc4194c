' A Windows Forms dialog that shows a customer record returned by a card-service lookup, lets the
' operator pick a conveniado, a dependent and a subsidy, and on confirmation copies the chosen
' values into the shared request object. _oClientes and _strEnvio must be set before the form
' loads, because Load formats the controls and then PreencherCombo("0") fills the combos and
' read-only fields from _oClientes. When the response asks for selection by name, the conveniado
' combo lists several candidates, and F12 or Enter re-queries with the selected code through
' ConsultarClientes, replaces _oClientes and refills everything. A second F12 then runs
' ValidarDadosCliente before writing the request and returning OK, while F9 returns Cancel.
Imports Auxiliares.Publicas

Public Class FormExibirClientes

    '[FORM DE CONFIGURAÇÃO DA FORMA DE PAGAMENTO]
    '************************************************************************

    Public _oAguarde As FormAguarde

    ''' <summary>
    ''' The current lookup response, read by every fill and validation step; ConsultarClientes
    ''' replaces it when a name selection is resolved, so later reads always see the latest query.
    ''' </summary>
    Public _oClientes As wsUltraCardV2.ConsultaClienteResponse
    Public _oCARTOES() As M_CONSULTAR_CARTOES_RET.CARTAO
    ''' <summary>
    ''' Request object that F12 fills with card, dependent, subsidy and payment limits;
    ''' ValidarDadosCliente also reads its strItemPadrao prescription items.
    ''' </summary>
    Public _strEnvio As ClassPBM.Solicitacao

    ''' <summary>
    ''' The Enabled check matters because the F9 key reaches this handler directly through the
    ''' form's KeyDown, even while the button is disabled. Buttons are not re-enabled here, and
    ''' setting DialogResult on a modal form closes it.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        If Me.F9Button.Enabled = False Then Exit Sub
        '
        Habilitar(False)
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        ' Ignores the F12 key while a previous run still has the buttons disabled; the Finally
        ' block below re-enables them whatever the outcome.
        If Me.F12Button.Enabled = False Then Exit Sub
        Habilitar(False)
        Try
            ' More than one entry means the combo holds a name-selection list. Example: three
            ' candidates listed, so the first F12 re-queries; PreencherCombo then leaves a single
            ' entry, and the second F12 goes to validation.
            If Me.ComboBoxConveniado.Items.Count > 1 Then
                'Buscar SubIdentificação quando tem Mais de um Conveniado
                ConsultarClientes()
            Else
                'SE VALIDOU CAMPOS ENTÃO RETORNA O RESULTADO
                If ValidarDadosCliente() = True Then
                    'DADOS DO CONVENIADO CARREGADOS E VALIDADOS
                    _strEnvio.sCartao = _oClientes.codigoCliente
                    ' The dependents combo starts with a blank entry, so index 0 means no
                    ' dependent and index n maps to dependentes(n - 1); selecting index 2 sends
                    ' dependentes(1).
                    If _oClientes.dependentes IsNot Nothing Then
                        If ComboBoxDependentes.SelectedIndex >= 1 Then
                            _strEnvio.strDadosPadrao.sCOD_DEPENDENTE = _oClientes.dependentes(ComboBoxDependentes.SelectedIndex - 1).codigo.ToString
                        End If
                    End If
                    ' The subsidies combo has no blank entry, so its index maps straight to the
                    ' subsidios array, and the first subsidy is preselected.
                    If _oClientes.subsidios IsNot Nothing Then
                        If ComboBoxSubsidios.SelectedIndex >= 0 Then _strEnvio.strDadosPadrao.sCOD_SUBSIDIO = _oClientes.subsidios(Me.ComboBoxSubsidios.SelectedIndex).codigo.ToString
                    End If
                    _strEnvio.strDadosPadrao.dValorAutorizado = CDec(_oClientes.porcentagemPagamentoVista)
                    _strEnvio.strDadosPadrao.bEntrega = Me.RadioButtonEntregaSim.Checked
                    ' ToString on this nullable flag gives "True", "False" or an empty string when
                    ' the service sent no value.
                    _strEnvio.strDadosPadrao.sFLG_FIDELIDADE = _oClientes.integradoFidelidade.ToString
                    _strEnvio.strDadosPadrao.dNrMaxParcelas = CDec(_oClientes.numeroMaximoParcelas)
                    _strEnvio.strDadosPadrao.dSaldoDisponivel = CDec(_oClientes.saldoDisponivel)
                    '
                    Me.DialogResult = Windows.Forms.DialogResult.OK

                End If
            End If
        Catch ex As Exception
            ' The prefix names the handler so the message shows where the exception came from; the
            ' dialog remains open for another attempt.
            MessageBox.Show("F12Button_Click" & vbCr & ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Habilitar(True)
        End Try
    End Sub

    ''' <summary>
    ''' Resets every display field to its default, then styles the fields and makes them read-only.
    ''' Load calls it before PreencherCombo; called afterwards it would blank the loaded data and
    ''' disable the combos again.
    ''' </summary>
    Private Sub ComponentesPropriedades()
        'PROPRIEDADES DE ALINHAMENTO
        Me.ComboBoxConveniado.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top
        Me.ComboBoxDependentes.Anchor = AnchorStyles.Left Or AnchorStyles.Right
        Me.ComboBoxSubsidios.Anchor = AnchorStyles.Left Or AnchorStyles.Right
        Me.LabelDependentes.Anchor = AnchorStyles.Left
        Me.LabelSubsidios.Anchor = AnchorStyles.Left
        Me.LabelEntrega.Anchor = AnchorStyles.Left
        Me.RadioButtonEntregaNao.Anchor = AnchorStyles.Left
        Me.RadioButtonEntregaSim.Anchor = AnchorStyles.Left
        Me.LabelParcelas.Anchor = AnchorStyles.Left
        Me.TextBoxParcelas.Anchor = AnchorStyles.Left
        Me.lblEmpresa_Nome.Anchor = AnchorStyles.Left
        Me.txtEmpresa_Nome.Anchor = AnchorStyles.Left
        Me.lblTitular_Matricula.Anchor = AnchorStyles.Right
        Me.txtTitular_Matricula.Anchor = AnchorStyles.Right
        Me.lblDadosFilial.Anchor = AnchorStyles.Left
        Me.txtDadosFilial.Anchor = AnchorStyles.Left Or AnchorStyles.Right
        Me.lblFidelidade.Anchor = AnchorStyles.Left
        Me.txtFidelidade.Anchor = AnchorStyles.Left
        Me.lblCartao_Numero.Anchor = AnchorStyles.Left
        Me.txtCartao_Numero.Anchor = AnchorStyles.Left
        Me.lblLimite.Anchor = AnchorStyles.Left
        Me.txtLimite.Anchor = AnchorStyles.Left
        Me.lblporcentagemPagamentoVista.Anchor = AnchorStyles.Right
        Me.txtporcentagemPagamentoVista.Anchor = AnchorStyles.Right
        Me.lblSaldo.Anchor = AnchorStyles.None
        Me.txtSaldo.Anchor = AnchorStyles.None
        Me.lblMensagemUsuario.Anchor = AnchorStyles.Left
        Me.rtbMensagemUsuario.Anchor = AnchorStyles.Left
        Me.lblDadosConveniado.Anchor = AnchorStyles.Right
        Me.rtbDadosConveniado.Anchor = AnchorStyles.Right
        Me.F9Button.Anchor = AnchorStyles.Bottom
        Me.F12Button.Anchor = AnchorStyles.Bottom
        'PROPRIEDADES DE ALIGNMENT
        Me.txtLimite.TextAlign = HorizontalAlignment.Right
        Me.txtporcentagemPagamentoVista.TextAlign = HorizontalAlignment.Right
        Me.txtSaldo.TextAlign = HorizontalAlignment.Right
        Me.TextBoxParcelas.TextAlign = HorizontalAlignment.Right
        'VALORES PRE DEFINIDO
        Me.ComboBoxDependentes.Enabled = False
        Me.ComboBoxSubsidios.Enabled = False
        Me.RadioButtonEntregaNao.Checked = True
        Me.txtEmpresa_Nome.Text = ""
        Me.txtCartao_Numero.Text = ""
        Me.txtTitular_Matricula.Text = ""
        Me.txtDadosFilial.Text = ""
        Me.txtFidelidade.Text = ""
        ' Zero amounts preset with a comma decimal separator; PreencherTela overwrites them only
        ' for a single resolved client.
        Me.txtLimite.Text = "0,00"
        Me.txtporcentagemPagamentoVista.Text = "0,00"
        Me.txtSaldo.Text = "0,00"
        Me.TextBoxParcelas.Text = "1"
        Me.rtbMensagemUsuario.Clear()
        Me.rtbDadosConveniado.Clear()
        'PROPRIEDADES DE FONT
        Me.rtbMensagemUsuario.Font = New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        'PROPRIEDADES DE BACKCOLOR
        Me.TextBoxParcelas.BackColor = MyBase.BackColor
        Me.txtEmpresa_Nome.BackColor = MyBase.BackColor
        Me.txtCartao_Numero.BackColor = MyBase.BackColor
        Me.txtTitular_Matricula.BackColor = MyBase.BackColor
        Me.txtDadosFilial.BackColor = MyBase.BackColor
        Me.txtFidelidade.BackColor = MyBase.BackColor
        Me.txtLimite.BackColor = MyBase.BackColor
        Me.txtporcentagemPagamentoVista.BackColor = MyBase.BackColor
        Me.txtSaldo.BackColor = MyBase.BackColor
        Me.rtbMensagemUsuario.BackColor = MyBase.BackColor
        Me.rtbDadosConveniado.BackColor = MyBase.BackColor
        'PROPRIEDADES DE FORECOLOR
        Me.TextBoxParcelas.ForeColor = Color.Maroon
        Me.txtEmpresa_Nome.ForeColor = Color.Maroon
        Me.txtCartao_Numero.ForeColor = Color.Maroon
        Me.txtTitular_Matricula.ForeColor = Color.Maroon
        Me.txtDadosFilial.ForeColor = Color.Maroon
        Me.txtFidelidade.ForeColor = Color.Maroon
        Me.txtLimite.ForeColor = Color.Maroon
        Me.txtporcentagemPagamentoVista.ForeColor = Color.Maroon
        Me.txtSaldo.ForeColor = Color.Maroon
        Me.rtbMensagemUsuario.ForeColor = Color.Maroon
        Me.rtbDadosConveniado.ForeColor = Color.Maroon
        'PROPRIEDADES DE READ ONLY
        Me.TextBoxParcelas.ReadOnly = True
        Me.txtEmpresa_Nome.ReadOnly = True
        Me.txtCartao_Numero.ReadOnly = True
        Me.txtTitular_Matricula.ReadOnly = True
        Me.txtDadosFilial.ReadOnly = True
        Me.txtFidelidade.ReadOnly = True
        Me.txtLimite.ReadOnly = True
        Me.txtporcentagemPagamentoVista.ReadOnly = True
        Me.txtSaldo.ReadOnly = True
        Me.rtbMensagemUsuario.ReadOnly = True
        Me.rtbDadosConveniado.ReadOnly = True
    End Sub

    ''' <summary>
    ''' Re-queries the service with the code of the chosen name entry. This relies on combo order
    ''' matching selecaoPorNome order, which PreencherCombo("0") keeps by adding entries in
    ''' sequence. Opacity 0 hides the form during the call without closing it. A Nothing result
    ''' leaves the current data in place.
    ''' </summary>
    Private Sub ConsultarClientes()
        'CONSULTAR OS UNDERLINE E BUSCAR OS DADOS NOVAMENTE
        Dim cErro As String = String.Empty
        Try
            Me.Opacity = 0

            ' Any text left in cErro after the call, or an exception message, is shown once by the
            ' Finally block.
            Dim oClientes As wsUltraCardV2.ConsultaClienteResponse = CType(clsUltraCard.COMConsultarCliente(Me._oAguarde, "", Me._oClientes.selecaoPorNome(Me.ComboBoxConveniado.SelectedIndex).codigo, cErro), wsUltraCardV2.ConsultaClienteResponse)
            If oClientes IsNot Nothing Then
                Me._oClientes = oClientes
                PreencherCombo("0")
            End If

        Catch ex As Exception
            cErro = ex.Message
        Finally
            Me.Opacity = 1
            ' Ensures the form is on screen after the call, whether or not it was visible before.
            If Me.Visible = False Then Me.Show()
            If cErro <> "" Then MessageBox.Show(Me, cErro, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' KeyPreview lets the form's KeyDown see F9 and F12 before the focused control does.
    ''' DialogResult None keeps the form open, and DropDownList stops typed text, so SelectedIndex
    ''' always refers to a real list item.
    ''' </summary>
    Private Sub FormExibirClientes_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.KeyPreview = True
        Me.DialogResult = Windows.Forms.DialogResult.None
        Me.ComboBoxConveniado.Font = New Font("Courier New", 9)
        Me.ComboBoxConveniado.DropDownStyle = ComboBoxStyle.DropDownList
        '
        Me.ComboBoxDependentes.Font = New Font("Courier New", 9)
        Me.ComboBoxDependentes.DropDownStyle = ComboBoxStyle.DropDownList
        Me.ComboBoxSubsidios.Font = New Font("Courier New", 9)
        Me.ComboBoxSubsidios.DropDownStyle = ComboBoxStyle.DropDownList
        '
        ComponentesPropriedades()
        '
        PreencherCombo("0")
        '
        Me.Visible = True
        ' Focus starts on the conveniado combo so Enter reaches ComboBoxConveniado_KeyDown for the
        ' re-query.
        Me.ActiveControl = Me.ComboBoxConveniado
    End Sub

    Private Sub Habilitar(ByVal bHabilita As Boolean)
        'HABILITAR
        Me.F12Button.Enabled = bHabilita
        Me.F9Button.Enabled = bHabilita
    End Sub

    ''' <summary>
    ''' "0" fills the conveniado combo and, for a resolved client, the dependents, subsidies and
    ''' screen; "1" fills dependents; "2" fills subsidies; any other code does nothing.
    ''' </summary>
    Private Sub PreencherCombo(ByVal cFuncao As String)

        Select Case cFuncao
            Case "0"
                'CONVENIADO
                Me.ComboBoxConveniado.Items.Clear()
                ' In selection mode only the candidate list is rebuilt; dependents, subsidies and
                ' the read-only fields keep whatever they held before.
                If Me._oClientes.solicitarSelecaoNome Then
                    For Each oCliente In Me._oClientes.selecaoPorNome
                        Me.ComboBoxConveniado.Items.Add(oCliente.codigo & " - " & oCliente.nome & " (" & oCliente.status & ")")
                    Next
                Else
                    'PREENCHER TELA
                    Me.ComboBoxConveniado.Items.Add(Me._oClientes.codigoCliente & " - " & Me._oClientes.nomeCliente & " (" & Me._oClientes.nomeConvenio & ")")
                    'PREENCHER DEPENDENTE E SUBSIDIO
                    PreencherCombo(CStr(1))
                    PreencherCombo(CStr(2))
                    'PREENCHER CAMPOS DE FORMATACAO
                    PreencherTela(0)
                End If
                ' Needs at least one entry; with an empty selecaoPorNome, setting index 0 raises
                ' ArgumentOutOfRangeException.
                Me.ComboBoxConveniado.SelectedIndex = 0
            Case "1"
                'DEPENDENTES
                Me.ComboBoxDependentes.Items.Clear()
                ' Clearing and resetting first means a selection from a previous client can't
                ' point into the new list.
                Me.ComboBoxDependentes.SelectedIndex = -1
                Me.ComboBoxDependentes.Enabled = False

                If Me._oClientes.dependentes IsNot Nothing AndAlso Me._oClientes.dependentes.Count > 0 Then
                    ' Blank leading entry stands for no dependent, which is why F12 subtracts one
                    ' from the index.
                    Me.ComboBoxDependentes.Items.Add("")
                    For Each oDependente In Me._oClientes.dependentes
                        Me.ComboBoxDependentes.Items.Add(oDependente.codigo & " - " & oDependente.nome)
                    Next
                    Me.ComboBoxDependentes.Enabled = True
                    Me.ComboBoxDependentes.SelectedIndex = 0
                End If

            Case "2"
                'SUBSIDIO
                Me.ComboBoxSubsidios.Items.Clear()
                Me.ComboBoxSubsidios.SelectedIndex = -1
                Me.ComboBoxSubsidios.Enabled = False

                If Me._oClientes.subsidios IsNot Nothing AndAlso Me._oClientes.subsidios.Count > 0 Then
                    For Each oSubsidio In Me._oClientes.subsidios
                        Me.ComboBoxSubsidios.Items.Add(oSubsidio.codigo & " - " & oSubsidio.nome)
                    Next
                    Me.ComboBoxSubsidios.Enabled = True
                    ' Preselecting the first subsidy means F12 always sends a subsidy code
                    ' whenever the list is non-empty.
                    Me.ComboBoxSubsidios.SelectedIndex = 0
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Fills the read-only fields from _oClientes. iIndex is only checked against the combo bounds;
    ''' the data always comes from the single client record, so index 0 with one entry passes.
    ''' </summary>
    Private Sub PreencherTela(ByVal iIndex As Integer)

        'FORMATAR NUMEROS DE TELEFONE E CEP
        If iIndex >= 0 AndAlso Me.ComboBoxConveniado.Items IsNot Nothing AndAlso iIndex <= Me.ComboBoxConveniado.Items.Count - 1 Then
            'OBJETO CLIENTE
            Me.rtbMensagemUsuario.Clear()
            Me.rtbDadosConveniado.Clear()
            'VALOR E FONT
            Me.txtEmpresa_Nome.Text = Me._oClientes.codigoConvenio.ToString & " - " & Me._oClientes.nomeConvenio
            Me.txtTitular_Matricula.Text = Me._oClientes.matriculaCliente
            Me.txtDadosFilial.Text = Me._oClientes.codigoFilialConvenio.ToString & " - " & Me._oClientes.nomeFilialConvenio
            ' GetValueOrDefault treats a missing flag as False, so the screen shows "NÃO" and the
            ' card field is cleared.
            If Me._oClientes.integradoFidelidade.GetValueOrDefault Then
                Me.txtFidelidade.Text = "Sim"
                Me.txtCartao_Numero.Text = Me._oClientes.cartaoFidelidade
            Else
                Me.txtFidelidade.Text = "NÃO"
                Me.txtCartao_Numero.Text = ""
            End If
            Me.txtLimite.Text = objAUX.FormatDec(Me._oClientes.limite.ToString, 2, True)
            Me.txtSaldo.Text = objAUX.FormatDec(CStr(Me._oClientes.saldoDisponivel), 2, True)
            If Not String.IsNullOrEmpty(Me._oClientes.mensagemUsuario) Then
                Me.rtbMensagemUsuario.Text = Me._oClientes.mensagemUsuario
            End If
            Me.TextBoxParcelas.Text = Me._oClientes.numeroMaximoParcelas.ToString
            'ENDERECO
            If Not String.IsNullOrEmpty(Me._oClientes.enderecoLogradouro) Then
                Me.rtbDadosConveniado.Text = Me._oClientes.enderecoLogradouro
                If Not String.IsNullOrEmpty(Me._oClientes.enderecoLogradouroNumero) Then Me.rtbDadosConveniado.Text &= ", " & Me._oClientes.enderecoLogradouroNumero
                If Not String.IsNullOrEmpty(Me._oClientes.enderecoComplemento) Then Me.rtbDadosConveniado.Text &= vbCr & "   (" & Me._oClientes.enderecoComplemento & ")"
                If Not String.IsNullOrEmpty(Me._oClientes.enderecoBairro) Then Me.rtbDadosConveniado.Text &= vbCr & "   Bairro: " & Me._oClientes.enderecoBairro
                If Not String.IsNullOrEmpty(Me._oClientes.enderecoCEP) Then Me.rtbDadosConveniado.Text &= " - CEP: " & Me._oClientes.enderecoCEP
                ' The state is appended without its own check, so an empty state still leaves the
                ' " / " separator.
                If Not String.IsNullOrEmpty(Me._oClientes.enderecoCidade) Then Me.rtbDadosConveniado.Text &= vbCr & "   " & Me._oClientes.enderecoCidade & " / " & Me._oClientes.enderecoEstado

                'TELEFONE
                If Not String.IsNullOrEmpty(Me.rtbDadosConveniado.Text) Then Me.rtbDadosConveniado.Text &= vbCr & vbCr
                If Not String.IsNullOrEmpty(Me._oClientes.telefoneDDD) Then Me.rtbDadosConveniado.Text &= "(" & Me._oClientes.telefoneDDD & ") "
                If Not String.IsNullOrEmpty(Me._oClientes.telefoneNumero) Then Me.rtbDadosConveniado.Text &= Me._oClientes.telefoneNumero & " "
                If Not String.IsNullOrEmpty(Me._oClientes.telefoneRamal) Then Me.rtbDadosConveniado.Text &= vbCr & "   Ramal: " & Me._oClientes.telefoneRamal
                If Not String.IsNullOrEmpty(Me._oClientes.telefoneComplemento) Then Me.rtbDadosConveniado.Text &= vbCr & "   " & Me._oClientes.telefoneComplemento
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs two checks in order: subsidy code 200 needs at least one prescription item with a
    ''' non-empty sNUMPRESCRITOR, and then the installment count must be valid. Each failure shows
    ''' its own message. Any exception returns False.
    ''' </summary>
    Private Function ValidarDadosCliente() As Boolean
        Dim bRetorno As Boolean = False
        Try
            If Me._oClientes.subsidios IsNot Nothing AndAlso Me.ComboBoxSubsidios.SelectedIndex >= 0 AndAlso Me._oClientes.subsidios(Me.ComboBoxSubsidios.SelectedIndex).codigo = 200 Then
                'VALIDAR SE HÁ RECEITA QUANDO É FUNCIONARIO PUBLICO
                For Each oReceita In Me._strEnvio.strItemPadrao
                    If Not (String.IsNullOrEmpty(oReceita.strReceita.sNUMPRESCRITOR)) Then
                        bRetorno = True
                        Exit For
                    End If
                Next
                If bRetorno = False Then MessageBox.Show("Necessário Identificar Receita", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                bRetorno = True
            End If

            'VALIDAR DEMAIS CAMPOS
            If bRetorno = True Then
                If Me.TextBoxParcelas.Text.Trim <> String.Empty Then
                    'VALIDAR CAMPO MULTIVALOR E PARCELAS PERMITIDAS
                    Dim iNrParcelas As Integer = 0
                    Integer.TryParse(Me.TextBoxParcelas.Text.Trim, iNrParcelas)
                    ' TryParse leaves 0 for non-numeric text, which fails. Example:
                    ' numeroMaximoParcelas 6 gives text "6", so 0 < 6 <= 6 returns True; a maximum
                    ' of 0 gives "0" and fails.
                    bRetorno = (iNrParcelas > 0 AndAlso iNrParcelas <= Me._oClientes.numeroMaximoParcelas)
                Else
                    bRetorno = False
                End If
                If bRetorno = False Then MessageBox.Show("Número de Parcelas Inválido", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            bRetorno = False
            MessageBox.Show("ValidarDadosCliente: " & vbCr & ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        Return bRetorno
    End Function

    ''' <summary>
    ''' Modifiers = Nothing matches only Keys.None, so Shift+F12 or Ctrl+F9 are ignored. Nothing is
    ''' passed as the event args, which neither handler reads.
    ''' </summary>
    Private Sub FormExibirClientes_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.Modifiers = Nothing Then
            Select Case e.KeyCode
                Case Keys.F9
                    F9Button_Click(sender, Nothing)
                Case Keys.F12
                    F12Button_Click(sender, Nothing)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Enter re-queries only while several candidates are listed; with a single resolved entry it
    ''' does nothing here.
    ''' </summary>
    Private Sub ComboBoxConveniado_KeyDown(sender As Object, e As KeyEventArgs) Handles ComboBoxConveniado.KeyDown
        If e.Modifiers = Nothing Then
            If e.KeyCode = Keys.Enter Then
                If Me.ComboBoxConveniado.Items.Count > 1 Then
                    'Buscar SubIdentificação quando tem Mais de um Conveniado
                    ConsultarClientes()
                End If
            End If
        End If
    End Sub

End Class
