' Handles keyboard navigation and shortcuts on the cash-position form, and builds text blocks for
' a SAT printer. MontaExtratoSat appends one section per payment means to a shared string array,
' adds per-type totals to ByRef accumulators and changes the signs of outgoing rows inside the
' DataRows themselves. ImpSangriaSAT builds a 15-line non-fiscal cash-movement receipt and passes
' it to ClassSAT.SAT.Sangria through a printer object built from the terminal row in _drTerminal.
' The key handlers move focus along a fixed chain, run button handlers from function keys, and
' open links on Alt+letter using the _bAlt flag. Terminal validation reloads _drTerminal only
' while _bVerEcf is set.
Imports ClassSAT.SAT
Imports ClassSAT.SAT_CFe

Partial Public Class FormPosicaoPix
    Inherits System.Windows.Forms.Form

    Enum Perfil
        VendaSemEcf = 1
    End Enum

    ''' <summary>
    ''' Codes compared with the stored COD_MEIO_PAGAMENTO column, so each value must match the code
    ''' kept in the data.
    ''' </summary>
    Enum MeioPagamento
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
        Pix = 12
    End Enum

    ''' <summary>
    ''' Appends a header line with the payment-means name padded to 45, then one line per row, then
    ''' a Total line. The section total adds every row's value after its sign change, except
    ''' cancellation rows. Example: sale 100, withdrawal 30, cancellation 10 give dTotalVENDA 100,
    ''' dTotalSAIDA 30, dTotalCANCEL 10 and a section total of 100 - 30 = 70, which is added to
    ''' dTotalGeral.
    ''' </summary>
    Private Sub MontaExtratoSat(drMeioVda() As DataRow, sDscMeioPgt As String, ByRef dTotalGeral As Decimal, ByRef dTotalCANCEL As Decimal, ByRef dTotalDEVOL As Decimal, ByRef dTotalENTR As Decimal, ByRef dTotalSAIDA As Decimal, ByRef dTotalVENDA As Decimal, ByRef dTotalQUITACAO As Decimal, ByRef sTextoSat() As String)
        Dim dTotal As Decimal = 0
        Try
            Dim dr_mov As DataRow
            If drMeioVda.Count > 0 Then
                ' Grows the array by one slot and fills the new last element. The caller must pass
                ' an existing array, which may be empty, because Count is read on it.
                ReDim Preserve sTextoSat(sTextoSat.Count)
                sTextoSat(sTextoSat.Count - 1) = Auxiliares.Publicas.objSTR.PadR(sDscMeioPgt, 45, " ")
                If drMeioVda.Count > 0 Then
                    For i As Integer = 0 To drMeioVda.Count - 1
                        dr_mov = drMeioVda(i)
                        ' Matches the trimmed, upper-cased description against the shared texts. A
                        ' row that matches none of them is still printed and counted in the
                        ' section total, but in no per-type total.
                        Select Case dr_mov("DSC_MOVCAIXA").ToString.Trim.ToUpper
                            Case Is = sDevolucao
                                dTotalDEVOL += dr_mov("VLR_MOVCAIXA")
                                ' The negation is written back into the DataRow, so the source
                                ' table changes. A second pass over the same rows would see these
                                ' values already negative.
                                dr_mov("VLR_MOVCAIXA") = -dr_mov("VLR_MOVCAIXA")
                            Case Is = sCancelamento
                                dTotalCANCEL += dr_mov("VLR_MOVCAIXA")
                                dr_mov("VLR_MOVCAIXA") = -dr_mov("VLR_MOVCAIXA")
                            Case Is = sEntrada
                                dTotalENTR += dr_mov("VLR_MOVCAIXA")
                            Case Is = sQuitacao
                                dTotalQUITACAO += dr_mov("VLR_MOVCAIXA")
                            Case Is = sSaida
                                dTotalSAIDA += dr_mov("VLR_MOVCAIXA")
                                dr_mov("VLR_MOVCAIXA") = -dr_mov("VLR_MOVCAIXA")
                            Case Is = sVenda
                                ' For card or TEF sales that have a bank name, the printed
                                ' description becomes the bank name, and this change also stays in
                                ' the row.
                                If dr_mov("DSC_BANCO").ToString.Trim <> String.Empty AndAlso (dr_mov("COD_MEIO_PAGAMENTO") = MeioPagamento.Cartao OrElse dr_mov("COD_MEIO_PAGAMENTO") = MeioPagamento.TEF) Then
                                    dr_mov("DSC_MOVCAIXA") = dr_mov("DSC_BANCO").ToString.Trim
                                End If
                                dTotalVENDA += dr_mov("VLR_MOVCAIXA")
                        End Select
                        ReDim Preserve sTextoSat(sTextoSat.Count)
                        ' Line layout: description dot-padded to 19, a colon, the value
                        ' right-aligned in 20, and the movement number in parentheses
                        ' right-aligned in 5. That is 45 characters, the same width as the header.
                        sTextoSat(sTextoSat.Count - 1) = Auxiliares.Publicas.objSTR.PadR(dr_mov("DSC_MOVCAIXA").ToString.Trim, 19, ".") & ":" & Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(CStr(dr_mov("VLR_MOVCAIXA")), Almevik.ProPublicas.iCasasVlr, True), 20, " ") & Auxiliares.Publicas.objSTR.PadL("(" & dr_mov("NRO_MOVCAIXA") & ")", 5, " ")
                        ' Cancellations still add to dTotalCANCEL but stay out of the section
                        ' total. Sale rows renamed to a bank name are still counted here.
                        If dr_mov("DSC_MOVCAIXA").ToString.Trim.ToUpper <> sCancelamento Then
                            dTotal += dr_mov("VLR_MOVCAIXA")
                        End If
                    Next
                    ReDim Preserve sTextoSat(sTextoSat.Count)
                    ' The total line is 19 + 1 + 25 = 45 characters, which lines up with the value
                    ' column and the number column above.
                    sTextoSat(sTextoSat.Count - 1) = Auxiliares.Publicas.objSTR.PadR("Total", 19, ".") & ":" & Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(CStr(dTotal), Almevik.ProPublicas.iCasasVlr, True), 25, " ")
                    dTotalGeral += dTotal
                End If
            End If
        Catch ex As Exception
            ' Lines and totals added before the error stay in the array and the accumulators.
            MessageBox.Show(Me, ex.Message, "Erro MontaExtratoSat", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the result of ClassSAT.SAT.Sangria, or False if anything throws. Port and terminal
    ''' settings come from _drTerminal, so a valid terminal must be loaded before this runs.
    ''' </summary>
    Private Function ImpSangriaSAT(strCaixa As Almevik.ClassEstrutura.TB_CAIXA, sData As String, sEspecie As String) As Boolean
        Dim ret As Boolean = False
        Dim ImpressoraSwEmula As ImpressoraSat
        Dim sTextoSat() As String = Nothing
        Try
            'preenchendo a classe de impressora fiscal
            ImpressoraSwEmula = New ImpressoraSat
            ImpressoraSwEmula.sTerminal = _drTerminal("COD_TERMINAL").ToString.Trim
            ImpressoraSwEmula.sPorta = _drTerminal("IDE_PORTA").ToString.Trim
            ' The port configuration is the element RetString returns for position 1 of
            ' DSC_AUXILIAR split on ';', with a ';' appended.
            ImpressoraSwEmula.sPortaCfg = Auxiliares.Publicas.objSTR.RetString(_drTerminal("DSC_AUXILIAR").ToString.Trim, ";", 1) & ";"
            ' ReDim Preserve on a Nothing array allocates exactly 15 lines, indexes 0 to 14.
            ReDim Preserve sTextoSat(0 To 14)
            sTextoSat(0) = Auxiliares.Publicas.objSTR.PadC(Auxiliares.Publicas.drEmpresa("DSC_RAZAO_SOCIAL").ToString.Trim, 45, " ")
            sTextoSat(1) = Auxiliares.Publicas.objSTR.PadC(Auxiliares.Publicas.drEmpresa("DSC_FANTASIA").ToString.Trim, 45, " ")
            sTextoSat(2) = Auxiliares.Publicas.objSTR.PadC(Auxiliares.Publicas.drEmpresa("DSC_ENDERECO").ToString.Trim & ", " & Auxiliares.Publicas.drEmpresa("NRO_IMOVEL").ToString.Trim & " " & Auxiliares.Publicas.drEmpresa("DSC_COMPLEMENTO").ToString.Trim, 45, " ")
            sTextoSat(3) = Auxiliares.Publicas.objSTR.PadC(Auxiliares.Publicas.drEmpresa("DSC_MUNICIPIO").ToString.Trim & "/" & Auxiliares.Publicas.drEmpresa("UF").ToString.Trim, 45, " ")
            sTextoSat(4) = Auxiliares.Publicas.objSTR.PadC("CNPJ:" & Auxiliares.Publicas.drEmpresa("NRO_CNPJ").ToString.Trim & " IE:" & Auxiliares.Publicas.drEmpresa("DSC_INSCRICAO_ESTADUAL").ToString.Trim, 45, " ")
            sTextoSat(5) = Auxiliares.Publicas.objSTR.PadC("-", 45, "-")
            sTextoSat(6) = Auxiliares.Publicas.objSTR.PadC("** NAO E DOCUMENTO FISCAL **", 45, " ")
            ' Only type "E" prints ENTRADA; any other movement type prints SAIDA.
            If strCaixa.sTIPO_MOVCAIXA = "E" Then
                sTextoSat(7) = Auxiliares.Publicas.objSTR.PadC("** ENTRADA **", 45, " ")
            Else
                sTextoSat(7) = Auxiliares.Publicas.objSTR.PadC("** SAIDA **", 45, " ")
            End If
            sTextoSat(8) = String.Empty
            sTextoSat(9) = "Especie    : " & sEspecie
            sTextoSat(10) = "Valor      : " & Auxiliares.Publicas.objAUX.FormatDec(CStr(strCaixa.dVLR_MOVCAIXA), Almevik.ProPublicas.iCasasVlr, True)
            sTextoSat(11) = "Data/Hora  : " & sData
            sTextoSat(12) = "Caixa      : " & _drCaixa("COD_USUARIO_SISTEMA") & " - " & _drCaixa("DSC_USUARIO_SISTEMA")
            sTextoSat(13) = "Obs        : " & strCaixa.sDSC_MOVCAIXA
            sTextoSat(14) = Auxiliares.Publicas.objSTR.PadC("-", 45, "-")
            ' The _oMsg display is closed before the drawer opens and printing starts.
            Auxiliares.Auxiliar.FechaShow(_oMsg)
            ' The cash drawer is opened through the printer only when the cashier's drawer setting
            ' is IMPRESSORA, and before the receipt is sent.
            If _drCaixa("DSC_GAVETAS").ToString.ToUpper.Trim = "IMPRESSORA" Then
                AbrirGaveta(Me, ImpressoraSwEmula)
            End If
            ret = ClassSAT.SAT.Sangria(Me, ImpressoraSwEmula, sTextoSat)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ImpSangriaSAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Records an occurrence of type "K" with the store code, the user and the company's
            ' billing date, over the command's connection.
            Conexao.Util.Registra_Ocor("Erro na Tentativa de Gravar Informações de sangria SAT !" & vbCrLf & ex.Message, _oData.DToS(CDate(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"))), Almevik.ProPublicas.sCodLoja, "K", Almevik.ProPublicas.sCodLoja, Almevik.ProPublicas.sUser, _oComando.Connection)
            ret = False
        End Try
        Return ret
    End Function

    Private Sub DescontoMaxTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles DescontoMaxTextBox.KeyPress
        Try
            ' Filters each keystroke so the discount box accepts only a value with 2 decimal
            ' places.
            Auxiliares.FormatVal.Valor(e, DescontoMaxTextBox, False, 2)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DescontoMaxTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enter (key value 13) moves focus along a fixed chain: Dinheiro, Cheque, Cartao, CartaoOn,
    ''' ContaCorrente, Outros, Pix, Terminal, then DescontoMax, Desconto, Vendedor, SimQtd. The
    ''' chain skips DescontoMax when it is disabled and SimImp when it is hidden, and goes to
    ''' F12Button instead.
    ''' </summary>
    Private Sub Enter_KeyDown(sender As Object, e As KeyEventArgs) Handles DinheiroCheckBox.KeyDown, ChequeCheckBox.KeyDown, CartaoCheckBox.KeyDown, CartaoOnCheckBox.KeyDown, OutrosCheckBox.KeyDown, TerminalTextBox.KeyDown, DescontoMaxTextBox.KeyDown, DescontoCheckBox.KeyDown, VendedorCheckBox.KeyDown, SimQtdRadioButton.KeyDown, NaoQtdRadioButton.KeyDown, ContaCorrenteCheckBox.KeyDown, PixCheckBox.KeyDown
        Try
            If e.KeyValue = 13 Then
                ' Dispatch uses the late-bound control Name in upper case, so renaming a control
                ' in the designer silently removes it from the chain.
                Select Case sender.name.ToString.ToUpper
                    Case Is = "CARTAOCHECKBOX" : CartaoOnCheckBox.Select()
                    Case Is = "CARTAOONCHECKBOX" : ContaCorrenteCheckBox.Select()
                    Case Is = "CHEQUECHECKBOX" : CartaoCheckBox.Select()
                    Case Is = "CONTACORRENTECHECKBOX" : OutrosCheckBox.Select()
                    Case Is = "DESCONTOCHECKBOX" : VendedorCheckBox.Select()
                    Case Is = "DESCONTOMAXTEXTBOX" : DescontoCheckBox.Select()
                    Case Is = "DINHEIROCHECKBOX" : ChequeCheckBox.Select()
                    Case Is = "OUTROSCHECKBOX" : PixCheckBox.Select()
                    Case Is = "PIXCHECKBOX" : TerminalTextBox.Select() : TerminalTextBox.SelectAll()
                    Case Is = "TERMINALTEXTBOX" : If DescontoMaxTextBox.Enabled Then
                            DescontoMaxTextBox.Select()
                            DescontoMaxTextBox.SelectAll()
                        Else
                            F12Button.Select()
                        End If
                    Case Is = "VENDEDORCHECKBOX" : SimQtdRadioButton.Select()
                    Case Is = "SIMQTDRADIOBUTTON", "NAOQTDRADIOBUTTON" : If SimImpRadioButton.Visible Then
                            SimImpRadioButton.Select()
                        Else
                            F12Button.Select()
                        End If
                    Case Is = "SIMIMPRADIOBUTTON", "NAOIMPRADIOBUTTON" : F12Button.Select()
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Enter_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Alt sets _bAlt, and the next handled letter opens its link only if the flag is set. Every
    ''' handled key clears the flag, so a letter works only when no other handled key came between
    ''' it and Alt. Keys that are not handled leave the flag unchanged.
    ''' </summary>
    Private Sub FormPosicao_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Link_LinkClicked receives this Nothing value as its event args, so that handler must not
        ' rely on them.
        Dim ex As System.Windows.Forms.LinkLabelLinkClickedEventArgs = Nothing
        Try
            Select Case e.KeyCode
                Case 18 'alt
                    _bAlt = True
                Case 65 'letra a
                    If _bAlt Then
                        Link_LinkClicked(ContaCorrenteLink, ex)
                    End If
                    _bAlt = False
                Case 67 'letra c
                    If _bAlt Then
                        Link_LinkClicked(CartaoLink, ex)
                    End If
                    _bAlt = False
                Case 68 'letra d
                    If _bAlt Then
                        Link_LinkClicked(DinheiroLink, ex)
                    End If
                    _bAlt = False
                Case 69 'letra E
                    If _bAlt Then
                        Link_LinkClicked(ClienteLink, ex)
                    End If
                    _bAlt = False
                Case 70 'letra f
                    If _bAlt Then
                        Link_LinkClicked(CartaoTEFLink, ex)
                    End If
                    _bAlt = False
                Case 113 'F2 
                    ' F2 to F8 first select their button, so focus sits on it, and then call its
                    ' Click handler directly.
                    F2Button.Select()
                    F2Button_Click(sender, New System.EventArgs)
                    _bAlt = False
                Case 114 'F3 
                    F3Button.Select()
                    F3Button_Click(sender, New System.EventArgs)
                    _bAlt = False
                Case 115 'F4 
                    F4Button.Select()
                    F4Button_Click(sender, New System.EventArgs)
                    _bAlt = False
                Case 116 'F5
                    F5Button.Select()
                    F5Button_Click(sender, New System.EventArgs)
                    _bAlt = False
                Case 117 'F6
                    F6Button.Select()
                    F6Button_Click(sender, New System.EventArgs)
                    _bAlt = False
                Case 118 'F7
                    F7Button.Select()
                    F7Button_Click(sender, New System.EventArgs)
                    _bAlt = False
                Case 119 'F8
                    F8Button.Select()
                    F8Button_Click(sender, New System.EventArgs)
                    _bAlt = False
                Case 120 'F9
                    ' F9 clears _bVerEcf before calling its handler. This turns off the terminal
                    ' check in TerminalTextBox_Validated until something sets the flag again.
                    _bVerEcf = False
                    F9Button_Click(sender, New System.EventArgs)
                    _bAlt = False
                ' F12 calls its handler without selecting the button first.
                Case 123 'F12
                    F12Button_Click(sender, New System.EventArgs)
                    _bAlt = False
                Case 72 'letra h
                    If _bAlt Then
                        Link_LinkClicked(ChequeLink, ex)
                    End If
                    _bAlt = False
                Case 76 'letra l
                    If _bAlt Then
                        Link_LinkClicked(TotalLink, ex)
                    End If
                    _bAlt = False
                Case 78 'letra n
                    If _bAlt Then
                        Link_LinkClicked(ConvenioLink, ex)
                    End If
                    _bAlt = False
                Case 79 'letra o
                    If _bAlt Then
                        Link_LinkClicked(OutrosLink, ex)
                    End If
                    _bAlt = False
                Case 84 'letra t
                    If _bAlt Then
                        ' Alt+T enables the terminal box if it is disabled, then focuses it and
                        ' selects all its text for overwriting.
                        If Not TerminalTextBox.Enabled Then
                            TerminalTextBox.Enabled = True
                        End If
                        TerminalTextBox.Focus()
                        TerminalTextBox.Select()
                        TerminalTextBox.SelectAll()
                    End If
                    _bAlt = False
            End Select
        Catch ex1 As Exception
            MessageBox.Show(Me, ex1.Message, "Erro FormPosicao_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Empty text becomes 0 and values above 100 become 100; the result is then formatted to 2
    ''' decimals. Example: "150" becomes 100 before formatting. Non-numeric text makes
    ''' Convert.ToDecimal throw, and the error is shown.
    ''' </summary>
    Private Sub DescontoMaxTextBox_Validated(sender As Object, e As EventArgs) Handles DescontoMaxTextBox.Validated
        Try
            If Trim(DescontoMaxTextBox.Text) = String.Empty Then
                DescontoMaxTextBox.Text = CStr(0)
            ElseIf Convert.ToDecimal(DescontoMaxTextBox.Text) > 100 Then
                DescontoMaxTextBox.Text = CStr(100)
            End If
            DescontoMaxTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec(DescontoMaxTextBox.Text, 2, True)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DescontoMaxTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Runs only while _bVerEcf is set, the box is enabled and the text is not blank. A valid
    ''' terminal fills the form through PreencheTerminal; an invalid one shows a message, clears the
    ''' box and returns focus to it.
    ''' </summary>
    Private Sub TerminalTextBox_Validated(sender As Object, e As EventArgs) Handles TerminalTextBox.Validated
        Dim bFoco As Boolean = False
        Try
            'valida o Terminal se .enabled
            If _bVerEcf Then
                If TerminalTextBox.Enabled Then
                    If TerminalTextBox.Text.Trim <> String.Empty Then
                        ' _drTerminal is cleared first, so a failed lookup leaves Nothing instead
                        ' of the previous terminal. ImpSangriaSAT reads this field.
                        _drTerminal = Nothing
                        _drTerminal = PegaTerminal(Trim(TerminalTextBox.Text))
                        If Not _drTerminal Is Nothing Then
                            If TerminalTextBox.Focused Then
                                ' After a valid terminal, focus comes back to the box only if it
                                ' had focus and the discount box is disabled.
                                bFoco = Not DescontoMaxTextBox.Enabled
                            End If
                            PreencheTerminal(_drTerminal)
                        Else
                            MessageBox.Show(Me, "Número de Terminal Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            TerminalTextBox.Text = String.Empty
                            bFoco = True
                        End If
                        If bFoco Then
                            ' BeginInvoke delays Select until the current focus change ends, so
                            ' the focus move that triggered validation does not override it.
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
