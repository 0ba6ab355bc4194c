' Keyboard handling for FormEcf. Enter moves focus along a fixed chain of fields, F9 and F12 run
' their button handlers, and KeyPress filters limit counter boxes to digits and value boxes to
' FormatVal.Valor's rules. The twelve Cod/Aliq/Vlr rows form a grid: Enter goes from Cod n to Aliq
' n to Vlr n, then to Cod n+1. Leaving an Aliq or Vlr box writes Aliq times Vlr over 100 into the
' ICM box of the same row. Controls are found by their name strings, so renaming one in the
' designer quietly drops its chain step or calculation.
Imports Conexao
Imports Almevik
Imports Almevik.ProPublicas
Imports Auxiliares
Imports Auxiliares.FormatVal
Imports Auxiliares.Publicas

Partial Public Class FormEcf
    Inherits System.Windows.Forms.Form

#Region "ControlOrder"

    ''' <summary>
    ''' Sets the Enter order: Terminal, Reducao, NumSerie, HoraEmissao, the COO and CF counters,
    ''' ContadorRedZ, GT initial and final, ContadorReinicio, the cancellation, acrescimo, NFiscal,
    ''' desconto and VendaBruta values, then the Cod/Aliq/Vlr rows, ending at F12Button. A control
    ''' that is wired here but has no Case keeps its focus.
    ''' </summary>
    Private Sub Enter_KeyDown(sender As Object, e As KeyEventArgs) Handles TerminalComboBox.KeyDown, NumSerieTextBox.KeyDown, CooInicialTextBox.KeyDown,
        CooFinalTextBox.KeyDown, CooReducaoZTextBox.KeyDown, NumCFInicialTextBox.KeyDown, NumCFFinalTextBox.KeyDown, ContadorRedZTextBox.KeyDown,
        GTInicialTextBox.KeyDown, GtFinalTextBox.KeyDown, ContadorReinicioTextBox.KeyDown, QtdCanceladosTextBox.KeyDown, ValorCancelamentosTextBox.KeyDown,
        HoraEmissaoMaskedTextBox.KeyDown, ValorDescontosTextBox.KeyDown, VendaBrutaTextBox.KeyDown, Cod6TextBox.KeyDown, Cod5TextBox.KeyDown,
        Cod4TextBox.KeyDown, Cod3TextBox.KeyDown, Cod2TextBox.KeyDown, Cod1TextBox.KeyDown, Aliq1TextBox.KeyDown, Vlr1TextBox.KeyDown,
        Vlr2TextBox.KeyDown, Aliq2TextBox.KeyDown, Vlr3TextBox.KeyDown, Aliq3TextBox.KeyDown, Vlr4TextBox.KeyDown, Aliq4TextBox.KeyDown,
        Vlr5TextBox.KeyDown, Aliq5TextBox.KeyDown, Vlr6TextBox.KeyDown, Aliq6TextBox.KeyDown, Vlr12TextBox.KeyDown, Aliq12TextBox.KeyDown,
        Vlr11TextBox.KeyDown, Aliq11TextBox.KeyDown, Vlr10TextBox.KeyDown, Aliq10TextBox.KeyDown, Vlr9TextBox.KeyDown, Aliq9TextBox.KeyDown,
        Vlr8TextBox.KeyDown, Aliq8TextBox.KeyDown, Vlr7TextBox.KeyDown, Aliq7TextBox.KeyDown, Cod7TextBox.KeyDown, Cod8TextBox.KeyDown,
        Cod9TextBox.KeyDown, Cod10TextBox.KeyDown, Cod11TextBox.KeyDown, Cod12TextBox.KeyDown, ValorNFiscalTextBox.KeyDown,
        ValorAcrescimoTextBox.KeyDown, ReducaoMaskedTextBox.KeyDown
        Try
            ' Only Enter moves focus. Every other key leaves the handler at once, so normal typing
            ' is not affected.
            If e.KeyValue <> Keys.Enter Then Exit Sub ' FOR DIFF Keys

            ' Reading .name through Object is late bound and resolved at run time, so one lookup
            ' serves the ComboBox, TextBoxes and MaskedTextBoxes. VB allows this only when Option
            ' Strict is Off.
            With CType(sender, Object)

                ' Comparing upper-cased names makes the match case-insensitive. Each Case string
                ' must equal a designer name in capitals.
                Select Case .name.ToString.ToUpper
                    Case "ALIQ1TEXTBOX"
                        Vlr1TextBox.Select()
                    Case "ALIQ2TEXTBOX"
                        Vlr2TextBox.Select()
                    Case "ALIQ3TEXTBOX"
                        Vlr3TextBox.Select()
                    Case "ALIQ4TEXTBOX"
                        Vlr4TextBox.Select()
                    Case "ALIQ5TEXTBOX"
                        Vlr5TextBox.Select()
                    Case "ALIQ6TEXTBOX"
                        Vlr6TextBox.Select()
                    Case "ALIQ7TEXTBOX"
                        Vlr7TextBox.Select()
                    Case "ALIQ8TEXTBOX"
                        Vlr8TextBox.Select()
                    Case "ALIQ9TEXTBOX"
                        Vlr9TextBox.Select()
                    Case "ALIQ10TEXTBOX"
                        Vlr10TextBox.Select()
                    Case "ALIQ11TEXTBOX"
                        Vlr11TextBox.Select()
                    Case "ALIQ12TEXTBOX"
                        Vlr12TextBox.Select()
