''' <summary>
''' The small input screens the ElloMais and UltraCard authorisations open: one field, F12 (or
''' Enter) confirms with OK, F9 (or Esc) leaves with Cancel. Each builds its few controls itself.
''' </summary>
Public Class FormCampoPBM
    Inherits System.Windows.Forms.Form

    Protected ReadOnly LabelCampo As New Label With {.AutoSize = True, .Location = New Point(12, 15)}
    Protected ReadOnly F12Button As New Button With {.Text = "F12 - Confirmar", .Size = New Size(110, 30), .Location = New Point(12, 75)}
    Protected ReadOnly F9Button As New Button With {.Text = "F9 - Sair", .Size = New Size(110, 30), .Location = New Point(132, 75)}

    Protected Sub Montar(ByVal sTitulo As String, ByVal sCampo As String, ByVal oCampo As Control)
        Text = sTitulo
        LabelCampo.Text = sCampo
        oCampo.Location = New Point(12, 38)
        oCampo.Size = New Size(230, 22)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(256, 117)
        KeyPreview = True
        MaximizeBox = False
        MinimizeBox = False
        Controls.AddRange(New Control() {LabelCampo, oCampo, F12Button, F9Button})
        AcceptButton = F12Button
        CancelButton = F9Button
        AddHandler F12Button.Click, Sub() Confirmar()
        AddHandler F9Button.Click, Sub() DialogResult = DialogResult.Cancel
        AddHandler KeyDown, Sub(s, e)
                                If e.KeyCode = Keys.F12 Then Confirmar()
                                If e.KeyCode = Keys.F9 Then DialogResult = DialogResult.Cancel
                            End Sub
    End Sub

    ''' <summary>Closes with OK; a screen whose field must not be empty checks it first.</summary>
    Protected Overridable Sub Confirmar()
        DialogResult = DialogResult.OK
    End Sub

End Class

''' <summary>The customer's CPF for ElloMais.</summary>
Public Class FormGetCliente
    Inherits FormCampoPBM

    Public ReadOnly TextBoxCPF As New MaskedTextBox With {.Mask = "000\.000\.000-00", .PromptChar = " "c}

    Public Sub New()
        Montar("ElloMais", "CPF do Cliente", TextBoxCPF)
    End Sub

    Protected Overrides Sub Confirmar()
        If TextBoxCPF.MaskCompleted Then MyBase.Confirmar() Else TextBoxCPF.Select()
    End Sub

End Class

''' <summary>The number of an earlier authorisation, for ElloMais.</summary>
Public Class FormGetAutorizacao
    Inherits FormCampoPBM

    Public ReadOnly AutorizacaoMaskedTextBox As New MaskedTextBox With {.Mask = "9999999999", .PromptChar = " "c}

    Public Sub New()
        Montar("ElloMais", "Número da Autorização", AutorizacaoMaskedTextBox)
    End Sub

    Protected Overrides Sub Confirmar()
        If AutorizacaoMaskedTextBox.Text.Trim <> "" Then MyBase.Confirmar() Else AutorizacaoMaskedTextBox.Select()
    End Sub

End Class

''' <summary>A password the program asks of the beneficiary (sTitulo the program, sCampo what is asked).</summary>
Public Class FormSenhaCliente
    Inherits FormCampoPBM

    Public ReadOnly TextBoxDesc_Campo As New TextBox With {.UseSystemPasswordChar = True}

    Public Sub New(ByVal sTitulo As String, ByVal sCampo As String)
        Montar(sTitulo, sCampo, TextBoxDesc_Campo)
    End Sub

End Class

''' <summary>The beneficiary's card for UltraCard: the number typed goes into the request.</summary>
Public Class FormConsultarCliente
    Inherits FormCampoPBM

    Public _oAguarde As FormAguarde
    Public _oCliente As Object
    Public _strEnvio As ClassPBM.Solicitacao

    Private ReadOnly TextBoxCartao As New TextBox

    Public Sub New()
        Montar("UltraCard", "Cartão do Beneficiário", TextBoxCartao)
    End Sub

    Protected Overrides Sub Confirmar()
        If TextBoxCartao.Text.Trim = "" Then
            TextBoxCartao.Select()
        Else
            _strEnvio.sCartao = TextBoxCartao.Text.Trim
            Try
                ' The card's holder as the service holds him: his loyalty, instalments and balance.
                Dim oCliente = clsUltraCard.WS._wsr.executarConsultarCliente(clsUltraCard.WS._estabelecimento, New wsUltraCardV2.ConsultaClienteRequest With {.codigoCliente = _strEnvio.sCartao})
                _oCliente = oCliente
                _strEnvio.strDadosPadrao.sFLG_FIDELIDADE = oCliente.integradoFidelidade.GetValueOrDefault.ToString
                _strEnvio.strDadosPadrao.dNrMaxParcelas = oCliente.numeroMaximoParcelas
                _strEnvio.strDadosPadrao.dSaldoDisponivel = oCliente.saldoDisponivel
            Catch ex As Exception
                clsUltraCard.DisplayMsgPBM(Me, ex.Message, "")
                Return
            End Try
            MyBase.Confirmar()
        End If
    End Sub

End Class

''' <summary>The ElloMais customer's purchase history (_oDados), one row per item, F9 closes.</summary>
Public Class FormEMGridGenerica
    Inherits System.Windows.Forms.Form

    Public _oAguarde As FormAguarde
    Public _oDados As List(Of clsHISTORICO_CLIENTE_RET.Historico)

    Private ReadOnly dgvDados As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells}

    Public Sub New()
        Text = "ElloMais - Histórico de Compras"
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(640, 360)
        KeyPreview = True
        Controls.Add(dgvDados)
        AddHandler Load, Sub() dgvDados.DataSource = _oDados
        AddHandler KeyDown, Sub(s, e)
                                If e.KeyCode = Keys.F9 OrElse e.KeyCode = Keys.Escape Then Close()
                            End Sub
    End Sub

End Class
