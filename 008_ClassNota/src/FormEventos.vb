' Lets the user send one of five fiscal events for a note number entered on the form. On load, the
' event list is filled from the Eventos enum's descriptions, and the selected event decides which
' of the justification and correction boxes is enabled. F12 (key or button) runs Validacao, builds
' an Invoicy.EnvioEvento from the form fields, stores it in _strEnvio and hands it to
' clsInvoicy.XMLCCe with _oAguarde and _strResposta. F9 closes the form, and Enter moves focus
' field by field towards the send button.
Imports System.ComponentModel
Public Class FormEventos
    Public _oAguarde As FormAguarde
    ''' <summary>
    ''' Supplies the series for the event and carries the built event and note number into XMLCCe.
    ''' </summary>
    Public _strEnvio As ClassPublicas.strEnvio
    Public _strResposta As ClassPublicas.strResposta
    Public _sModelo As String = New String(String.Empty)
    Public _sSerie As String = New String(String.Empty)
    ' Buscar listas usando a Enumeração
    Enum Eventos
        ''' <summary>
        ''' The text before the dash is sent as the event type and the text after it as the event
        ''' description.
        ''' </summary>
        <Description("110110 - Carta de Correção")>
        CartaCorrecao

        <Description("210210 - Ciência da Operação")>
        CienciaOperacao

        <Description("210200 - Confirmação da Operação")>
        ConfirmacaoOperacao

        <Description("210220 - Desconhecimento da Operação")>
        DesconhecimentoOperacao

        <Description("210240 - Não Realização da Operação")>
        NaoRealizacaoOperacao
    End Enum
    'Selecionar item...
    Private Sub EventoComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles EventoComboBox.SelectedIndexChanged
        Try
            ' Index 0 (correction letter) takes only correction text and indexes 1 to 4 take only
            ' a justification; any other index, such as -1 with nothing selected, disables both
            ' boxes.
            Select Case EventoComboBox.SelectedIndex
                Case 0
                    JustificativaTextBox.Enabled = False
                    CorrecaoTextBox.Enabled = True
                Case 1, 2, 3, 4
                    JustificativaTextBox.Enabled = True
                    CorrecaoTextBox.Enabled = False
                Case Else
                    JustificativaTextBox.Enabled = False
                    CorrecaoTextBox.Enabled = False
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro EventoComboBox_SelectedIndexChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
    End Sub
    Private Sub F9Button_Click(sender As Object, e As System.EventArgs) Handles F9Button.Click
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ' EVENTO
    Private Sub F12Button_Click(sender As Object, e As System.EventArgs) Handles F12Button.Click

        Dim bResposta As Boolean

        Dim oEVento As Invoicy.EnvioEvento
        Dim oData As Auxiliares.Data = New Auxiliares.Data

        Dim oDadosNota As Nota.DadosNota = Nothing
        Dim _notaCliente As Nota.NotaCliente = Nothing
        Dim sEvento As String = String.Empty

        Try

            ' Pressing F12 calls this handler directly, so a disabled button also blocks a second
            ' send while one is in progress.
            If F12Button.Enabled = False Then Exit Sub
            ' Validação
            If Validacao() = False Then Exit Sub

            F12Button.Enabled = False

            ' EVENTO
            oEVento = New Invoicy.EnvioEvento
            sEvento = Me.EventoComboBox.Text.Trim

            With oEVento
                .Evento.NtfNumero = Me.NotaTextBox.Text.Trim
                .Evento.NtfSerie = Me._strEnvio.sSerie
                ' The combo text is split on "-": part 1 becomes the event type and part 2, with
                ' accents removed, the description, so "210200 - Confirmação da Operação" supplies
                ' "210200" and the words after the dash.
                .Evento.EveInf.EveTp = Auxiliares.Publicas.objSTR.RetString(sEvento, "-", 1).Trim
                ' Every event is sent with sequence "1".
                .Evento.EveInf.EvenSeq = "1"

                .Evento.EveInf.Evedet.EveDesc = Auxiliares.Publicas.objSTR.SemAcento(Auxiliares.Publicas.objSTR.RetString(sEvento, "-", 2).Trim)

                ' For a correction letter, the untrimmed correction text and the fixed
                ' conditions-of-use text are sent; the justification box is disabled in that case,
                ' so whatever text it still holds is what gets sent.
                If Me.EventoComboBox.SelectedIndex = 0 Then
                    .Evento.EveInf.Evedet.EvexJust = Me.JustificativaTextBox.Text.Trim
                    .Evento.EveInf.Evedet.EveCorrecao = Me.CorrecaoTextBox.Text
                    .Evento.EveInf.Evedet.EveCondUso = "A Carta de Correcao e disciplinada pelo paragrafo 1o-A do art. 7o do Convenio S/N, de 15 de dezembro de 1970 e pode ser utilizada para regularizacao de erro ocorrido na emissao de documento fiscal, desde que o erro nao esteja relacionado com: I - as variaveis que determinam o valor do imposto tais como: base de calculo, aliquota, diferenca de preco, quantidade, valor da operacao ou da prestacao; II - a correcao de dados cadastrais que implique mudanca do remetente ou do destinatario; III - a data de emissao ou de saida."
                Else
                    .Evento.EveInf.Evedet.EvexJust = Me.JustificativaTextBox.Text.Trim
                End If
            End With

            Me._strEnvio.oEnvio = oEVento
            ' XMLCCe names the note by the number it is handed.
            Me._strEnvio.sNumeroInicial = Me.NotaTextBox.Text.Trim

            ' Enviar Evento          
            Me.Hide()
            Application.DoEvents()

            bResposta = clsInvoicy.XMLCCe(_oAguarde, _strEnvio, _strResposta)

            Me.Show()

            ' The response is shown whether or not the send succeeded; only on success are the
            ' fields cleared.
            clsInvoicy.DisplayMsg(Me, _strResposta, "")

            If bResposta = True Then
                MessageBox.Show(Me, "Evento Realizado com Sucesso !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                LimpaTela()

            End If

            ' Leaving here still runs Finally, which shows the form again and re-enables F12.
            Exit Sub

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            Me.Show()
            F12Button.Enabled = True
        End Try

    End Sub

    Private Sub FormNfeEventos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            For Each iEvento As FormEventos.Eventos In [Enum].GetValues(GetType(FormEventos.Eventos))
                ' Each enum value is added by its Description text, so the combo text is the
                ' code-and-name string that F12 later splits.
                EventoComboBox.Items.Add(Auxiliares.clsEnum.ToDescriptionFromEnum(CType(iEvento, [Enum])))
            Next

            ' Selecting index 0 raises SelectedIndexChanged, so the boxes start in
            ' correction-letter mode.
            EventoComboBox.SelectedIndex = 0
            Me.NotaTextBox.Select()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormNfeEventos_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#Region "Validação / Limpar"
    ''' <summary>
    ''' The event selection is kept, so the enabled state of the two boxes does not change after
    ''' clearing.
    ''' </summary>
    Private Sub LimpaTela()
        Try
            Me.NotaTextBox.Text = ""

            Me.JustificativaTextBox.Text = String.Empty
            Me.CorrecaoTextBox.Text = String.Empty
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LimpaTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Returns False at the first failed check after showing a message and focusing that field;
    ''' True only when all checks pass or do not apply.
    ''' </summary>
    Private Function Validacao() As Boolean
        Try
            Validacao = False

            If Me.NotaTextBox.Text.Trim = String.Empty Then
                MessageBox.Show(Me, "Por Favor Informe o Número da Nota.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.NotaTextBox.Select()
                Exit Function
            End If

            If Me.EventoComboBox.Text.Trim = String.Empty Then
                MessageBox.Show(Me, "Por Favor Informe o Evento .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.EventoComboBox.Select()
                Exit Function
            End If

            If Me.JustificativaTextBox.Enabled = True Then

                ' Only the last event (index 4) needs a minimum length; the count is taken on the
                ' untrimmed text, so spaces count, and 14 characters are rejected while 15 pass.
                If Me.EventoComboBox.SelectedIndex = 4 Then
                    If Me.JustificativaTextBox.Text.Count < 15 Then
                        MessageBox.Show(Me, "Mínimo de 15 Caracteres na Justificativa," & vbCr & "Para este Tipo de EVENTO", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.JustificativaTextBox.Select()
                        Exit Function
                    End If

                End If
            End If
            ' The correction box is enabled only for index 0, so only the correction letter must
            ' have non-blank correction text.
            If Me.CorrecaoTextBox.Enabled = True Then
                If Me.CorrecaoTextBox.Text.Trim = String.Empty Then
                    MessageBox.Show(Me, "Por Favor Informe a Correção .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.CorrecaoTextBox.Select()
                    Exit Function
                End If
            End If

            Return True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Validacao", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Validacao = False
        End Try
    End Function

#End Region
    Private Sub FormNfeEventos_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                ' Key values 120 and 123 are the F9 and F12 keys; they call the button handlers
                ' directly, which is why F12Button_Click checks its own Enabled state.
                Case 120 'F9
                    F9Button_Click(sender, New EventArgs)

                Case 123 'F12
                    F12Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormNfeEventos_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
    End Sub
    Private Sub Enter_KeyDown(sender As Object, e As KeyEventArgs) Handles NotaTextBox.KeyDown, EventoComboBox.KeyDown, CorrecaoTextBox.KeyDown, JustificativaTextBox.KeyDown
        Try
            ' Key value 13 is Enter; the control is found by its Name, compared in upper case, so
            ' renaming a control breaks its step in the focus chain.
            If e.KeyValue = 13 Then
                Select Case sender.name.ToString.ToUpper
                    Case "CORRECAOTEXTBOX"
                        Me.F12Button.Select()
                    Case "EVENTOCOMBOBOX"
                        ' From the event combo, focus goes to whichever of the two boxes is
                        ' enabled, or to the send button when neither is.
                        If Me.JustificativaTextBox.Enabled = True Then
                            Me.JustificativaTextBox.Select()
                        Else
                            If Me.CorrecaoTextBox.Enabled Then
                                Me.CorrecaoTextBox.Select()
                            Else
                                Me.F12Button.Select()
                            End If
                        End If
                    Case "JUSTIFICATIVATEXTBOX"
                        Me.F12Button.Select()
                    Case "NOTATEXTBOX"
                        Me.EventoComboBox.Select()
                End Select
            End If
        Catch ex As Exception
            ' Errors here are dropped without a message.
            Exit Sub
        End Try
    End Sub

    Private Sub NotaTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles NotaTextBox.KeyPress
        Try
            ' Marking the key handled drops it, so only digits and control keys such as Backspace
            ' reach the note number box.
            If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro NotaTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
    End Sub


End Class