#Region "IMPOSTO MOVIMENTO"
                    ' Inside a grid row, Enter moves from the code box to the rate box of the same
                    ' row.
                    Case "COD1TEXTBOX"
                        Aliq1TextBox.Select()
                    Case "COD2TEXTBOX"
                        Aliq2TextBox.Select()
                    Case "COD3TEXTBOX"
                        Aliq3TextBox.Select()
                    Case "COD4TEXTBOX"
                        Aliq4TextBox.Select()
                    Case "COD5TEXTBOX"
                        Aliq5TextBox.Select()
                    Case "COD6TEXTBOX"
                        Aliq6TextBox.Select()
                    Case "COD7TEXTBOX"
                        Aliq7TextBox.Select()
                    Case "COD8TEXTBOX"
                        Aliq8TextBox.Select()
                    Case "COD9TEXTBOX"
                        Aliq9TextBox.Select()
                    Case "COD10TEXTBOX"
                        Aliq10TextBox.Select()
                    Case "COD11TEXTBOX"
                        Aliq11TextBox.Select()
                    Case "COD12TEXTBOX"
                        Aliq12TextBox.Select()
#End Region
#Region "REDUCAOZ"
                    ' The Cases below are alphabetical, not in entry order. Follow the target of
                    ' each Case to see the real sequence.
                    Case "CONTADORREDZTEXTBOX"
                        GTInicialTextBox.Select()
                    Case "CONTADORREINICIOTEXTBOX"
                        QtdCanceladosTextBox.Select()

                    Case "COOINICIALTEXTBOX"
                        CooFinalTextBox.Select()
                    Case "COOFINALTEXTBOX"
                        CooReducaoZTextBox.Select()
                    Case "COOREDUCAOZTEXTBOX"
                        NumCFInicialTextBox.Select()

                    Case "GTFINALTEXTBOX"
                        ContadorReinicioTextBox.Select()
                    Case "GTINICIALTEXTBOX"
                        GtFinalTextBox.Select()

                    Case "HORAEMISSAOMASKEDTEXTBOX"
                        CooInicialTextBox.Select()
                    Case "NUMCFFINALTEXTBOX"
                        ContadorRedZTextBox.Select()
                    Case "NUMCFINICIALTEXTBOX"
                        NumCFFinalTextBox.Select()
                    Case "NUMSERIETEXTBOX"
                        HoraEmissaoMaskedTextBox.Select()
                    Case "QTDCANCELADOSTEXTBOX"
                        ValorCancelamentosTextBox.Select()
                    Case "REDUCAOMASKEDTEXTBOX"
                        ' Focus goes on to NumSerie only when LocalizarDados returns True and that
                        ' box is enabled. In every other case focus stays on the Reducao box.
                        If LocalizarDados() AndAlso NumSerieTextBox.Enabled Then
                            NumSerieTextBox.Select()
                        End If
                    Case "TERMINALCOMBOBOX"
                        ' Focus and then select the whole text, so the user's first keystroke
                        ' replaces the old Reducao value.
                        With ReducaoMaskedTextBox
                            .Focus()
                            .SelectAll()
                            .Select(0, .TextLength)
                        End With
                    Case "VALORACRESCIMOTEXTBOX"
                        ValorNFiscalTextBox.Select()
                    Case "VALORCANCELAMENTOSTEXTBOX"
                        ValorAcrescimoTextBox.Select()
                    Case "VALORDESCONTOSTEXTBOX"
                        VendaBrutaTextBox.Select()
                    Case "VALORNFISCALTEXTBOX"
                        ValorDescontosTextBox.Select()
                    Case "VENDABRUTATEXTBOX"
                        Cod1TextBox.Select()
