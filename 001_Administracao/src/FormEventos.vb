' Lets the operator pick a registered event for an invoice number, enter a correction or
' justification when the event calls for one, and send it through Nota.GravaNotaFiscal. Load fills
' the event and series combos; changing the event decides which text box is enabled, and Validacao
' uses that enabled state to decide which text is required. F12 (the button, the key, or Enter
' from the form) builds the client from drEmpresa and the note from the controls, advances a
' per-note event counter in NOTAS.INI, and sends. Callers must set dtTerminais (and optionally
' _sTerminal and _sModelo) before the form loads.
Imports Auxiliares
Imports ClassNota
Imports Almevik

Public Class FormEventos

    ''' <summary>
    ''' Member order must match the order in which Load adds items to EventoComboBox, because
    ''' SelectedIndex is compared directly against these values.
    ''' </summary>
    Public Enum Eventos As Integer
        CartaCorrecao
        CienciaOperacao
        ConfirmacaoOperacao
        DesconhecimentoOperacao
        NaoRealizacaoOperacao
        DownloadNfe
        ExportaNfeEntrada
    End Enum

    ''' <summary>
    ''' Rows are read by Load through the nro_serie, dsc_terminal and cod_terminal columns; if this
    ''' is Nothing when the form loads, the loop throws and the Catch there shows the message.
    ''' </summary>
    Public dtTerminais As DataTable
    ''' <summary>
    ''' Copied unchanged into the note's sNroModelo when an event is sent.
    ''' </summary>
    Public _sModelo As New String(String.Empty)
    Public _sSerie As New String(String.Empty)
    ''' <summary>
    ''' Compared, trimmed, with each row's cod_terminal in Load to preselect that terminal's series.
    ''' </summary>
    Public _sTerminal As New String(String.Empty)

    Private Sub EventoComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles EventoComboBox.SelectedIndexChanged
        Try

            ' Both texts are cleared on every change, so text typed for one event is never sent
            ' with another.
            CorrecaoTextBox.Text = String.Empty
            JustificativaTextBox.Text = String.Empty

            Select Case EventoComboBox.SelectedIndex

                ' Only the correction letter needs correction text; only Desconhecimento and Não
                ' Realização need a justification; the rest need neither.
                Case Eventos.CartaCorrecao
                    JustificativaTextBox.Enabled = False
                    CorrecaoTextBox.Enabled = True

                Case Eventos.CienciaOperacao, Eventos.ConfirmacaoOperacao
                    JustificativaTextBox.Enabled = False
                    CorrecaoTextBox.Enabled = False

                Case Eventos.DesconhecimentoOperacao, Eventos.NaoRealizacaoOperacao
                    JustificativaTextBox.Enabled = True
                    CorrecaoTextBox.Enabled = False

                Case Eventos.DownloadNfe, Eventos.ExportaNfeEntrada
                    JustificativaTextBox.Enabled = False
                    CorrecaoTextBox.Enabled = False

            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro EventoComboBox_SelectedIndexChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim objData As New Auxiliares.Data
        Dim oNota As New Nota.DadosNota
        Dim itcCliente As New Nota.NotaCliente
        Dim TipoConexao As Auxiliar.TipoConexao = 0
        Dim Buffer As String = String.Empty

        Try

            ' Guards against a second send while one is in progress, since Enter_KeyDown and the
            ' form KeyDown also call this handler directly; Finally re-enables the button on every
            ' path.
            If Me.F12Button.Enabled Then
                If Me.Validacao() Then

                    Me.F12Button.Enabled = False

                    itcCliente.sBairro = drEmpresa("DSC_BAIRRO").ToString
                    itcCliente.sCodCliente = drEmpresa("COD_LOJA")
                    itcCliente.sComplemento = drEmpresa("DSC_COMPLEMENTO").ToString
                    itcCliente.sDscEndereco = drEmpresa("DSC_ENDERECO").ToString
                    itcCliente.sDscEstadual = drEmpresa("DSC_INSCRICAO_ESTADUAL").ToString
                    itcCliente.sDscRazao = drEmpresa("DSC_RAZAO_SOCIAL").ToString
                    itcCliente.sEmail = drEmpresa("DSC_EMAIL").ToString
                    itcCliente.sMunicipio = drEmpresa("DSC_MUNICIPIO").ToString
                    itcCliente.sNroCep = drEmpresa("NRO_CEP").ToString
                    itcCliente.sNroCnpj = drEmpresa("NRO_CNPJ").ToString
                    itcCliente.sNroDDD = drEmpresa("NRO_DDD").ToString
                    itcCliente.sNroImovel = drEmpresa("NRO_IMOVEL").ToString
                    itcCliente.sNroTel = drEmpresa("NRO_TELEFONE").ToString
                    itcCliente.sUF = drEmpresa("UF").ToString

                    oNota.sUsuario = String.Empty
                    oNota.sCodOperacao = "4"
                    oNota.sCodMaq = String.Empty
                    oNota.sIdePedido = String.Empty
                    oNota.sIdeNota = String.Empty
                    ' The series comes from the combo text built in Load, where the padded
                    ' nro_serie comes before " - ".
                    oNota.sNroSerie = objSTR.RetString(ComboBoxNroSerie.Text, "-", 1).Trim
                    oNota.sNroModelo = _sModelo
                    oNota.sNroNota = Me.NotaTextBox.Text.Trim
                    oNota.sData = String.Empty
                    oNota.sNrNfe = Me.NotaTextBox.Text.Trim
                    oNota.sOperacao = String.Empty
                    oNota.sChave = String.Empty
                    oNota.sMsg = String.Empty
                    ' The event code is the numeric prefix of the combo item, and the description
                    ' is everything after the first "-", with accents stripped by TiraAcento.
                    oNota.sCodEvento = objSTR.RetString(Me.EventoComboBox.Text, "-", 1).Trim
                    oNota.sDscEvento = Me.EventoComboBox.Text.Substring(Me.EventoComboBox.Text.IndexOf("-") + 1).Trim
                    oNota.sDscEvento = objAUX.TiraAcento(oNota.sDscEvento)
                    oNota.sCorrecaoCC = Me.CorrecaoTextBox.Text.Trim
                    ' Carriage returns become spaces and line feeds are dropped, so "A\r\nB" is
                    ' sent as "A B".
                    oNota.sCorrecaoCC = objAUX.TiraAcento(oNota.sCorrecaoCC).Replace(vbCr, " ").Replace(vbLf, "")
                    oNota.sJustificativa = Me.JustificativaTextBox.Text.Trim
                    oNota.sJustificativa = objAUX.TiraAcento(oNota.sJustificativa).Replace(vbCr, " ").Replace(vbLf, "")

                    ' NOTAS.INI keeps one entry per note number under "NFE Eventos" with the form
                    ' "<date>;<sequence>;". No entry means this is the first event, sequence 1;
                    ' otherwise the second ";" field plus one, so a stored sequence of 2 gives 3.
                    objINI.VarIni("NFE Eventos", oNota.sNroNota, Buffer, CurDir() & "\NOTAS.INI", "R")
                    If Buffer.Trim = String.Empty Then
                        oNota.sSeqEvento = "1"
                    Else
                        Buffer = objSTR.RetString(Buffer, ";", 2)
                        oNota.sSeqEvento = Convert.ToInt32(Buffer) + 1
                    End If

                    ' The new sequence is written before GravaNotaFiscal runs, so the stored
                    ' counter is already advanced whatever the send returns; the date part comes
                    ' from drEmpresa's DTA_FATURAMENTO through DToS.
                    Buffer = objData.DToS(CDate(drEmpresa("DTA_FATURAMENTO").ToString.Trim)) & ";" & oNota.sSeqEvento & ";"
                    objINI.VarIni("NFE Eventos", oNota.sNroNota, Buffer, CurDir() & "\NOTAS.INI", "W")

                    ' Load tags terminal rows with a tab and "(L)" and the configured office
                    ' series with "(O)"; only "(O)" switches the connection to Online, all others
                    ' keep the zero default.
                    Buffer = objSTR.RetString(ComboBoxNroSerie.Text, Chr(9), 2).Trim
                    If Buffer = "(O)" Then
                        TipoConexao = Auxiliar.TipoConexao.Online
                    End If
                    ' On success the form closes; on failure it stays open with the entered data
                    ' so the operator can retry.
                    If Nota.GravaNotaFiscal(Me, itcCliente, Nothing, Nothing, oNota, Nothing, TipoConexao, Nothing, "N", "", Nothing, "7", False, "", 0D) Then
                        MessageBox.Show(Me, "Evento Realizado Com Sucesso !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        Me.Close()
                    Else
                        MessageBox.Show(Me, "Evento Não Enviado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.F12Button.Enabled = True
        End Try
    End Sub
    Private Sub FormNfeEventos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim sNroSerie As String
        Try

            ' Each item begins with the event code and " - ", the layout that F12Button_Click
            ' splits to get sCodEvento and sDscEvento.
            With Me.EventoComboBox.Items
                .Add("110110 - Carta de Correção")
                .Add("210210 - Ciência da Operação")
                .Add("210200 - Confirmação da Operação")
                .Add("210220 - Desconhecimento da Operação")
                .Add("210240 - Não Realização da Operação")
                .Add("990900 - Download da Nf-e")
                .Add("990910 - Exporta NF-e de Entrada ")
            End With
            ' Setting the index raises SelectedIndexChanged, which enables only the correction box
            ' for the default event.
            EventoComboBox.SelectedIndex = Eventos.CartaCorrecao
            NotaTextBox.Select()

            Me.ComboBoxNroSerie.Items.Clear()
            ' Widened because each description is padded to 100 characters before the tab and the
            ' "(L)"/"(O)" tag.
            ComboBoxNroSerie.DropDownWidth = ComboBoxNroSerie.DropDownWidth + 150
            For Each dr As DataRow In dtTerminais.Rows
                ComboBoxNroSerie.Items.Add(dr("nro_serie").ToString.PadLeft(3) & " - " & dr("dsc_terminal").ToString.PadRight(100) & (Chr(9) & "(L)"))
                ' If several rows match _sTerminal, the last match stays selected; if none match,
                ' no series is selected.
                If dr("cod_terminal").ToString.Trim = _sTerminal.Trim Then
                    ComboBoxNroSerie.SelectedIndex = ComboBoxNroSerie.Items.Count - 1
                End If
            Next

            ' When VerBancos is False, the SERIE value of the Convenio configuration is read with
            ' "R"; a Nothing or blank result adds no office item.
            If Not ProPublicas.VerBancos Then
                sNroSerie = String.Empty
                ProPublicas.Configuracao(Me, "Convenio", "SERIE", sNroSerie, ProPublicas.ConfiguracaoEnum.Convenio, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Online, "R")
                sNroSerie = If(sNroSerie, "").Trim
                If sNroSerie <> String.Empty Then
                    ComboBoxNroSerie.Items.Add(sNroSerie.PadLeft(3) & " - " & "Escritório/NFe Avulsas".PadRight(100) & (Chr(9) & "(O)"))
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormNfeEventos_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub LimpaTela()
        Try

            Me.JustificativaTextBox.Text = String.Empty
            Me.CorrecaoTextBox.Text = String.Empty

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LimpaTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Returns False at the first missing field after showing a message and focusing that control.
    ''' Justification and correction are required only while their boxes are enabled, so this
    ''' depends on the enabling done in EventoComboBox_SelectedIndexChanged.
    ''' </summary>
    Private Function Validacao() As Boolean
        Try

            Validacao = False

            If Me.NotaTextBox.Text.Trim = String.Empty Then
                MessageBox.Show(Me, "Por Favor Informe o Número da Nota .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Me.NotaTextBox.Select()
                Exit Function
            End If

            If Me.EventoComboBox.Text.Trim = String.Empty Then
                MessageBox.Show(Me, "Por Favor Informe o Evento .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Me.EventoComboBox.Select()
                Exit Function
            End If

            If Me.JustificativaTextBox.Enabled Then
                If Me.JustificativaTextBox.Text.Trim = String.Empty Then
                    MessageBox.Show(Me, "Por Favor Informe a Justificativa .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Me.JustificativaTextBox.Select()
                    Exit Function
                End If
            End If

            If Me.CorrecaoTextBox.Enabled Then
                If Me.CorrecaoTextBox.Text.Trim = String.Empty Then
                    MessageBox.Show(Me, "Por Favor Informe a Correção .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Me.CorrecaoTextBox.Select()
                    Exit Function
                End If
            End If

            Validacao = True

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Validacao", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Validacao = False
        End Try
    End Function
    Private Sub FormNfeEventos_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try

            ' F9 closes and F12 sends, the same as clicking the matching buttons.
            Select Case e.KeyValue
                Case Keys.F9
                    F9Button_Click(sender, New System.EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New System.EventArgs)
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormNfeEventos_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub Enter_KeyDown(sender As Object, e As KeyEventArgs) Handles NotaTextBox.KeyDown, _
                                                                                ComboBoxNroSerie.KeyDown, EventoComboBox.KeyDown, JustificativaTextBox.KeyDown, CorrecaoTextBox.KeyDown
        Try

            ' Enter (key code 13) is swallowed; in the text boxes it sends at once, in the event
            ' combo it sends only when the chosen event needs no text, and anywhere else it moves
            ' focus to the next control.
            Select Case e.KeyValue
                Case 13
                    e.Handled = True
                    Dim oControl As Control = Me.ActiveControl
                    e.SuppressKeyPress = True
                    If oControl Is CorrecaoTextBox OrElse oControl Is JustificativaTextBox Then
                        Me.F12Button.Select()
                        ' Passing Nothing as the event args is harmless because F12Button_Click
                        ' does not read them.
                        F12Button_Click(sender, Nothing)
                        Exit Sub
                    End If
                    If oControl Is EventoComboBox AndAlso Not Me.CorrecaoTextBox.Enabled AndAlso Not Me.JustificativaTextBox.Enabled Then
                        Me.F12Button.Select()
                        F12Button_Click(sender, Nothing)
                    Else
                        Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                    End If
            End Select

        Catch ex As Exception

        End Try
    End Sub
    Private Sub JustificativaTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles JustificativaTextBox.KeyPress, CorrecaoTextBox.KeyPress
        ' Enter is swallowed so it never adds a line to the correction or justification text.
        If e.KeyChar = ChrW(13) Then
            ' Tecla Enter
            e.Handled = True
            Return
        ElseIf Asc(e.KeyChar) > 96 AndAlso _
                Asc(e.KeyChar) < 123 Then
            ' Lowercase ASCII letters (codes 97 to 122) are shifted by 32 to uppercase, so "a"
            ' (97) becomes "A" (65).
            e.KeyChar = ChrW(Asc(e.KeyChar) - 32)
            Return
        ElseIf Asc(e.KeyChar) > 123 Then
            'Tratamento para letra Ç
            Dim Tecla As String = e.KeyChar.ToString
            If Tecla <> String.Empty Then
                ' Characters above code 123, such as accented letters and "ç", go through
                ' SemAcento and ToUpper, and the first character of the result replaces the typed
                ' key; an empty result leaves the key unchanged.
                Tecla = objSTR.SemAcento(Tecla).ToUpper
            End If
            If Tecla <> String.Empty Then
                Try
                    e.KeyChar = Tecla.Chars(0)
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub
    Private Sub NotaTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles NotaTextBox.KeyPress
        Try
            ' Only digits, backspace (8) and "." (46) reach the note number box; every other key
            ' is dropped.
            If Not Char.IsDigit(e.KeyChar) AndAlso Convert.ToInt32(e.KeyChar) <> 8 AndAlso Convert.ToInt32(e.KeyChar) <> 46 Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro NotaTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
