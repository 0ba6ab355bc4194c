' Builds 45-column text for the SAT printer and handles keyboard navigation and field validation
' on FormPosicao. MontaExtratoSat adds one block per group of rows to a line array owned by the
' caller and adds into totals passed ByRef, so the caller keeps the same accumulators and array
' across calls. ImpSangriaSAT builds a 15-line slip from drEmpresa, _drCaixa and the terminal row
' and sends it through ClassSAT.SAT.Sangria. Key handlers move focus along a fixed chain of
' controls and map Alt+letter and function keys to link and button handlers, using _bAlt across
' KeyDown events. TerminalTextBox_Validated reloads _drTerminal, which ImpSangriaSAT reads for its
' port settings.
Imports Conexao.Util
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Auxiliares.Auxiliar
Imports TorneRia
Imports Almevik
Imports Almevik.ProPublicas
Imports Administracao
Imports ClassSAT.SAT
Imports Quitacao
Imports Entregas

Partial Public Class FormPosicao
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' In this file, only Cartao and TEF are compared against COD_MEIO_PAGAMENTO, to decide whether
    ''' a sale line shows DSC_BANCO.
    ''' </summary>
    Public Enum MeioPagamento
        Dinheiro = 1
        Cheque = 2
        Cartao = 3
        Prazo = 4
        Outros = 5
        TEF = 6
        Cheque_Consulta = 7
        Normal = 8
        Conta_Corrente = 9
        Convenio = 10
        Crediario = 11
    End Enum

    Public Enum Perfil
        VendaSemEcf = 1
    End Enum

    ''' <summary>
    ''' Each row is printed, and its value is added to one accumulator picked by DSC_MOVCAIXA.
    ''' Example: Venda 100, Saida 30 and Cancelamento 10 give dTotalVENDA 100, dTotalSAIDA 30 and
    ''' dTotalCANCEL 10. The lines show 100, -30 and -10. The footer is 70, because cancellations
    ''' are left out, and dTotalGeral grows by 70. Devolution, cancellation and exit rows are
    ''' negated inside the caller's DataRow, so running it twice on the same rows flips their signs
    ''' back.
    ''' </summary>
    Private Sub MontaExtratoSat(ByVal drMeioVda() As DataRow, ByVal sDscMeioPgt As String, ByRef dTotalGeral As Decimal, ByRef dTotalCANCEL As Decimal, ByRef dTotalDEVOL As Decimal, ByRef dTotalENTR As Decimal, ByRef dTotalSAIDA As Decimal, ByRef dTotalVENDA As Decimal, ByRef dTotalQUITACAO As Decimal, ByRef sTextoSat() As String)
        Dim dRodapeMeio As Decimal = 0
        Try
            ' An empty group adds no header and no footer, and leaves every total untouched.
            ' sTextoSat must already be an array, possibly empty, because its Count is read before
            ' resizing.
            If drMeioVda.Count > 0 Then
                Array.Resize(sTextoSat, sTextoSat.Count + 1)
                sTextoSat(sTextoSat.Count - 1) = objSTR.PadR(sDscMeioPgt, 45, " ")

                If drMeioVda.Count > 0 Then

                    For i As Integer = 0 To drMeioVda.Count - 1
                        Dim drRow As DataRow = drMeioVda(i)

                        ' Matching uses the trimmed, upper-case text. A row that matches none of
                        ' the s* values is still printed and counted in the footer, but goes into
                        ' no separate total.
                        Select Case drRow("DSC_MOVCAIXA").ToString.Trim.ToUpper
                            Case sDevolucao
                                ' Each accumulator takes the value before it is negated, so the
                                ' totals hold positive amounts while the printed line shows a
                                ' negative one.
                                dTotalDEVOL += drRow("VLR_MOVCAIXA")
                                drRow("VLR_MOVCAIXA") = -drRow("VLR_MOVCAIXA")

                            Case sCancelamento
                                dTotalCANCEL += drRow("VLR_MOVCAIXA")
                                drRow("VLR_MOVCAIXA") = -drRow("VLR_MOVCAIXA")

                            Case sEntrada
                                dTotalENTR += drRow("VLR_MOVCAIXA")

                            Case sQuitacao
                                dTotalQUITACAO += drRow("VLR_MOVCAIXA")

                            Case sSaida
                                dTotalSAIDA += drRow("VLR_MOVCAIXA")
                                drRow("VLR_MOVCAIXA") = -drRow("VLR_MOVCAIXA")

                            Case sVenda
                                ' For card or TEF sales with a non-empty DSC_BANCO, the row's own
                                ' DSC_MOVCAIXA is overwritten, so the printed label becomes the
                                ' bank text.
                                If CBool(drRow("DSC_BANCO").ToString.Trim <> String.Empty AndAlso (drRow("COD_MEIO_PAGAMENTO") = MeioPagamento.Cartao OrElse drRow("COD_MEIO_PAGAMENTO") = MeioPagamento.TEF)) Then
                                    drRow("DSC_MOVCAIXA") = drRow("DSC_BANCO").ToString.Trim
                                End If
                                dTotalVENDA += drRow("VLR_MOVCAIXA")
                        End Select

                        Array.Resize(sTextoSat, sTextoSat.Count + 1)
                        ' The widths 19 + 1 + 20 + 5 add up to the 45 columns used by the header:
                        ' dotted label, colon, right-aligned value, then NRO_MOVCAIXA in
                        ' parentheses.
                        sTextoSat(sTextoSat.Count - 1) = objSTR.PadR(drRow("DSC_MOVCAIXA").ToString.Trim, 19, ".") & ":" _
                                      & objSTR.PadL(objAUX.FormatDec(drRow("VLR_MOVCAIXA"), iCasasVlr, True), 20, " ") & _
                                      objSTR.PadL("(" & drRow("NRO_MOVCAIXA") & ")", 5, " ")

                        ' DSC_MOVCAIXA is read again after any bank replacement. Cancelled rows
                        ' stay on paper but are left out of the group footer.
                        If drRow("DSC_MOVCAIXA").ToString.Trim.ToUpper <> sCancelamento Then
                            dRodapeMeio += drRow("VLR_MOVCAIXA")
                        End If
                    Next

                    Array.Resize(sTextoSat, sTextoSat.Count + 1)
                    ' The value width here is 25, so the footer value ends in the same column as
                    ' the 20 + 5 columns of the detail lines.
                    sTextoSat(sTextoSat.Count - 1) = objSTR.PadR("Total", 19, ".") & ":" & objSTR.PadL(objAUX.FormatDec(dRodapeMeio, iCasasVlr, True), 25, " ")

                    dTotalGeral += dRodapeMeio

                End If

            End If
        Catch ex As Exception
            ' On an error, lines already added to sTextoSat and amounts already added to the
            ' totals stay as they are.
            MessageBox.Show(Me, ex.Message, "Erro MontaExtratoSat", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the result of ClassSAT.SAT.Sangria, or False when any step throws. _drTerminal must
    ''' already hold a terminal row, because its fields are read first.
    ''' </summary>
    Private Function ImpSangriaSAT(ByVal strCaixa As Almevik.ClassEstrutura.TB_CAIXA, ByVal sData As String, ByVal sEspecie As String) As Boolean
        Dim bOK As Boolean = False
        Dim sTexto() As String = Nothing

        Try
            Dim objImpresoraSat As New ImpressoraSat
            objImpresoraSat.sTerminal = _drTerminal.Item("COD_TERMINAL").ToString.Trim
            objImpresoraSat.sPorta = _drTerminal.Item("IDE_PORTA").ToString.Trim


            ' Keeps only what objSTR.RetString returns from DSC_AUXILIAR for separator ";" and
            ' index 1, then adds a ";" back at the end.
            objImpresoraSat.sPortaCfg = objSTR.RetString(_drTerminal.Item("DSC_AUXILIAR").ToString.Trim, ";", 1) & ";"


            ' The slip always has exactly 15 lines, and each index from 0 to 14 is set below.
            Array.Resize(sTexto, 15)
            sTexto(0) = objSTR.PadC(Auxiliares.Publicas.drEmpresa.Item("DSC_RAZAO_SOCIAL").ToString.Trim, 45, " ")
            sTexto(1) = objSTR.PadC(Auxiliares.Publicas.drEmpresa.Item("DSC_FANTASIA").ToString.Trim, 45, " ")
            sTexto(2) = objSTR.PadC(Auxiliares.Publicas.drEmpresa.Item("DSC_ENDERECO").ToString.Trim & ", " & Auxiliares.Publicas.drEmpresa.Item("NRO_IMOVEL").ToString.Trim & " " & Auxiliares.Publicas.drEmpresa.Item("DSC_COMPLEMENTO").ToString.Trim, 45, " ")
            sTexto(3) = objSTR.PadC(Auxiliares.Publicas.drEmpresa.Item("DSC_MUNICIPIO").ToString.Trim & "/" & Auxiliares.Publicas.drEmpresa.Item("UF").ToString.Trim, 45, " ")
            sTexto(4) = objSTR.PadC("CNPJ:" & Auxiliares.Publicas.drEmpresa.Item("NRO_CNPJ").ToString.Trim & " IE:" & Auxiliares.Publicas.drEmpresa.Item("DSC_INSCRICAO_ESTADUAL").ToString.Trim, 45, " ")
            sTexto(5) = objSTR.PadC("-", 45, "-")
            sTexto(6) = objSTR.PadC("** NAO E DOCUMENTO FISCAL **", 45, " ")


            ' Any sTIPO_MOVCAIXA other than "E", including an empty one, prints the SAIDA heading.
            If strCaixa.sTIPO_MOVCAIXA = "E" Then
                sTexto(7) = objSTR.PadC("** ENTRADA **", 45, " ")
            Else
                sTexto(7) = objSTR.PadC("** SAIDA **", 45, " ")
            End If

            sTexto(8) = String.Empty
            sTexto(9) = "Especie    : " & sEspecie
            sTexto(10) = "Valor      : " & objAUX.FormatDec(strCaixa.dVLR_MOVCAIXA, iCasasVlr, True)
            sTexto(11) = "Data/Hora  : " & sData
            sTexto(12) = "Caixa      : " & _drCaixa.Item("COD_USUARIO_SISTEMA") & " - " & _drCaixa.Item("DSC_USUARIO_SISTEMA")
            sTexto(13) = "Obs        : " & strCaixa.sDSC_MOVCAIXA
            sTexto(14) = objSTR.PadC("-", 45, "-")

            FechaShow(_oMsg)

            ' The drawer is opened through the printer only when DSC_GAVETAS is "IMPRESSORA",
            ' ignoring case and spaces. This happens before printing, so a failed print still
            ' leaves the drawer opened.
            If _drCaixa.Item("DSC_GAVETAS").ToString.ToUpper.Trim = "IMPRESSORA" Then
                AbrirGaveta(Me, objImpresoraSat)
            End If

            bOK = ClassSAT.SAT.Sangria(Me, objImpresoraSat, sTexto)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ImpSangriaSAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Besides showing the message, the error is recorded through Registra_Ocor with
            ' DTA_FATURAMENTO formatted by _oData.DToS, code "K" and the current command
            ' connection.
            Registra_Ocor("Erro na Tentativa de Gravar Informações de sangria SAT !" & vbCrLf & ex.Message, _oData.DToS(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO")), sCodLoja, "K", sCodLoja, ProPublicas.sUser, _oComando.Connection)
            bOK = False
        End Try

        Return bOK
    End Function

    Private Sub DescontoMaxTextBox_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DescontoMaxTextBox.KeyPress
        Try
            ' Each keystroke is passed to FormatVal.Valor, which works on this box with 2 decimal
            ' places.
            FormatVal.Valor(e, DescontoMaxTextBox, False, 2)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DescontoMaxTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus along a fixed chain: Dinheiro, Cheque, Cartao, CartaoOn, ContaCorrente,
    ''' Outros, Terminal, DescontoMax, Desconto, Vendedor, the quantity radio buttons, then SimImp
    ''' or F12Button.
    ''' </summary>
    Private Sub Enter_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DinheiroCheckBox.KeyDown, ChequeCheckBox.KeyDown, CartaoCheckBox.KeyDown, CartaoOnCheckBox.KeyDown, OutrosCheckBox.KeyDown, TerminalTextBox.KeyDown, DescontoMaxTextBox.KeyDown, DescontoCheckBox.KeyDown, VendedorCheckBox.KeyDown, SimQtdRadioButton.KeyDown, NaoQtdRadioButton.KeyDown, ContaCorrenteCheckBox.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                ' The target is chosen by the sender's Name, read through late binding and
                ' upper-cased. Renaming a control in the designer silently drops it from the
                ' chain.
                Select Case sender.name.ToString.ToUpper
                    Case "CARTAOCHECKBOX"
                        CartaoOnCheckBox.Select()
                    Case "CARTAOONCHECKBOX"
                        ContaCorrenteCheckBox.Select()
                    Case "CHEQUECHECKBOX"
                        CartaoCheckBox.Select()
                    Case "CONTACORRENTECHECKBOX"
                        OutrosCheckBox.Select()
                    Case "DESCONTOCHECKBOX"
                        VendedorCheckBox.Select()
                    Case "DESCONTOMAXTEXTBOX"
                        DescontoCheckBox.Select()
                    Case "DINHEIROCHECKBOX"
                        ChequeCheckBox.Select()
                    Case "OUTROSCHECKBOX"
                        TerminalTextBox.Select()
                        TerminalTextBox.SelectAll()
                    Case "TERMINALTEXTBOX"
                        ' A disabled DescontoMaxTextBox is skipped, and F12Button gets focus
                        ' instead.
                        If DescontoMaxTextBox.Enabled = True Then
                            DescontoMaxTextBox.Select()
                            DescontoMaxTextBox.SelectAll()
                        Else
                            F12Button.Select()
                        End If
                    Case "VENDEDORCHECKBOX"
                        SimQtdRadioButton.Select()
                    Case "SIMQTDRADIOBUTTON", "NAOQTDRADIOBUTTON"

                        ' The print-choice step is used only while SimImpRadioButton is visible.
                        ' Otherwise focus goes straight to F12Button.
                        If SimImpRadioButton.Visible = True Then
                            SimImpRadioButton.Select()
                        Else
                            F12Button.Select()
                        End If
                    Case "SIMIMPRADIOBUTTON", "NAOIMPRADIOBUTTON"
                        F12Button.Select()
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Enter_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Pressing Alt (Keys.Menu) sets _bAlt, and the next listed key clears it. Example: Alt then D
    ''' opens DinheiroLink, while D alone only clears the flag. Keys not listed here leave _bAlt as
    ''' it is, so Alt, then an unlisted key, then a letter still counts as Alt+letter.
    ''' </summary>
    Private Sub FormPosicao_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Menu
                    _bAlt = True
                Case Keys.A
                    If _bAlt Then
                        Link_LinkClicked(ContaCorrenteLink, Nothing)
                    End If
                    _bAlt = False
                Case Keys.C
                    If _bAlt Then
                        Link_LinkClicked(CartaoLink, Nothing)
                    End If
                    _bAlt = False
                Case Keys.D
                    If _bAlt Then
                        Link_LinkClicked(DinheiroLink, Nothing)
                    End If
                    _bAlt = False
                Case Keys.E
                    If _bAlt Then
                        Link_LinkClicked(ClienteLink, Nothing)
                    End If
                    _bAlt = False
                Case Keys.F
                    If _bAlt Then
                        Link_LinkClicked(CartaoTEFLink, Nothing)
                    End If
                    _bAlt = False
                Case Keys.F2
                    ' Function keys select their button before calling its handler, so focus moves
                    ' there as if it had been clicked. F9 and F12 skip this step.
                    F2Button.Select()
                    F2Button_Click(sender, New EventArgs)
                    _bAlt = False
                Case Keys.F3
                    F3Button.Select()
                    F3Button_Click(sender, New EventArgs)
                    _bAlt = False
                Case Keys.F4
                    F4Button.Select()
                    F4Button_Click(sender, New EventArgs)
                    _bAlt = False
                Case Keys.F5
                    F5Button.Select()
                    F5Button_Click(sender, New EventArgs)
                    _bAlt = False
                Case Keys.F6
                    F6Button.Select()
                    F6Button_Click(sender, New EventArgs)
                    _bAlt = False
                Case Keys.F7
                    F7Button.Select()
                    F7Button_Click(sender, New EventArgs)
                    _bAlt = False
                Case Keys.F8
                    F8Button.Select()
                    F8Button_Click(sender, New EventArgs)
                    _bAlt = False
                Case Keys.F9
                    ' Clearing _bVerEcf before F9Button_Click turns off the lookup in
                    ' TerminalTextBox_Validated until something sets it again.
                    _bVerEcf = False
                    F9Button_Click(sender, New EventArgs)
                    _bAlt = False
                Case Keys.F12
                    F12Button_Click(sender, New EventArgs)
                    _bAlt = False
                Case Keys.H
                    If _bAlt Then
                        Link_LinkClicked(ChequeLink, Nothing)
                    End If
                    _bAlt = False
                Case Keys.L
                    If _bAlt Then
                        Link_LinkClicked(TotalLink, Nothing)
                    End If
                    _bAlt = False

                Case Keys.N
                    If _bAlt Then
                        Link_LinkClicked(ConvenioLink, Nothing)
                    End If
                    _bAlt = False

                Case Keys.O
                    If _bAlt Then
                        Link_LinkClicked(OutrosLink, Nothing)
                    End If
                    _bAlt = False
                Case Keys.T
                    If _bAlt Then
                        ' Alt+T enables TerminalTextBox if needed, then focuses it and selects its
                        ' text so it can be retyped.
                        If Not TerminalTextBox.Enabled Then
                            TerminalTextBox.Enabled = True
                        End If
                        TerminalTextBox.Focus()
                        TerminalTextBox.Select()
                        TerminalTextBox.SelectAll()
                    End If
                    _bAlt = False
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPosicao_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' An empty value becomes 0. Values above 100 become 100, so 100.5 becomes 100.
    ''' The result is always reformatted to 2 decimals. Text that Convert.ToDecimal cannot parse
    ''' raises the error message and is left unchanged.
    ''' </summary>
    Private Sub DescontoMaxTextBox_Validated(sender As Object, e As System.EventArgs) Handles DescontoMaxTextBox.Validated
        Try
            If Trim(DescontoMaxTextBox.Text) = String.Empty Then
                DescontoMaxTextBox.Text = 0
            Else
                If Convert.ToDecimal(DescontoMaxTextBox.Text) > 100 Then
                    DescontoMaxTextBox.Text = 100
                End If
            End If
            DescontoMaxTextBox.Text = objAUX.FormatDec(DescontoMaxTextBox.Text, 2, True)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DescontoMaxTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Runs a lookup only when _bVerEcf is set, the box is enabled and the text is not blank. A
    ''' valid number loads the row through PreencheTerminal. An invalid one clears the box and sends
    ''' focus back to it.
    ''' </summary>
    Private Sub TerminalTextBox_Validated(sender As Object, e As System.EventArgs) Handles TerminalTextBox.Validated
        Dim bSelect As Boolean = False
        Try
            If _bVerEcf Then
                If TerminalTextBox.Enabled Then
                    If TerminalTextBox.Text.Trim <> String.Empty Then
                        ' _drTerminal is cleared first, so after a failed lookup it stays Nothing
                        ' rather than keeping the previous terminal. ImpSangriaSAT reads this
                        ' field.
                        _drTerminal = Nothing
                        _drTerminal = PegaTerminal(Trim(TerminalTextBox.Text))
                        If _drTerminal IsNot Nothing Then
                            ' After a valid lookup, focus is kept in the box only if it still has
                            ' focus and DescontoMaxTextBox is disabled.
                            If TerminalTextBox.Focused Then
                                bSelect = Not DescontoMaxTextBox.Enabled
                            End If
                            PreencheTerminal(_drTerminal)
                        Else
                            MessageBox.Show(Me, "Número de Terminal Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            TerminalTextBox.Text = String.Empty
                            bSelect = True
                        End If

                        If bSelect Then
                            ' BeginInvoke delays Select until the current focus change finishes,
                            ' so the change cannot move focus away again. SelectAll runs at once.
                            BeginInvoke(New MethodInvoker(AddressOf TerminalTextBox.Select))
                            TerminalTextBox.SelectAll()
                        End If

                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TerminalTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