#End Region
#Region "IMPOSTO MOVIMENTO"
                    ' Vlr n jumps to Cod n+1, closing the row. Vlr12 is the last row and hands
                    ' focus to F12Button.
                    Case "VLR1TEXTBOX"
                        Cod2TextBox.Select()
                    Case "VLR2TEXTBOX"
                        Cod3TextBox.Select()
                    Case "VLR3TEXTBOX"
                        Cod4TextBox.Select()
                    Case "VLR4TEXTBOX"
                        Cod5TextBox.Select()
                    Case "VLR5TEXTBOX"
                        Cod6TextBox.Select()
                    Case "VLR6TEXTBOX"
                        Cod7TextBox.Select()
                    Case "VLR7TEXTBOX"
                        Cod8TextBox.Select()
                    Case "VLR8TEXTBOX"
                        Cod9TextBox.Select()
                    Case "VLR9TEXTBOX"
                        Cod10TextBox.Select()
                    Case "VLR10TEXTBOX"
                        Cod11TextBox.Select()
                    Case "VLR11TEXTBOX"
                        Cod12TextBox.Select()
                    Case "VLR12TEXTBOX"
                        F12Button.Select()
#End Region
                End Select
            End With

        Catch Ex As Exception
            ' The caption says TerminalComboBox for any sender, because one handler serves every
            ' control.
            MessageBox.Show(Me, Ex.Message, "Erro TerminalComboBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Form.KeyDown sees keys typed into child controls only when the form's KeyPreview is set. F9
    ''' and F12 reuse the button click handlers, passing a blank EventArgs.
    ''' </summary>
    Private Sub FormEcf_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F9
                    F9Button_Click(sender, New System.EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New System.EventArgs)

            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormEcf_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#Region "_KEYPREEZ"
    ''' <summary>
    ''' Uses the same FormatVal.Valor filter as the value boxes, but with 0 where they pass
    ''' iCasasVlr.
    ''' </summary>
    Private Sub QtdCanceladosTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles QtdCanceladosTextBox.KeyPress
        Try
            FormatVal.Valor(e, sender, False, 0)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro QtdCanceladosTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' KeyPress filter for the COO, CF and counter boxes.
    ''' </summary>
    Private Sub SomenteNumero_KeyPress(sender As Object, e As KeyPressEventArgs) Handles CooInicialTextBox.KeyPress, CooFinalTextBox.KeyPress, CooReducaoZTextBox.KeyPress,
        NumCFInicialTextBox.KeyPress, NumCFFinalTextBox.KeyPress, ContadorRedZTextBox.KeyPress, ContadorReinicioTextBox.KeyPress
        Try
            ' Lets through digits, backspace (Keys.Back is 8, the backspace character code) and
            ' character code 127. Any other character is marked Handled and never reaches the box.
            ' Text pasted in does not raise KeyPress, so it is not filtered here.
            If Char.IsDigit(e.KeyChar) = False And Convert.ToInt32(e.KeyChar) <> Keys.Back And Convert.ToInt32(e.KeyChar) <> 127 Then e.Handled = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro SomenteNumero_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Money and rate boxes, including every Aliq and Vlr, are filtered by FormatVal.Valor with
    ''' iCasasVlr as its last argument.
    ''' </summary>
    Private Sub Valor_KeyPress(sender As Object, e As KeyPressEventArgs) Handles GTInicialTextBox.KeyPress, GtFinalTextBox.KeyPress, ValorCancelamentosTextBox.KeyPress, ValorDescontosTextBox.KeyPress,
        VendaBrutaTextBox.KeyPress, Aliq1TextBox.KeyPress, Vlr1TextBox.KeyPress, Vlr2TextBox.KeyPress, Aliq2TextBox.KeyPress, Vlr3TextBox.KeyPress,
        Aliq3TextBox.KeyPress, Vlr4TextBox.KeyPress, Aliq4TextBox.KeyPress, Vlr5TextBox.KeyPress, Aliq5TextBox.KeyPress, Vlr6TextBox.KeyPress, Aliq6TextBox.KeyPress,
        Vlr12TextBox.KeyPress, Aliq12TextBox.KeyPress, Vlr11TextBox.KeyPress, Aliq11TextBox.KeyPress, Vlr10TextBox.KeyPress, Aliq10TextBox.KeyPress,
        Vlr9TextBox.KeyPress, Aliq9TextBox.KeyPress, Vlr8TextBox.KeyPress, Aliq8TextBox.KeyPress, Vlr7TextBox.KeyPress, Aliq7TextBox.KeyPress,
        ValorNFiscalTextBox.KeyPress, ValorAcrescimoTextBox.KeyPress
        Try
            FormatVal.Valor(e, sender, False, iCasasVlr)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Valor_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Runs after an Aliq or Vlr box passes validation and loses focus. It reformats that box, then
    ''' refreshes the ICM box of the same row.
    ''' </summary>
    Private Sub Recalcula_Valited(sender As Object, e As EventArgs) Handles _
        Aliq1TextBox.Validated, Vlr1TextBox.Validated, Vlr2TextBox.Validated, Aliq2TextBox.Validated,
        Vlr3TextBox.Validated, Aliq3TextBox.Validated, Vlr4TextBox.Validated, Aliq4TextBox.Validated,
        Vlr5TextBox.Validated, Aliq5TextBox.Validated, Vlr6TextBox.Validated, Aliq6TextBox.Validated,
        Vlr12TextBox.Validated, Aliq12TextBox.Validated, Vlr11TextBox.Validated, Aliq11TextBox.Validated,
        Vlr10TextBox.Validated, Aliq10TextBox.Validated, Vlr9TextBox.Validated, Aliq9TextBox.Validated,
        Vlr8TextBox.Validated, Aliq8TextBox.Validated, Vlr7TextBox.Validated, Aliq7TextBox.Validated
        ' sName is reused for three things in turn: the typed text, then the sender's name, then
        ' the derived partner and ICM names.
        Dim sName As String = String.Empty
        Try
            If TypeOf (sender) Is TextBox Then
                ' An empty box is skipped completely. Its text is not formatted and the ICM box
                ' keeps its previous value.
                If DirectCast(sender, TextBox).Text.Trim <> String.Empty Then
                    Dim ctrParalelo As Control = Nothing
                    Dim ctrParaCalculo As Control = Nothing
                    Dim dValo, dTaxa As Decimal
                    sName = DirectCast(sender, TextBox).Text.Trim
                    ' Only the sender is reformatted, and this happens before the calculation
                    ' reads it. The partner box is read exactly as it stands.
                    DirectCast(sender, TextBox).Text = objAUX.FormatDec(sName, 2, True)
                    sName = DirectCast(sender, TextBox).Name.ToUpper
                    ' For example, ALIQ3TEXTBOX becomes VLR3TEXTBOX for the partner lookup, then
                    ' ICM3TEXTBOX for the result. Both lookups compare names without regard to
                    ' case.
                    If sName.IndexOf("ALIQ") > -1 Then
                        ctrParaCalculo = sender
                        sName = sName.Replace("ALIQ", "VLR")
                        ' Me.Controls holds only the form's direct children. A partner or ICM box
                        ' placed inside a panel or group box is not found, and no value is
                        ' computed.
                        Dim ctrL As IEnumerable(Of TextBox) = From txt As TextBox In Me.Controls.OfType(Of TextBox)() Where String.Equals(txt.Name, sName, StringComparison.OrdinalIgnoreCase)
                        If ctrL IsNot Nothing AndAlso ctrL.Count > 0 Then
                            ctrParalelo = ctrL(0)
                            ' The ICM name is built only when the partner exists. Otherwise
                            ' ctrParalelo stays Nothing and the check at 239 skips the
                            ' calculation.
                            sName = sName.Replace("VLR", "ICM")
                        End If
                    ElseIf sName.IndexOf("VLR") > -1 Then
                        ' This is the mirror case: the sender is the Vlr box and the Aliq box of
                        ' the same row is looked up.
                        ctrParalelo = sender
                        sName = sName.Replace("VLR", "ALIQ")
                        Dim ctrL As IEnumerable(Of TextBox) = From txt As TextBox In Me.Controls.OfType(Of TextBox)() Where String.Equals(txt.Name, sName, StringComparison.OrdinalIgnoreCase)
                        If ctrL IsNot Nothing AndAlso ctrL.Count > 0 Then
                            ctrParaCalculo = ctrL(0)
                            sName = sName.Replace("ALIQ", "ICM")
                        End If
                    End If
                    ' Both boxes of the row are required. Without either one, nothing is written.
                    If Not ctrParaCalculo Is Nothing AndAlso Not ctrParalelo Is Nothing Then
                        Dim ctrL As IEnumerable(Of TextBox) = From txt As TextBox In Me.Controls.OfType(Of TextBox)() Where String.Equals(txt.Name, sName, StringComparison.OrdinalIgnoreCase)
                        If ctrL IsNot Nothing AndAlso ctrL.Count > 0 Then
                            Dim ctrSoma As TextBox = ctrL(0)
                            ' dValo receives the Aliq text and dTaxa the Vlr text. Since they are
                            ' only multiplied together, this does not change the result. TryParse
                            ' uses the current culture, and any text it cannot parse counts as 0.
                            Decimal.TryParse(DirectCast(ctrParaCalculo, TextBox).Text, dValo)
                            Decimal.TryParse(DirectCast(ctrParalelo, TextBox).Text, dTaxa)
                            ' Aliq 18,00 and Vlr 250,00 give 18 × 250 / 100 = 45, which is then
                            ' passed through ProPublicas.Arredondar before being written to the
                            ' ICM box.
                            ctrSoma.Text = ProPublicas.Arredondar("V", 1, (dValo * dTaxa) / 100, "", "S"c)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' A failure shows a message box and leaves the ICM box as it was.
            MessageBox.Show(Me, ex.Message, "Erro Recalcula_Valited", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region
End Class
