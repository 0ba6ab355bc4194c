' Shows the attendance settings kept in ellevan.ini in the Windows directory, lets the user change
' them, and on F12 writes them back and copies them into the public _strInfo structure before
' closing the form. Load fills the terminal list and _dtTerminal first, then VerificaIni reads the
' ini and sets the controls, then HabilitaCampos shows or hides the terminal controls. VerificaIni
' looks up the saved terminal in _dtTerminal, and so does Sair, so both rely on AlimentaCombo
' having run. Private helpers rethrow errors with their own name prepended, and the event handlers
' show them in a message box.
Imports Auxiliares
Imports Almevik

Public Class FormInfo

    ''' <summary>
    ''' Result for the caller; Sair fills every field, while VerificaIni may already set drTerminal.
    ''' </summary>
    Public Structure Info
        Dim bDigitaQtd As Boolean
        Dim bIdentifica As Boolean
        Dim bACartao As Boolean
        Dim bEntrega As Boolean
        Dim bPagamento As Boolean
        Dim bPrzPagamento As Boolean
        Dim bPrzEntrega As Boolean
        Dim sImpressao As String
        Dim sTipoIMpressao As String
        ''' <summary>
        ''' Rows of _dtTerminal whose COD_TERMINAL equals the saved terminal code; Nothing when no
        ''' code was chosen.
        ''' </summary>
        Dim drTerminal() As DataRow
        Dim strHabPagto As FormPagamentoPix.HabPagto
    End Structure
    ''' <summary>
    ''' Assigning Nothing to a structure gives all defaults: False flags and Nothing strings and
    ''' arrays, until Sair runs.
    ''' </summary>
    Public _strInfo As Info = Nothing

    ''' <summary>
    ''' _oAdo runs the terminal query; _oComandoLocal gets its connection in Load and its text in
    ''' AlimentaCombo.
    ''' </summary>
    Private _oAdo As New Conexao.ADOSeven.GenericSql
    Private _oComandoLocal As New Conexao.GenericCommand
    ''' <summary>
    ''' Rebuilt on each AlimentaCombo call; VerificaIni and Sair filter it by terminal code.
    ''' </summary>
    Private _dtTerminal As DataTable

    ''' <summary>
    ''' Both buttons share this handler, so the payment-term and delivery-term panels stay usable
    ''' only while delivery is Yes, including when VerificaIni sets the buttons.
    ''' </summary>
    Private Sub EntregaRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles SimEntregaRadioButton.CheckedChanged, NaoEntregaRadioButton.CheckedChanged
        Try
            PrzPagtoPanel.Enabled = SimEntregaRadioButton.Checked
            PrzEntregaPanel.Enabled = SimEntregaRadioButton.Checked
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro EntregaRadioButton_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            ' KeyDown calls this handler directly, so disabling the button while Sair runs keeps a
            ' repeated F12 from starting a second save.
            If F12Button.Enabled Then
                F12Button.Enabled = False
                Sair()
                F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Re-enabled on failure so the user can try again.
            F12Button.Enabled = True
        End Try
    End Sub

    Private Sub ImpressaoComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ImpressaoComboBox.SelectedIndexChanged
        Try
            ' Every budget type (ORÇAMENTO, ORÇAMENTO_1, _2, _3) contains this text and clears the
            ' column count; any other type, such as TICKET, resets it to 80.
            If ImpressaoComboBox.Text.Trim.IndexOf("ORÇAMENTO") >= 0 Then
                ColunasComboBox.Text = ""
            Else
                ColunasComboBox.Text = "80"
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ImpressaoComboBox_SelectedIndexChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub PagtoSimRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles PagtoSimRadioButton.CheckedChanged, PagtoNaoRadioButton.CheckedChanged
        Try
            FormasPagtoPanel.Enabled = PagtoSimRadioButton.Checked
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PagtoSimRadioButton_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub AlimentaCombo()
        Try
            TerminalComboBox.Items.Clear()

            _oComandoLocal.CommandText = ComandoClass.SelectTerminal("", False, ProPublicas.sCodLoja)
            _dtTerminal = New DataTable
            ' The blank entry lets the user pick no terminal; an empty string sorts before every
            ' other item, so it stays first after sorting.
            TerminalComboBox.Items.Add("")

            If _oAdo.GenericReadSql(_dtTerminal, _oComandoLocal, "TB_TERMINAL") Then
                For Each dr As DataRow In _dtTerminal.Rows
                    ' Display format is the code left-padded to 3 characters, then " - ", then the
                    ' description; code "7" and description "CAIXA" give "  7 - CAIXA".
                    ' VerificaIni rebuilds this exact text to find the item, and Sair takes the
                    ' code back from it.
                    TerminalComboBox.Items.Add(objSTR.PadL(dr.Item("COD_TERMINAL").ToString.Trim, 3, " "c) & " - " & dr.Item("DSC_TERMINAL").ToString.Trim)
                Next
                ' A space sorts before a digit, so the padding keeps codes of up to three digits
                ' in numeric order: "  7" comes before " 12".
                TerminalComboBox.Sorted = True
            End If

        Catch ex As Exception
            Throw New Exception("Erro AlimentaCombo" & vbNewLine & ex.Message)
        End Try
    End Sub

    Private Sub FormInfo_Load(sender As Object, e As EventArgs) Handles Me.Load

        Try

            ' sWinDir is looked up only when still empty, and every ini path below is built by
            ' appending the file name straight onto it.
            If sWinDir = String.Empty Then
                objAUX.GetWindowsDir(sWinDir, "")
            End If

            objAUX.AjeitaPath(sWinDir, "\")

            ' The connection must be set before AlimentaCombo runs its query.
            _oComandoLocal.Connection = Conexao.GenericCommand.GenericConnection

            AlimentaCombo()
            ' HabilitaCampos runs after this, so the terminal branch in VerificaIni sees the
            ' combo's enabled state as it stands before HabilitaCampos changes it.
            VerificaIni()
            HabilitaCampos()

            ' Adds a blank choice to the column list, matching the empty column text used for
            ' budget print types.
            ColunasComboBox.Items.Add("")

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormInfo_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    Private Sub HabilitaCampos()
        Try
            ' Only a company whose COD_RAMO is "R" (in either case) gets the terminal controls.
            Dim bRamo As Boolean = drEmpresa("COD_RAMO").ToString.ToUpper = "R"

            TerminalLabel.Enabled = bRamo
            TerminalLabel.Visible = bRamo

            TerminalComboBox.Enabled = bRamo
            TerminalComboBox.Visible = bRamo

        Catch ex As Exception
            Throw New Exception("HabilitaCampos" & vbNewLine & ex.Message)
        End Try
    End Sub
    Private Sub VerificaIni()
        Try
            ' Only a stored "N" in any case selects No here, so any other value, including an
            ' empty one, selects Yes; for PAGAMENTO and the two PRAZO keys it is the reverse, and
            ' only "S" selects Yes.
            Dim sDado As String = "N"
            objINI.VarIni("ATENDIMENTO", "IDENTIFICA CLIENTE", sDado, sWinDir & "ellevan.ini", "RW")
            If sDado.ToUpper = "N" Then
                NaoClienteRadioButton.Checked = True
                SimClienteRadioButton.Checked = False
            Else
                SimClienteRadioButton.Checked = True
                NaoClienteRadioButton.Checked = False
            End If

            sDado = "N"
            objINI.VarIni("ATENDIMENTO", "DIGITA QUANTIDADE", sDado, sWinDir & "ellevan.ini", "RW")
            If sDado.ToUpper = "N" Then
                NaoQtdRadioButton.Checked = True
                SimQtdRadioButton.Checked = False
            Else
                SimQtdRadioButton.Checked = True
                NaoQtdRadioButton.Checked = False
            End If

            sDado = String.Empty
            objINI.VarIni("TELAS AUXILIARES", "EXECUTAR NO ATENDIMENTO", sDado, sWinDir & "ellevan.ini", "RW")
            ' A substring test, because this key can list several screen names; Sair writes back
            ' only "ACARTAO" or an empty string, so other names in the key are not kept.
            If sDado.ToUpper.IndexOf("ACARTAO") >= 0 Then
                SimACartaoRadioButton.Checked = True
                NaoACartaoRadioButton.Checked = False
            Else
                NaoACartaoRadioButton.Checked = True
                SimACartaoRadioButton.Checked = False
            End If

            sDado = String.Empty
            objINI.VarIni("TELAS AUXILIARES", "EXECUTAR APOS ORCAMENTO", sDado, sWinDir & "ellevan.ini", "RW")
            ' Same substring test as above, and Sair again writes back only "ENTREGA" or an empty
            ' string.
            If sDado.ToUpper.IndexOf("ENTREGA") >= 0 Then
                SimEntregaRadioButton.Checked = True
                NaoEntregaRadioButton.Checked = False
            Else
                NaoEntregaRadioButton.Checked = True
                SimEntregaRadioButton.Checked = False
            End If

            sDado = String.Empty
            objINI.VarIni("ATENDIMENTO", "PAGAMENTO", sDado, sWinDir & "ellevan.ini", "RW")
            If sDado.ToUpper = "S" Then
                PagtoSimRadioButton.Checked = True
                PagtoNaoRadioButton.Checked = False
            Else
                PagtoNaoRadioButton.Checked = True
                PagtoSimRadioButton.Checked = False
            End If

            sDado = String.Empty
            sDado = "SNNNNNN" 'Dinheiro,Cheque,Cartao,CartaoOn,Prazo,Outros,Pix
            objINI.VarIni("ATENDIMENTO", "FORMASPAGTO", sDado, sWinDir & "ellevan.ini", "RW")
            ' Short values are padded with "N", so "SS" becomes "SSNNNNN" and the later forms stay
            ' off; in longer values, characters past the seventh match no Case and are ignored.
            If sDado.Length < 7 Then
                sDado = objSTR.PadR(sDado, 7, "N"c)
            End If

            For i As Integer = 0 To sDado.Length - 1
                Select Case i
                    Case 0
                        DinheiroCheckBox.Checked = sDado.Substring(i, 1).ToUpper = "S"
                    Case 1
                        ChequeCheckBox.Checked = sDado.Substring(i, 1).ToUpper = "S"
                    Case 2
                        CartaoCheckBox.Checked = sDado.Substring(i, 1).ToUpper = "S"
                    Case 3
                        CartaoOnCheckBox.Checked = sDado.Substring(i, 1).ToUpper = "S"
                    Case 4
                        PrazoCheckBox.Checked = sDado.Substring(i, 1).ToUpper = "S"
                    Case 5
                        OutrosCheckBox.Checked = sDado.Substring(i, 1).ToUpper = "S"
                    Case 6
                        PixCheckBox.Checked = sDado.Substring(i, 1).ToUpper = "S"
                End Select
            Next

            ' Tipo Impressao
            Dim sTipo As String
            sTipo = "TICKET"
            objINI.VarIni("ATENDIMENTO", "TIPO IMPRESSAO", sTipo, sWinDir & "ellevan.ini", "RW")

            ' An empty stored type is replaced by TICKET and written back so the ini holds a
            ' value.
            If sTipo = String.Empty Then
                sTipo = "TICKET"
                objINI.VarIni("ATENDIMENTO", "TIPO IMPRESSAO", sTipo, sWinDir & "ellevan.ini", "W")
            End If

            If sTipo.ToUpper = "TICKET" Then
                ImpressaoComboBox.Text = "TICKET"
                ColunasComboBox.Enabled = True

                Dim sColunas As String = "80"
                objINI.VarIni("ATENDIMENTO", "IMPRESSAO", sColunas, sWinDir & "ellevan.ini", "RW")

                ' Only 110, 80, 30 and 45 are kept as read; any other stored value, including an
                ' empty one, shows 40.
                Select Case sColunas
                    Case "110"
                        ColunasComboBox.Text = "110"
                    Case "80"
                        ColunasComboBox.Text = "80"
                    Case "30"
                        ColunasComboBox.Text = "30"
                    Case "45"
                        ColunasComboBox.Text = "45"
                    Case Else
                        ColunasComboBox.Text = "40"
                End Select

            ElseIf sTipo.ToUpper = "ORÇAMENTO" Then
                ImpressaoComboBox.Text = "ORÇAMENTO"
                ColunasComboBox.Text = ""
            ElseIf sTipo.ToUpper = "ORÇAMENTO_1" Then
                ImpressaoComboBox.Text = "ORÇAMENTO_1"
                ColunasComboBox.Text = ""
            ElseIf sTipo.ToUpper = "ORÇAMENTO_2" Then
                ImpressaoComboBox.Text = "ORÇAMENTO_2"
                ColunasComboBox.Text = ""
            ElseIf sTipo.ToUpper = "ORÇAMENTO_3" Then
                ImpressaoComboBox.Text = "ORÇAMENTO_3"
                ColunasComboBox.Text = ""
            End If

            If TerminalComboBox.Enabled Then
                sTipo = ""
                objINI.VarIni("ATENDIMENTO", "Terminal Atendimento", sTipo, sWinDir & "ellevan.ini", "RW")

                If Not String.IsNullOrEmpty(sTipo) Then
                    ' Single quotes are doubled so the code fits inside the filter's quoted
                    ' literal: A'B becomes 'A''B'.
                    _strInfo.drTerminal = _dtTerminal.Select("COD_TERMINAL = '" & sTipo.Replace("'", "''") & "'")

                    If _strInfo.drTerminal IsNot Nothing AndAlso _strInfo.drTerminal.Count > 0 Then
                        ' The display text is rebuilt from the first matching row so IndexOf can
                        ' find the item; if no item matches, the selection stays as it was, but
                        ' drTerminal keeps the rows.
                        sTipo = objSTR.PadL(_strInfo.drTerminal(0).Item("COD_TERMINAL").ToString.Trim, 3, " "c) & " - " & _strInfo.drTerminal(0).Item("DSC_TERMiNAL").ToString.Trim
                        Dim iPos As Integer = TerminalComboBox.Items.IndexOf(sTipo)

                        If iPos >= 0 Then
                            TerminalComboBox.SelectedIndex = iPos
                        End If
                    End If
                End If
            End If

            sDado = String.Empty
            objINI.VarIni("ATENDIMENTO", "PRAZO PAGAMENTO", sDado, sWinDir & "ellevan.ini", "RW")
            If sDado.ToUpper = "S" Then
                PrzPagtoSimRadioButton.Checked = True
                PrzPagtoNaoRadioButton.Checked = False
            Else
                PrzPagtoNaoRadioButton.Checked = True
                PrzPagtoSimRadioButton.Checked = False
            End If

            sDado = String.Empty
            objINI.VarIni("ATENDIMENTO", "PRAZO ENTREGA", sDado, sWinDir & "ellevan.ini", "RW")
            If sDado.ToUpper = "S" Then
                PrzEntSimRadioButton.Checked = True
                PrzEntNaoRadioButton.Checked = False
            Else
                PrzEntNaoRadioButton.Checked = True
                PrzEntSimRadioButton.Checked = False
            End If

        Catch ex As Exception
            Throw New Exception("VerificaIni" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each setting is written to the ini with "W" and copied into _strInfo one after another; if
    ''' any write throws, the earlier ones are already saved and the form stays open.
    ''' </summary>
    Private Sub Sair()
        Dim sX As String = String.Empty
        Try

            _strInfo.bIdentifica = SimClienteRadioButton.Checked
            sX = IIf(NaoClienteRadioButton.Checked, "N", "S")
            objINI.VarIni("ATENDIMENTO", "IDENTIFICA CLIENTE", sX, sWinDir & "ellevan.ini", "W")

            _strInfo.bDigitaQtd = SimQtdRadioButton.Checked
            sX = IIf(NaoQtdRadioButton.Checked, "N", "S")
            objINI.VarIni("ATENDIMENTO", "DIGITA QUANTIDADE", sX, sWinDir & "ellevan.ini", "W")

            _strInfo.bACartao = SimACartaoRadioButton.Checked
            sX = IIf(NaoACartaoRadioButton.Checked, String.Empty, "ACARTAO")
            objINI.VarIni("TELAS AUXILIARES", "EXECUTAR NO ATENDIMENTO", sX, sWinDir & "ellevan.ini", "W")

            _strInfo.bEntrega = SimEntregaRadioButton.Checked
            sX = IIf(NaoEntregaRadioButton.Checked, String.Empty, "ENTREGA")
            objINI.VarIni("TELAS AUXILIARES", "EXECUTAR APOS ORCAMENTO", sX, sWinDir & "ellevan.ini", "W")

            sX = ImpressaoComboBox.Text.Trim
            ' An empty print type is saved as TICKET, the same default VerificaIni uses.
            If sX = String.Empty Then sX = "TICKET"
            objINI.VarIni("ATENDIMENTO", "TIPO IMPRESSAO", sX, sWinDir & "ellevan.ini", "W")
            _strInfo.sTipoIMpressao = sX

            sX = ColunasComboBox.Text.Trim
            ' An empty column count becomes "80" for TICKET and "0" for budget types, so callers
            ' get "0" as sImpressao for budgets unless the user typed a value.
            If sX = String.Empty AndAlso ImpressaoComboBox.Text.Trim = "TICKET" Then
                sX = "80"
            ElseIf sX = String.Empty AndAlso ImpressaoComboBox.Text.Trim.IndexOf("ORÇAMENTO") >= 0 Then
                sX = "0"
            End If

            objINI.VarIni("ATENDIMENTO", "IMPRESSAO", sX, sWinDir & "ellevan.ini", "W")
            _strInfo.sImpressao = sX

            If TerminalComboBox.SelectedIndex <> -1 Then
                ' The code is the text before the " - " separator added in AlimentaCombo, with the
                ' padding trimmed.
                sX = objSTR.RetString(TerminalComboBox.SelectedItem.ToString, "-", 1).Trim
            Else
                sX = ""
            End If

            objINI.VarIni("ATENDIMENTO", "Terminal Atendimento", sX, sWinDir & "ellevan.ini", "W")

            If Not String.IsNullOrEmpty(sX) Then
                ' The rows are looked up again from the current selection, so drTerminal reflects
                ' what the user picked, not what VerificaIni loaded.
                _strInfo.drTerminal = _dtTerminal.Select("COD_TERMINAL = '" & sX.Replace("'", "''") & "'")
            Else
                ' With no code, callers get Nothing rather than an empty array and must check for
                ' both.
                _strInfo.drTerminal = Nothing
            End If

            _strInfo.bPagamento = PagtoSimRadioButton.Checked
            sX = IIf(_strInfo.bPagamento, "S", "N")
            objINI.VarIni("ATENDIMENTO", "PAGAMENTO", sX, sWinDir & "ellevan.ini", "W")

            With _strInfo.strHabPagto
                .bDInheiro = DinheiroCheckBox.Checked
                .bCheque = ChequeCheckBox.Checked
                .bCartao = CartaoCheckBox.Checked
                .bCartaoOn = CartaoOnCheckBox.Checked
                .bPrazo = PrazoCheckBox.Checked
                .bOutros = OutrosCheckBox.Checked
                .bPix = PixCheckBox.Checked
            End With

            ' Rebuilt in the same seven-position order VerificaIni parses: only Dinheiro and Pix
            ' checked gives "SNNNNNS".
            sX = String.Empty
            sX &= IIf(DinheiroCheckBox.Checked, "S", "N")
            sX &= IIf(ChequeCheckBox.Checked, "S", "N")
            sX &= IIf(CartaoCheckBox.Checked, "S", "N")
            sX &= IIf(CartaoOnCheckBox.Checked, "S", "N")
            sX &= IIf(PrazoCheckBox.Checked, "S", "N")
            sX &= IIf(OutrosCheckBox.Checked, "S", "N")
            sX &= IIf(PixCheckBox.Checked, "S", "N")

            objINI.VarIni("ATENDIMENTO", "FORMASPAGTO", sX, sWinDir & "ellevan.ini", "W")

            _strInfo.bPrzPagamento = PrzPagtoSimRadioButton.Checked
            sX = IIf(_strInfo.bPrzPagamento, "S", "N")
            objINI.VarIni("ATENDIMENTO", "PRAZO PAGAMENTO", sX, sWinDir & "ellevan.ini", "W")

            _strInfo.bPrzEntrega = PrzEntSimRadioButton.Checked
            sX = IIf(_strInfo.bPrzEntrega, "S", "N")
            objINI.VarIni("ATENDIMENTO", "PRAZO ENTREGA", sX, sWinDir & "ellevan.ini", "W")
            ' Closing comes last, so the form closes only after every setting has been saved.
            Me.Close()

        Catch ex As Exception
            Throw New Exception("Sair" & vbNewLine & ex.Message)
        End Try
    End Sub

    Private Sub FormInfo_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Windows.Forms.Keys.F12
                    ' F12 goes through the button handler so the same re-entry guard and error
                    ' handling apply.
                    F12Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormInfo_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
