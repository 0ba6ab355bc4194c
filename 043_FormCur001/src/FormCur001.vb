' Edits percentage figures for the letters A to J in two sets, quantity (Q) and value (V), each
' held in ten text boxes, and saves the active set for the current store. Primeiro reads the
' stored rows into _dtCurva, and PreencheCampos puts each PER_ABC into the box picked by IDE_ABC
' and FLG_ABC. PreencheLabel totals a set and refuses any total above 100. A radio button unlocks
' one set and F12. Leaving a box runs Valited, and F12Button_Click forces that focus change, reads
' its result from _bAux, writes all ten rows and resets through IniciaTela. F9 either closes the
' form or, when there are edits, asks before discarding them.
Imports Conexao.ADOSeven
Imports Almevik.ProPublicas
Imports Auxiliares
Imports Conexao
Public Class FormCur001
    ''' <summary>
    ''' Holds the result of the last update command in F12Button_Click; a False stops the save loop
    ''' at that letter.
    ''' </summary>
    Private _bVerifica As Boolean
    ''' <summary>
    ''' Passes a result from Valited to F12Button_Click. F12 sets it True and moves the focus, and
    ''' the Validated run on the box being left overwrites it with whether the total stayed within
    ''' 100. It stays True when the focus was not in one of the twenty boxes, because then no
    ''' Validated runs.
    ''' </summary>
    Private _bAux As Boolean
    ' True while Valited sends the focus back to its box: on the way Mono validates the box the focus
    ' had gone to, which must not check the total again.
    Private _bVolta As Boolean
    ''' <summary>
    ''' _oAdo and _oCommand are shared by every read and write in the form. Each user clears the
    ''' parameter list before adding its own, so no parameter from the previous command is carried
    ''' into the next one.
    ''' </summary>
    Private _oAdo As New GenericSql
    Private _oCommand As New GenericCommand
    ''' <summary>
    ''' Rows last read for the store. It is Nothing only until Primeiro first runs. Alteracao
    ''' replaces it with a fresh read before comparing.
    ''' </summary>
    Private _dtCurva As DataTable
    ''' <summary>
    ''' Handles Cancel/exit (F9 or the button). With no set active it closes the form. Otherwise it
    ''' resets the screen, asking first when the boxes differ from what is stored.
    ''' </summary>
    Private Sub F9Button_Click(sender As System.Object, e As System.EventArgs) Handles F9Button.Click

        Try

            ' F12 is switched off by IniciaTela and switched on only through
            ' AtivarBotoesQtd/AtivarBotoesVlr. A disabled F12 therefore means no set is being
            ' edited, and the form simply closes.
            If F12Button.Enabled = False Then
                Me.Close()
                Exit Sub
            End If

            ' Alteracao gives True when every stored row matches its box. A False here means some
            ' box differs, or the read failed, so the user is asked before IniciaTela throws the
            ' typed values away.
            If Alteracao() = False Then
                ' Button2 (No) is the default, so pressing Enter on this prompt keeps the edits on
                ' screen.
                If MessageBox.Show("Confirma Abandono?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                    Exit Sub
                Else
                    IniciaTela()
                    Exit Sub
                End If
            Else
                IniciaTela()
                Exit Sub
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Saves the active set. It forces the last box to validate, stops if the total is over 100,
    ''' and then updates one row for each letter A to J. It resets the screen only when all ten
    ''' updates succeed.
    ''' </summary>
    Private Sub F12Button_Click(sender As System.Object, e As System.EventArgs) Handles F12Button.Click

        Dim sFlgABC As String = String.Empty
        Dim sIdeABC As String = String.Empty
        Dim dPerABC As Decimal = 0.0
        Dim icont As Integer = 10

        Try
            ' The order matters. _bAux is set first; moving the focus to the button then makes the
            ' box being left raise Validated, and Valited overwrites _bAux with the total check.
            ' Example: Q boxes 60, 30 and 20 sum to 110, PreencheLabel warns and returns False,
            ' and the save stops here with nothing written.
            _bAux = True
            F12Button.Select()
            If _bAux = False Then Exit Sub

            _bVerifica = False

            ' This is only a starting value. When a set's radio button is checked, TipoCurva
            ' replaces it with the row letter on every pass.
            If QuantidadeRadioButton.Checked Then
                sFlgABC = "Q"
            ElseIf QuantidadeRadioButton.Checked = True Then
                sFlgABC = "V"
            End If

            ' Index 0 to 9 maps to A to J inside TipoCurva. All ten rows of the active set are
            ' written, even if only one box changed.
            For imd As Integer = 0 To icont - 1

                Call TipoCurva(sFlgABC, dPerABC, sIdeABC, imd)

                ' @IDEABC carries the set (Q or V) and @FLGABC the letter. These are the columns
                ' that PreencheCampos reads back as IDE_ABC and FLG_ABC.
                With _oCommand.Parameters
                    .Clear()
                    .AddWithValue("@IDEABC", sIdeABC)
                    .AddWithValue("@FLGABC", sFlgABC)
                    .AddWithValue("@PERABC", dPerABC)
                    .AddWithValue("@CODLOJA", sCodLoja)
                    _oCommand.CommandText = CommandCurvas.UpdateCurvas()
                    _bVerifica = _oAdo.GenericExecSqlNonQuery(_oCommand, True, False, True, True)
                    ' A failed update shows the warning and leaves before IniciaTela runs, so the
                    ' boxes keep the user's values for another try.
                    If _bVerifica = False Then
                        MessageBox.Show("Cadastro de Curvas Não Atualizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                End With

            Next
            ' The reset disables the set, re-enables both radio buttons and reloads the stored
            ' rows, so the screen now shows what was written.
            Call IniciaTela()


        Catch ex As Exception
            MessageBox.Show(ex.Message, "F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Runs on both check and uncheck, but only the checked case acts. Locking ValorRadioButton
    ''' keeps the user in one set until IniciaTela unlocks it. This keeps the enabled boxes and the
    ''' set that TipoCurva reads for F12 in step.
    ''' </summary>
    Private Sub QuantidadeRadioButton_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles QuantidadeRadioButton.CheckedChanged

        Try

            If QuantidadeRadioButton.Checked = True Then
                Call AtivarBotoesQtd(True)
                Call AtivarBotoesVlr(False)
                aQtdTextBox.Select()
                ValorRadioButton.Enabled = False
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "QuantidadeRadioButton_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Value-set counterpart of the quantity handler: it enables the value boxes, disables the
    ''' quantity boxes and locks the other radio button.
    ''' </summary>
    Private Sub ValorRadioButton_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ValorRadioButton.CheckedChanged

        Try
            If ValorRadioButton.Checked = True Then
                Call AtivarBotoesVlr(True)
                Call AtivarBotoesQtd(False)
                aVlrTextBox.Select()
                QuantidadeRadioButton.Enabled = False
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ValorRadioButton_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the store's rows again and compares each PER_ABC with its box through Verificacao.
    ''' True means no difference was found, or _dtCurva was never loaded. False means a box differs,
    ''' an unrecognized row came first, or the read threw. With zero rows the result stays False, so
    ''' F9 still asks for confirmation.
    ''' </summary>
    Private Function Alteracao() As Boolean

        Try

            Alteracao = False

            If _dtCurva Is Nothing Then
                Alteracao = True
                Exit Function
            End If

            ' The comparison uses a fresh read, so it checks against what is stored now rather
            ' than what Primeiro loaded. The store code here comes from drEmpresa, while Primeiro
            ' and F12 use sCodLoja.
            _dtCurva = New DataTable

            With _oCommand.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", Trim(drEmpresa.Item("COD_LOJA")))
                _oCommand.CommandText = CommandCurvas.SelectCurvas
                _oAdo.GenericReadSql(_dtCurva, _oCommand, "Curvas")
                If _dtCurva.Rows.Count > 0 Then
                    For icont As Integer = 0 To _dtCurva.Rows.Count - 1
                        ' The function's own return variable is passed ByRef, so Verificacao sets
                        ' the result directly. The first mismatch ends the scan.
                        Call Verificacao(Alteracao, icont)
                        If Alteracao = False Then
                            Exit Function
                        End If
                    Next
                End If

            End With

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Alteracao", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Alteracao = False
        End Try
    End Function

    ''' <summary>
    ''' Enables or disables the ten quantity boxes together. It turns F12 on even when bAtivo is
    ''' False, so IniciaTela has to switch F12 off after calling this.
    ''' </summary>
    Private Sub AtivarBotoesQtd(ByVal bAtivo As Boolean)

        Try

            aQtdTextBox.Enabled = bAtivo
            bQtdTextBox.Enabled = bAtivo
            cQtdTextBox.Enabled = bAtivo
            dQtdTextBox.Enabled = bAtivo
            eQtdTextBox.Enabled = bAtivo
            fQtdTextBox.Enabled = bAtivo
            gQtdTextBox.Enabled = bAtivo
            hQtdTextBox.Enabled = bAtivo
            iQtdTextBox.Enabled = bAtivo
            jQtdTextBox.Enabled = bAtivo

            F12Button.Enabled = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "AtivarBotoesQtd", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Same as AtivarBotoesQtd for the ten value boxes, including turning F12 on whatever bAtivo
    ''' is.
    ''' </summary>
    Private Sub AtivarBotoesVlr(ByVal bAtivo As Boolean)

        Try
            aVlrTextBox.Enabled = bAtivo
            bVlrTextBox.Enabled = bAtivo
            cVlrTextBox.Enabled = bAtivo
            dVlrTextBox.Enabled = bAtivo
            eVlrTextBox.Enabled = bAtivo
            fVlrTextBox.Enabled = bAtivo
            gVlrTextBox.Enabled = bAtivo
            hVlrTextBox.Enabled = bAtivo
            iVlrTextBox.Enabled = bAtivo
            jVlrTextBox.Enabled = bAtivo

            F12Button.Enabled = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "AtivarBotoesVlr", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Binds the shared command to the common connection before any read. It then zeroes every box,
    ''' so letters with no stored row show 0,00 once Primeiro runs.
    ''' </summary>
    Private Sub FormCur001_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        Try
            _oCommand.Connection = GenericCommand.GenericConnection
            Call LimpaTela()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "FormCur001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' The stored rows are read only after the form is displayed, so a read error message appears
    ''' over the visible form.
    ''' </summary>
    Private Sub FormCur001_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        Try
            Call Primeiro()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "FormCur001_Shown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the form to its starting state: every box zeroed, the active set disabled and
    ''' unchecked, the locked radio button enabled again, F12 off and the stored values reloaded.
    ''' Unchecking raises CheckedChanged, but the handlers act only on a check, so nothing is
    ''' re-enabled by it.
    ''' </summary>
    Private Sub IniciaTela()

        Try
            Call LimpaTela()
            ' The checked radio button tells which set to lock. When neither is checked, the Else
            ' path runs.
            If Me.QuantidadeRadioButton.Checked = True Then
                Call AtivarBotoesQtd(False)
                Me.QuantidadeRadioButton.Checked = False
                Me.ValorRadioButton.Enabled = True
            Else
                Call AtivarBotoesVlr(False)
                Me.ValorRadioButton.Checked = False
                Me.QuantidadeRadioButton.Enabled = True
            End If
            ' This must come after the AtivarBotoes calls, which set F12 on regardless of their
            ' argument.
            F12Button.Enabled = False
            Call Primeiro()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "IniciaTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Writes zero, in the comma-decimal text form, into all twenty boxes and both totals. Primeiro
    ''' then overwrites only the boxes that have a stored row.
    ''' </summary>
    Private Sub LimpaTela()

        Try

            aQtdTextBox.Text = "0,00"
            aVlrTextBox.Text = "0,00"
            bQtdTextBox.Text = "0,00"
            bVlrTextBox.Text = "0,00"
            cQtdTextBox.Text = "0,00"
            cVlrTextBox.Text = "0,00"
            dQtdTextBox.Text = "0,00"
            dVlrTextBox.Text = "0,00"
            eQtdTextBox.Text = "0,00"
            eVlrTextBox.Text = "0,00"
            fQtdTextBox.Text = "0,00"
            fVlrTextBox.Text = "0,00"
            gQtdTextBox.Text = "0,00"
            gVlrTextBox.Text = "0,00"
            hQtdTextBox.Text = "0,00"
            hVlrTextBox.Text = "0,00"
            iQtdTextBox.Text = "0,00"
            iVlrTextBox.Text = "0,00"
            jQtdTextBox.Text = "0,00"
            jVlrTextBox.Text = "0,00"
            PerQTdLabel.Text = "0,00"
            PerVlrLabel.Text = "0,00"

        Catch ex As Exception
            MessageBox.Show(ex.Message, "LimpaTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Places one row's PER_ABC into the box chosen by IDE_ABC (Q or V) and FLG_ABC (A to J),
    ''' formatted to two decimals by objAUX.FormatDec. Example: a row with Q, C and 12.5 goes to
    ''' cQtdTextBox. A row with any other set or letter changes no box.
    ''' </summary>
    Private Sub PreencheCampos(ByVal dtCurva As DataTable, ByVal icount As Integer)

        Try

            If dtCurva.Rows(icount).Item("IDE_ABC") = "Q" Then
                Select Case dtCurva.Rows(icount).Item("FLG_ABC")
                    Case "A"
                        aQtdTextBox.Text = objAUX.FormatDec(CType(dtCurva.Rows(icount).Item("PER_ABC"), String), 2, True)
                    Case "B"
                        bQtdTextBox.Text = objAUX.FormatDec(CType(dtCurva.Rows(icount).Item("PER_ABC"), String), 2, True)
                    Case "C"
                        cQtdTextBox.Text = objAUX.FormatDec(CType(dtCurva.Rows(icount).Item("PER_ABC"), String), 2, True)
                    Case "D"
                        dQtdTextBox.Text = objAUX.FormatDec(CType(dtCurva.Rows(icount).Item("PER_ABC"), String), 2, True)
                    Case "E"
                        eQtdTextBox.Text = objAUX.FormatDec(CType(dtCurva.Rows(icount).Item("PER_ABC"), String), 2, True)
                    Case "F"
                        fQtdTextBox.Text = objAUX.FormatDec(CType(dtCurva.Rows(icount).Item("PER_ABC"), String), 2, True)
                    Case "G"
                        gQtdTextBox.Text = objAUX.FormatDec(CType(dtCurva.Rows(icount).Item("PER_ABC"), String), 2, True)
                    Case "H"
                        hQtdTextBox.Text = objAUX.FormatDec(CType(dtCurva.Rows(icount).Item("PER_ABC"), String), 2, True)
                    Case "I"
                        iQtdTextBox.Text = objAUX.FormatDec(CType(dtCurva.Rows(icount).Item("PER_ABC"), String), 2, True)
                    Case "J"
                        jQtdTextBox.Text = objAUX.FormatDec(CType(dtCurva.Rows(icount).Item("PER_ABC"), String), 2, True)
                End Select

                ' The set's total is recomputed after each row placed. Primeiro refreshes both
                ' totals again once all rows are in.
                Call PreencheLabel("Q")

            ElseIf dtCurva.Rows(icount).Item("IDE_ABC") = "V" Then

                Select Case dtCurva.Rows(icount).Item("FLG_ABC")
                    Case "A"
                        aVlrTextBox.Text = objAUX.FormatDec(CType(dtCurva.Rows(icount).Item("PER_ABC"), String), 2, True)
                    Case "B"
                        bVlrTextBox.Text = objAUX.FormatDec(CType(dtCurva.Rows(icount).Item("PER_ABC"), String), 2, True)
                    Case "C"
                        cVlrTextBox.Text = objAUX.FormatDec(CType(dtCurva.Rows(icount).Item("PER_ABC"), String), 2, True)
                    Case "D"
                        dVlrTextBox.Text = objAUX.FormatDec(CType(dtCurva.Rows(icount).Item("PER_ABC"), String), 2, True)
                    Case "E"
                        eVlrTextBox.Text = objAUX.FormatDec(CType(dtCurva.Rows(icount).Item("PER_ABC"), String), 2, True)
                    Case "F"
                        fVlrTextBox.Text = objAUX.FormatDec(CType(dtCurva.Rows(icount).Item("PER_ABC"), String), 2, True)
                    Case "G"
                        gVlrTextBox.Text = objAUX.FormatDec(CType(dtCurva.Rows(icount).Item("PER_ABC"), String), 2, True)
                    Case "H"
                        hVlrTextBox.Text = objAUX.FormatDec(CType(dtCurva.Rows(icount).Item("PER_ABC"), String), 2, True)
                    Case "I"
                        iVlrTextBox.Text = objAUX.FormatDec(CType(dtCurva.Rows(icount).Item("PER_ABC"), String), 2, True)
                    Case "J"
                        jVlrTextBox.Text = objAUX.FormatDec(CType(dtCurva.Rows(icount).Item("PER_ABC"), String), 2, True)
                End Select

                Call PreencheLabel("V")

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "PreencheParametros", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Sums the ten boxes of one set, parsing each text with Convert.ToDecimal under the current
    ''' culture. A total up to and including 100 goes into that set's label and gives True. Above
    ''' 100 it warns, leaves the label unchanged and gives False. Example: 40 + 35 + 25 = 100 is
    ''' accepted, while 40 + 35 + 26 = 101 is refused. Text that fails to parse lands in the Catch
    ''' and also gives False.
    ''' </summary>
    Private Function PreencheLabel(ByVal sTipo As String) As Boolean

        Dim dSoma As Decimal = 0.0

        PreencheLabel = False
        Try

            Select Case (sTipo)
                Case "Q"
                    dSoma = Convert.ToDecimal(aQtdTextBox.Text) + Convert.ToDecimal(bQtdTextBox.Text) + Convert.ToDecimal(cQtdTextBox.Text) + Convert.ToDecimal(dQtdTextBox.Text) +
                    Convert.ToDecimal(eQtdTextBox.Text) + Convert.ToDecimal(fQtdTextBox.Text) + Convert.ToDecimal(gQtdTextBox.Text) + Convert.ToDecimal(hQtdTextBox.Text) +
                    Convert.ToDecimal(iQtdTextBox.Text) + Convert.ToDecimal(jQtdTextBox.Text)
                Case "V"
                    dSoma = Convert.ToDecimal(aVlrTextBox.Text) + Convert.ToDecimal(bVlrTextBox.Text) + Convert.ToDecimal(cVlrTextBox.Text) + Convert.ToDecimal(dVlrTextBox.Text) +
                    Convert.ToDecimal(eVlrTextBox.Text) + Convert.ToDecimal(fVlrTextBox.Text) + Convert.ToDecimal(gVlrTextBox.Text) + Convert.ToDecimal(hVlrTextBox.Text) +
                    Convert.ToDecimal(iVlrTextBox.Text) + Convert.ToDecimal(jVlrTextBox.Text)
            End Select

            If dSoma > 100 Then
                MessageBox.Show("O Valor Supera 100% !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                Select Case (sTipo)
                    Case "Q"
                        PerQTdLabel.Text = objAUX.FormatDec(CType(dSoma, String), 2, True)
                    Case "V"
                        PerVlrLabel.Text = objAUX.FormatDec(CType(dSoma, String), 2, True)
                End Select
                PreencheLabel = True
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "PreencheLabel", MessageBoxButtons.OK, MessageBoxIcon.Error)
            PreencheLabel = False
        End Try

    End Function

    ''' <summary>
    ''' Loads the rows for sCodLoja into _dtCurva and spreads them over the boxes. It does not zero
    ''' the boxes itself. Its callers run LimpaTela first, so letters absent from the table show
    ''' 0,00 rather than an older value.
    ''' </summary>
    Private Sub Primeiro()

        Try

            _dtCurva = New DataTable

            With _oCommand.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", sCodLoja)
                _oCommand.CommandText = CommandCurvas.SelectCurvas

                ' When the read reports failure, no box is filled and the totals below still run
                ' on the zeroed boxes.
                If _oAdo.GenericReadSql(_dtCurva, _oCommand, "TB_CURVAS") = True Then
                    If _dtCurva.Rows.Count > 0 Then
                        For icont As Integer = 0 To _dtCurva.Rows.Count - 1
                            Call PreencheCampos(_dtCurva, icont)
                        Next
                    End If
                End If

                ' Both totals are refreshed here, so a set with no stored rows still gets its
                ' label written.
                Call PreencheLabel("Q")
                Call PreencheLabel("V")

            End With


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Primeiro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Maps the loop index (0 to 9) to a letter A to J and the matching box of the checked set,
    ''' returning set, letter and percent through ByRef. Example: Q mode with iCont 3 gives Q, D and
    ''' the decimal value of dQtdTextBox. The percent is assigned before the letter, so a text that
    ''' fails CType is swallowed and leaves both at the previous call's values. With neither radio
    ''' button checked, all three outputs are left untouched.
    ''' </summary>
    Private Sub TipoCurva(ByRef sflgABC As String, ByRef dPerABC As Decimal, ByRef sIdeABC As String, ByVal iCont As Integer)

        Try
            If QuantidadeRadioButton.Checked Then
                sIdeABC = "Q"
                Select Case iCont
                    Case 0
                        dPerABC = CType(Me.aQtdTextBox.Text, Decimal)
                        sflgABC = "A"
                    Case 1
                        dPerABC = CType(Me.bQtdTextBox.Text, Decimal)
                        sflgABC = "B"
                    Case 2
                        dPerABC = CType(Me.cQtdTextBox.Text, Decimal)
                        sflgABC = "C"
                    Case 3
                        dPerABC = CType(Me.dQtdTextBox.Text, Decimal)
                        sflgABC = "D"
                    Case 4
                        dPerABC = CType(Me.eQtdTextBox.Text, Decimal)
                        sflgABC = "E"
                    Case 5
                        dPerABC = CType(Me.fQtdTextBox.Text, Decimal)
                        sflgABC = "F"
                    Case 6
                        dPerABC = CType(Me.gQtdTextBox.Text, Decimal)
                        sflgABC = "G"
                    Case 7
                        dPerABC = CType(Me.hQtdTextBox.Text, Decimal)
                        sflgABC = "H"
                    Case 8
                        dPerABC = CType(Me.iQtdTextBox.Text, Decimal)
                        sflgABC = "I"
                    Case 9
                        dPerABC = CType(Me.jQtdTextBox.Text, Decimal)
                        sflgABC = "J"
                End Select
            ElseIf ValorRadioButton.Checked Then
                sIdeABC = "V"
                Select Case iCont
                    Case 0
                        dPerABC = CType(Me.aVlrTextBox.Text, Decimal)
                        sflgABC = "A"
                    Case 1
                        dPerABC = CType(Me.bVlrTextBox.Text, Decimal)
                        sflgABC = "B"
                    Case 2
                        dPerABC = CType(Me.cVlrTextBox.Text, Decimal)
                        sflgABC = "C"
                    Case 3
                        dPerABC = CType(Me.dVlrTextBox.Text, Decimal)
                        sflgABC = "D"
                    Case 4
                        dPerABC = CType(Me.eVlrTextBox.Text, Decimal)
                        sflgABC = "E"
                    Case 5
                        dPerABC = CType(Me.fVlrTextBox.Text, Decimal)
                        sflgABC = "F"
                    Case 6
                        dPerABC = CType(Me.gVlrTextBox.Text, Decimal)
                        sflgABC = "G"
                    Case 7
                        dPerABC = CType(Me.hVlrTextBox.Text, Decimal)
                        sflgABC = "H"
                    Case 8
                        dPerABC = CType(Me.iVlrTextBox.Text, Decimal)
                        sflgABC = "I"
                    Case 9
                        dPerABC = CType(Me.jVlrTextBox.Text, Decimal)
                        sflgABC = "J"
                End Select
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Compares one row of _dtCurva with its box and reports through bAlteracao: True on a match,
    ''' or False with an early exit on a mismatch. A row with an unknown set or letter leaves
    ''' bAlteracao as the previous row set it. If such a row comes first, the value stays False,
    ''' since Alteracao starts at False. An exception shows its message and reports False.
    ''' </summary>
    Private Sub Verificacao(ByRef bAlteracao As Boolean, ByVal icont As Integer)

        Try

            If _dtCurva.Rows(icont).Item("IDE_ABC") = "Q" Then
                Select Case _dtCurva.Rows(icont).Item("FLG_ABC")
                    Case "A"
                        If Me.aQtdTextBox.Text = _dtCurva.Rows(icont).Item("PER_ABC") Then
                            bAlteracao = True
                        Else
                            bAlteracao = False
                            Exit Sub
                        End If
                    Case "B"
                        If Me.bQtdTextBox.Text = _dtCurva.Rows(icont).Item("PER_ABC") Then
                            bAlteracao = True
                        Else
                            bAlteracao = False
                            Exit Sub
                        End If
                    Case "C"
                        If Me.cQtdTextBox.Text = _dtCurva.Rows(icont).Item("PER_ABC") Then
                            bAlteracao = True
                        Else
                            bAlteracao = False
                            Exit Sub
                        End If
                    Case "D"
                        If Me.dQtdTextBox.Text = _dtCurva.Rows(icont).Item("PER_ABC") Then
                            bAlteracao = True
                        Else
                            bAlteracao = False
                            Exit Sub
                        End If
                    Case "E"
                        If Me.eQtdTextBox.Text = _dtCurva.Rows(icont).Item("PER_ABC") Then
                            bAlteracao = True
                        Else
                            bAlteracao = False
                            Exit Sub
                        End If
                    Case "F"
                        If Me.fQtdTextBox.Text = _dtCurva.Rows(icont).Item("PER_ABC") Then
                            bAlteracao = True
                        Else
                            bAlteracao = False
                            Exit Sub
                        End If
                    Case "G"
                        If Me.gQtdTextBox.Text = _dtCurva.Rows(icont).Item("PER_ABC") Then
                            bAlteracao = True
                        Else
                            bAlteracao = False
                            Exit Sub
                        End If
                    Case "H"
                        If Me.hQtdTextBox.Text = _dtCurva.Rows(icont).Item("PER_ABC") Then
                            bAlteracao = True
                        Else
                            bAlteracao = False
                            Exit Sub
                        End If
                    Case "I"
                        If Me.iQtdTextBox.Text = _dtCurva.Rows(icont).Item("PER_ABC") Then
                            bAlteracao = True
                        Else
                            bAlteracao = False
                            Exit Sub
                        End If
                    Case "J"
                        If Me.jQtdTextBox.Text = _dtCurva.Rows(icont).Item("PER_ABC") Then
                            bAlteracao = True
                        Else
                            bAlteracao = False
                            Exit Sub
                        End If
                End Select
            ElseIf _dtCurva.Rows(icont).Item("IDE_ABC") = "V" Then
                Select Case _dtCurva.Rows(icont).Item("FLG_ABC")
                    Case "A"
                        If Me.aVlrTextBox.Text = _dtCurva.Rows(icont).Item("PER_ABC") Then
                            bAlteracao = True
                        Else
                            bAlteracao = False
                            Exit Sub
                        End If
                    Case "B"
                        If Me.bVlrTextBox.Text = _dtCurva.Rows(icont).Item("PER_ABC") Then
                            bAlteracao = True
                        Else
                            bAlteracao = False
                            Exit Sub
                        End If
                    Case "C"
                        If Me.cVlrTextBox.Text = _dtCurva.Rows(icont).Item("PER_ABC") Then
                            bAlteracao = True
                        Else
                            bAlteracao = False
                            Exit Sub
                        End If
                    Case "D"
                        If Me.dVlrTextBox.Text = _dtCurva.Rows(icont).Item("PER_ABC") Then
                            bAlteracao = True
                        Else
                            bAlteracao = False
                            Exit Sub
                        End If
                    Case "E"
                        If Me.eVlrTextBox.Text = _dtCurva.Rows(icont).Item("PER_ABC") Then
                            bAlteracao = True
                        Else
                            bAlteracao = False
                            Exit Sub
                        End If
                    Case "F"
                        If Me.fVlrTextBox.Text = _dtCurva.Rows(icont).Item("PER_ABC") Then
                            bAlteracao = True
                        Else
                            bAlteracao = False
                            Exit Sub
                        End If
                    Case "G"
                        If Me.gVlrTextBox.Text = _dtCurva.Rows(icont).Item("PER_ABC") Then
                            bAlteracao = True
                        Else
                            bAlteracao = False
                            Exit Sub
                        End If
                    Case "H"
                        If Me.hVlrTextBox.Text = _dtCurva.Rows(icont).Item("PER_ABC") Then
                            bAlteracao = True
                        Else
                            bAlteracao = False
                            Exit Sub
                        End If
                    Case "I"
                        If Me.iVlrTextBox.Text = _dtCurva.Rows(icont).Item("PER_ABC") Then
                            bAlteracao = True
                        Else
                            bAlteracao = False
                            Exit Sub
                        End If
                    Case "J"
                        If Me.jVlrTextBox.Text = _dtCurva.Rows(icont).Item("PER_ABC") Then
                            bAlteracao = True
                        Else
                            bAlteracao = False
                            Exit Sub
                        End If
                End Select
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Verificacao", MessageBoxButtons.OK, MessageBoxIcon.Error)
            bAlteracao = False
        End Try

    End Sub

    ''' <summary>
    ''' Enter (key value 13) moves down the same set: a to b and so on through i to j, and j to
    ''' F12Button. Walking the column with Enter ends on the save button, and each step raises
    ''' Validated on the box being left. Exceptions are ignored, and the focus stays where it was.
    ''' </summary>
    Private Sub Enter_KeyDown(sender As Object, e As KeyEventArgs) _
Handles aQtdTextBox.KeyDown, aVlrTextBox.KeyDown, bQtdTextBox.KeyDown,
bVlrTextBox.KeyDown, cQtdTextBox.KeyDown, cVlrTextBox.KeyDown,
dQtdTextBox.KeyDown, dVlrTextBox.KeyDown, eQtdTextBox.KeyDown,
eVlrTextBox.KeyDown, fQtdTextBox.KeyDown, fVlrTextBox.KeyDown,
gQtdTextBox.KeyDown, gVlrTextBox.KeyDown, hQtdTextBox.KeyDown,
hVlrTextBox.KeyDown, iQtdTextBox.KeyDown, iVlrTextBox.KeyDown,
jQtdTextBox.KeyDown, jVlrTextBox.KeyDown

        Try
            If e.KeyValue = 13 Then
                Select Case sender.name
                    Case "aQtdTextBox"
                        bQtdTextBox.Select()
                    Case "aVlrTextBox"
                        bVlrTextBox.Select()
                    Case "bQtdTextBox"
                        cQtdTextBox.Select()
                    Case "bVlrTextBox"
                        cVlrTextBox.Select()
                    Case "cQtdTextBox"
                        dQtdTextBox.Select()
                    Case "cVlrTextBox"
                        dVlrTextBox.Select()
                    Case "dQtdTextBox"
                        eQtdTextBox.Select()
                    Case "dVlrTextBox"
                        eVlrTextBox.Select()
                    Case "eQtdTextBox"
                        fQtdTextBox.Select()
                    Case "eVlrTextBox"
                        fVlrTextBox.Select()
                    Case "fQtdTextBox"
                        gQtdTextBox.Select()
                    Case "fVlrTextBox"
                        gVlrTextBox.Select()
                    Case "gQtdTextBox"
                        hQtdTextBox.Select()
                    Case "gVlrTextBox"
                        hVlrTextBox.Select()
                    Case "hQtdTextBox"
                        iQtdTextBox.Select()
                    Case "hVlrTextBox"
                        iVlrTextBox.Select()
                    Case "iQtdTextBox"
                        jQtdTextBox.Select()
                    Case "iVlrTextBox"
                        jVlrTextBox.Select()
                    Case "jQtdTextBox"
                        F12Button.Select()
                    Case "jVlrTextBox"
                        F12Button.Select()
                End Select
                ' SuppressKeyPress stops the Enter from raising KeyPress, so it never reaches
                ' Numerico_KeyPress or the box text.
                e.SuppressKeyPress = True
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' F9 and F12 call the click handlers directly, which bypasses the buttons' Enabled state. The
    ''' form receives these keys while a box has focus only when KeyPreview is on.
    ''' </summary>
    Private Sub FormCur001_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Try
            Select Case e.KeyCode

                Case Keys.F9
                    Call F9Button_Click(sender, New System.EventArgs)
                Case Keys.F12
                    Call F12Button_Click(sender, New System.EventArgs)

            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, "FormCur001_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' All twenty boxes pass each keystroke to FormatVal.Valor with the event args, False and 2
    ''' decimals. Valited later calls the same routine with Nothing and True once the box is left.
    ''' </summary>
    Private Sub Numerico_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles iVlrTextBox.KeyPress, jVlrTextBox.KeyPress, hVlrTextBox.KeyPress, gVlrTextBox.KeyPress, fVlrTextBox.KeyPress, eVlrTextBox.KeyPress, dVlrTextBox.KeyPress, cVlrTextBox.KeyPress, bVlrTextBox.KeyPress, aVlrTextBox.KeyPress, iQtdTextBox.KeyPress, jQtdTextBox.KeyPress, hQtdTextBox.KeyPress, gQtdTextBox.KeyPress, fQtdTextBox.KeyPress, eQtdTextBox.KeyPress, dQtdTextBox.KeyPress, cQtdTextBox.KeyPress, bQtdTextBox.KeyPress, aQtdTextBox.KeyPress

        Try
            Call FormatVal.Valor(e, sender, False, 2)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Numerico_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Runs when the focus leaves a box. It first passes the box to FormatVal.Valor with True and
    ''' no key event, then totals the active set. QuantidadeRadioButton decides the set, and any
    ''' other state is treated as V.
    ''' </summary>
    Private Sub Valited(ByVal sender As Object, ByVal e As System.EventArgs) Handles iVlrTextBox.Validated, jVlrTextBox.Validated, hVlrTextBox.Validated, gVlrTextBox.Validated, fVlrTextBox.Validated, eVlrTextBox.Validated, dVlrTextBox.Validated, cVlrTextBox.Validated, bVlrTextBox.Validated, aVlrTextBox.Validated, iQtdTextBox.Validated, jQtdTextBox.Validated, hQtdTextBox.Validated, gQtdTextBox.Validated, fQtdTextBox.Validated, eQtdTextBox.Validated, dQtdTextBox.Validated, cQtdTextBox.Validated, bQtdTextBox.Validated, aQtdTextBox.Validated

        Try
            If _bVolta Then Exit Sub

            ' _bAux is cleared before the work, so an exception in either call leaves it False and
            ' F12Button_Click then refuses to save.
            _bAux = False
            Call FormatVal.Valor(Nothing, sender, True, 2)

            If QuantidadeRadioButton.Checked Then
                _bAux = PreencheLabel("Q")
            Else
                _bAux = PreencheLabel("V")
            End If

            ' On a total over 100 the focus returns to the box just left, so the user corrects it
            ' before moving on. _bAux stays False for an F12 that is waiting on this check.
            If _bAux = False Then _bVolta = True : sender.select() : _bVolta = False

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Valited", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Class
