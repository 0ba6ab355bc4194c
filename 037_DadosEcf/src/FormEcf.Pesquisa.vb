' Loads and shows the ECF reduction data (header totals plus up to twelve tax rows) for one store,
' terminal and reduction date. On load the form picks the store, fills the terminal combo, chooses
' a date, and then runs LocalizarDados, which checks the inputs and calls PesquisaECF to query and
' fill the fields. Limpatela clears the screen before and after each search. All queries share
' _oComando, whose connection is set once in Load. _oObjectFocus holds the control chosen during
' Load, and FormEcf_Shown focuses it once the form is visible.
Imports System.Data
Imports System.Data.OleDb
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Almevik

Partial Public Class FormEcf
    Inherits System.Windows.Forms.Form

    Private Sub FormEcf_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' Created before the Try so that the Finally block can dispose it on every path, including
        ' when the store picker is never shown.
        Dim frm As New Almevik.FormLoja
        ' -1 means no terminal is selected; it stays -1 when no terminal number was passed in.
        Dim iRegistro As Integer = -1

        Try

            ' Runs before the rest of the setup, so any Enabled value set later (such as the date
            ' box) overrides what Habilitar did.
            Call Habilitar()

            Dim _dtTerminal As New DataTable
            Dim _dtData As New DataTable

            ' The connection is set once here, and every later command text (terminal list, last
            ' date, ECF header and details) reuses it.
            _oComando.Connection = Conexao.GenericCommand.GenericConnection

            ' The store picker is shown only in multi-store mode when no terminal was preset;
            ' otherwise the global store code is used.
            If Almevik.ProPublicas.bMultiloja AndAlso String.IsNullOrEmpty(_sNroTerminal) Then
                frm.bUnico = True
                frm.ShowDialog(Me)
                ' Cancelling the picker or confirming it with no store selected closes the form
                ' and leaves Load; the Finally block still disposes the picker.
                If frm.bSair Then
                    Sair()
                    Exit Sub

                ElseIf frm.arrCodLojas.Count <= 0 Then
                    Sair()
                    Exit Sub

                End If

                ' Only the first selected store is used, even if the picker returned more than
                ' one.
                _sCodLoja = CStr(frm.arrCodLojas(0))

            Else
                _sCodLoja = Almevik.ProPublicas.sCodLoja

            End If

            ReducaoMaskedTextBox.InsertKeyMode = Windows.Forms.InsertKeyMode.Overwrite

            ' The columns and a blank row are added before the read, so the combo can offer an
            ' empty entry and the table is never empty when it is bound.
            _dtTerminal.Columns.Add("COD_TERMINAL")
            _dtTerminal.Columns.Add("DSC_TERMINAL")
            _dtTerminal.Rows.Add("", "")

            _oComando.CommandText = ComandoClass.SelectTerminal(_sCodLoja)

            If _oAdo.GenericReadSql(_dtTerminal, _oComando, "TB_TERMINAL", Nothing, True) Then
                If _dtTerminal.Rows.Count > 0 Then
                    With TerminalComboBox
                        .DataSource = _dtTerminal
                        ' The combo's Text is the terminal code, and later queries read that Text
                        ' rather than SelectedValue.
                        .DisplayMember = "COD_TERMINAL"
                        .ValueMember = "DSC_TERMINAL"
                    End With
                End If
            End If

            ' The date box is editable only when no date was passed in. Because this runs after
            ' Habilitar, it also re-enables the box in consultation mode.
            ReducaoMaskedTextBox.Enabled = String.IsNullOrEmpty(_sData)

            If Not String.IsNullOrEmpty(_sNroTerminal) Then
                ' The index returned by FindInCombo for the trimmed terminal number becomes the
                ' combo's SelectedIndex.
                iRegistro = FindInCombo(TerminalComboBox.Items, _sNroTerminal.Trim())
            End If
            TerminalComboBox.SelectedIndex = iRegistro

            ' With no date passed in, the last reduction date of the chosen terminal is looked up.
            ' If there is no terminal or no stored date, the company's previous billing date is
            ' suggested without running a search.
            If String.IsNullOrEmpty(_sData) Then
                If iRegistro >= 0 Then
                    ' The query uses the selected terminal code and the store chosen above.
                    _oComando.CommandText = ComandoClass.SelectDadosECFUltimaData(TerminalComboBox.Text.ToString.Trim, _sCodLoja)

                    _oAdo.GenericReadSql(_dtData, _oComando, "TB_TERMINAL_DATA", Nothing, True)
                Else
                    'Se não tiver um terminal... força a seleção de um
                    _oObjectFocus = TerminalComboBox
                End If

                ' _dtData stays empty when no terminal was selected, so that case falls through to
                ' the suggested date.
                If _dtData IsNot Nothing AndAlso _dtData.Rows.Count > 0 Then
                    ' The first returned row is taken as the terminal's last date and converted by
                    ' DToC into the text shown in the masked box.
                    ReducaoMaskedTextBox.Text = _oData.DToC(CDate(_dtData.Rows(0).Item("DTA_ECF")))
                    Call LocalizarDados()
                    _oObjectFocus = ReducaoMaskedTextBox
                Else
                    'Sujerido a ultima data - mas não faz assoc
                    ReducaoMaskedTextBox.Text = _oData.DToC(CDate(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO_ANTERIOR").ToString))
                End If
            Else
                ' The passed date string is converted by SToC, and the search runs right away for
                ' that date.
                ReducaoMaskedTextBox.Text = _oData.SToC(_sData)
                Call LocalizarDados()

                ' In consultation mode Habilitar disables NumSerieTextBox, so focus falls back to
                ' the date box.
                If NumSerieTextBox.Enabled Then
                    _oObjectFocus = NumSerieTextBox
                Else
                    _oObjectFocus = ReducaoMaskedTextBox
                End If
            End If

        Catch ex As Exception
            ' Any load error, including the exception that LocalizarDados rethrows, is shown in a
            ' message box and the form stays open.
            MessageBox.Show(Me, ex.Message, "Erro FormEcf_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            frm.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Focus is applied here rather than in Load because controls can only take focus once the form
    ''' is visible. The reference is then cleared, so this happens only on the first show.
    ''' </summary>
    Private Sub FormEcf_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        If _oObjectFocus IsNot Nothing Then
            _oObjectFocus.Focus()
            _oObjectFocus.SelectAll()
            _oObjectFocus = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Acts only in consultation mode. It walks only the form's top-level Controls, leaves labels
    ''' and F9Button untouched, and disables other buttons, text boxes and masked boxes. Combo boxes
    ''' are not touched, so the terminal can still be changed.
    ''' </summary>
    Private Sub Habilitar()

        If _tpConexao = TipoConexao.Consulta Then
            For Each oControle As Control In Me.Controls
                If TypeOf oControle Is Label Then
                ElseIf TypeOf oControle Is Button Then
                    If CType(oControle, Button) IsNot F9Button Then
                        CType(oControle, Button).Enabled = False
                    End If
                ElseIf TypeOf oControle Is TextBox Then
                    CType(oControle, TextBox).Enabled = False
                ElseIf TypeOf oControle Is MaskedTextBox Then
                    CType(oControle, MaskedTextBox).Enabled = False
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Clears the header fields and all twelve tax rows, then resets the time mask to "00:00:00" so
    ''' it still fits its mask. When bTodos is True it also deselects the terminal and resets the
    ''' date.
    ''' </summary>
    Private Sub Limpatela(ByVal bTodos As Boolean)
        Try
            ContadorRedZTextBox.Text = String.Empty
            ContadorReinicioTextBox.Text = String.Empty
            CooInicialTextBox.Text = String.Empty
            CooFinalTextBox.Text = String.Empty
            CooReducaoZTextBox.Text = String.Empty
            GtFinalTextBox.Text = String.Empty
            GTInicialTextBox.Text = String.Empty
            HoraEmissaoMaskedTextBox.Text = "00:00:00"
            NumCFInicialTextBox.Text = String.Empty
            NumCFFinalTextBox.Text = String.Empty
            NumSerieTextBox.Text = String.Empty
            QtdCanceladosTextBox.Text = String.Empty
            ValorAcrescimoTextBox.Text = String.Empty
            ValorCancelamentosTextBox.Text = String.Empty
            ValorDescontosTextBox.Text = String.Empty
            ValorNFiscalTextBox.Text = String.Empty
            VendaBrutaTextBox.Text = String.Empty

            Cod1TextBox.Text = String.Empty
            Aliq1TextBox.Text = String.Empty
            Vlr1TextBox.Text = String.Empty
            Icm1TextBox.Text = String.Empty

            Cod2TextBox.Text = String.Empty
            Aliq2TextBox.Text = String.Empty
            Vlr2TextBox.Text = String.Empty
            Icm2TextBox.Text = String.Empty

            Cod3TextBox.Text = String.Empty
            Aliq3TextBox.Text = String.Empty
            Vlr3TextBox.Text = String.Empty
            Icm3TextBox.Text = String.Empty

            Cod4TextBox.Text = String.Empty
            Aliq4TextBox.Text = String.Empty
            Vlr4TextBox.Text = String.Empty
            Icm4TextBox.Text = String.Empty

            Cod5TextBox.Text = String.Empty
            Aliq5TextBox.Text = String.Empty
            Vlr5TextBox.Text = String.Empty
            Icm5TextBox.Text = String.Empty

            Cod6TextBox.Text = String.Empty
            Aliq6TextBox.Text = String.Empty
            Vlr6TextBox.Text = String.Empty
            Icm6TextBox.Text = String.Empty

            Cod7TextBox.Text = String.Empty
            Aliq7TextBox.Text = String.Empty
            Vlr7TextBox.Text = String.Empty
            Icm7TextBox.Text = String.Empty

            Cod8TextBox.Text = String.Empty
            Aliq8TextBox.Text = String.Empty
            Vlr8TextBox.Text = String.Empty
            Icm8TextBox.Text = String.Empty

            Cod9TextBox.Text = String.Empty
            Aliq9TextBox.Text = String.Empty
            Vlr9TextBox.Text = String.Empty
            Icm9TextBox.Text = String.Empty

            Cod10TextBox.Text = String.Empty
            Aliq10TextBox.Text = String.Empty
            Vlr10TextBox.Text = String.Empty
            Icm10TextBox.Text = String.Empty

            Cod11TextBox.Text = String.Empty
            Aliq11TextBox.Text = String.Empty
            Vlr11TextBox.Text = String.Empty
            Icm11TextBox.Text = String.Empty

            Cod12TextBox.Text = String.Empty
            Aliq12TextBox.Text = String.Empty
            Vlr12TextBox.Text = String.Empty
            Icm12TextBox.Text = String.Empty

            Call AtualizarCamposNumericos("I")

            If bTodos Then
                TerminalComboBox.SelectedIndex = -1
                ' Unlike Load, this writes the raw CStr of the company's previous billing date
                ' rather than a DToC-formatted value.
                ReducaoMaskedTextBox.Text = CStr(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO_ANTERIOR"))
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Limpatela", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    ''' <summary>
    ''' Searches only when both a terminal and a date are present; otherwise it returns False
    ''' without querying. For example, an empty date mask "  /  /" becomes "    " after removing the
    ''' slashes, which trims to empty, so no search runs.
    ''' </summary>
    Private Function LocalizarDados() As Boolean
        Dim bRetorno As Boolean = False
        Try

            If TerminalComboBox.Text.Trim <> String.Empty Then

                If ReducaoMaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then

                    bRetorno = PesquisaECF()

                    ' After a failed search, or always in consultation mode, focus returns to the
                    ' date box (only if it is enabled) so another date can be typed.
                    If Not bRetorno OrElse _tpConexao = TipoConexao.Consulta Then
                        If ReducaoMaskedTextBox.Enabled Then
                            ReducaoMaskedTextBox.Focus()
                            ReducaoMaskedTextBox.SelectAll()
                            ReducaoMaskedTextBox.Select(0, ReducaoMaskedTextBox.TextLength)
                        End If
                    End If

                End If
            End If
        Catch ex As Exception
            ' The error is wrapped with the method name and rethrown, so the caller's Catch
            ' reports it.
            Throw New Exception("LocalizarDados: " & vbNewLine & ex.Message)
        End Try

        Return bRetorno

    End Function

    ''' <summary>
    ''' Shows a wait alert, clears the screen, reads the ECF header row for store, date and
    ''' terminal, and then reads the tax rows using the same parameters. Returns True only when a
    ''' header row was found.
    ''' </summary>
    Private Function PesquisaECF() As Boolean
        Dim bRetorno As Boolean = False
        Dim oMsg As New Auxiliares.FrmShowAlert

        Try
            ' New tables are created on each search, so rows from a previous search never mix with
            ' the new results.
            _dtEcf = New DataTable
            _dtDadosEcf = New DataTable

            oMsg = New Auxiliares.FrmShowAlert
            oMsg.lblMSG.Text = "Pesquisando Informações Ecf, Aguarde"
            oMsg.Show(Me)
            ' These refreshes paint the alert before the blocking query starts; without them the
            ' message could appear blank.
            oMsg.lblMSG.Refresh()
            oMsg.Refresh()

            ' Clearing first means that fields with no new value do not keep data from the last
            ' terminal or date.
            Limpatela(False)

            _oComando.CommandText = ComandoClass.SelectECF()

            ' The parameters are cleared so that values from an earlier search are not added
            ' twice. The date is converted from the box text by CToS before it is bound.
            With _oComando.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", _sCodLoja)
                .AddWithValue("@DTAECF", _oData.CToS(ReducaoMaskedTextBox.Text))
                .AddWithValue("@NROTERMINAL", TerminalComboBox.Text.Trim)
            End With

            If _oAdo.GenericReadSql(_dtEcf, _oComando, "TB_ECF", Nothing, True) AndAlso _dtEcf.Rows.Count > 0 Then

                With _dtEcf.Rows(0)
                    ContadorRedZTextBox.Text = .Item("NRO_REDUCAOZ").ToString.Trim
                    ContadorReinicioTextBox.Text = .Item("NRO_REINICIO").ToString.Trim
                    CooInicialTextBox.Text = .Item("COO_INICIAL").ToString.Trim
                    CooFinalTextBox.Text = .Item("COO_FINAL").ToString.Trim
                    CooReducaoZTextBox.Text = .Item("COO_REDUCAOZ").ToString.Trim
                    ' Monetary values use ProPublicas.iCasasVlr decimal places, while the tax rate
                    ' below is always formatted with 2 decimal places.
                    GtFinalTextBox.Text = objAUX.FormatDec(CStr(.Item("NRO_GTFINAL")), ProPublicas.iCasasVlr, True)
                    GTInicialTextBox.Text = objAUX.FormatDec(CStr(.Item("NRO_GTINICIAL")), ProPublicas.iCasasVlr, True)
                    ' Only the time part of DTA_REDUCAO is shown, produced by DToHS.
                    HoraEmissaoMaskedTextBox.Text = _oData.DToHS(CDate(.Item("DTA_REDUCAO")))
                    NumCFInicialTextBox.Text = CStr(.Item("NRO_VENDA_INICIAL"))
                    NumCFFinalTextBox.Text = CStr(.Item("NRO_VENDA_FINAL"))
                    NumSerieTextBox.Text = CStr(.Item("NRO_SERIE"))
                    QtdCanceladosTextBox.Text = CStr(.Item("QTD_CANCELADO"))
                    ValorAcrescimoTextBox.Text = objAUX.FormatDec(CStr(.Item("VLR_ACRESCIMO")), ProPublicas.iCasasVlr, True)
                    ValorCancelamentosTextBox.Text = objAUX.FormatDec(CStr(.Item("VLR_CANCELAMENTO")), ProPublicas.iCasasVlr, True)
                    ValorDescontosTextBox.Text = objAUX.FormatDec(CStr(.Item("VLR_DESCONTO")), ProPublicas.iCasasVlr, True)
                    ValorNFiscalTextBox.Text = objAUX.FormatDec(CStr(.Item("VLR_NAO_FISCAL")), ProPublicas.iCasasVlr, True)
                    VendaBrutaTextBox.Text = objAUX.FormatDec(CStr(.Item("VLR_BRUTO")), ProPublicas.iCasasVlr, True)
                End With

                ' The detail query runs without clearing the parameters, so it reuses @CODLOJA,
                ' @DTAECF and @NROTERMINAL from the header query.
                _oComando.CommandText = ComandoClass.SelectDadosEcf()

                If _oAdo.GenericReadSql(_dtDadosEcf, _oComando, "TB_DADOS_ECF", Nothing, True) AndAlso _dtDadosEcf.Rows.Count > 0 Then

                    ' Row index n fills tax row n+1. Rows past the twelfth match no Case and are
                    ' ignored. With fewer rows, the remaining boxes stay blank from Limpatela: for
                    ' example, 3 rows fill rows 1 to 3 and leave rows 4 to 12 empty.
                    For iLinha As Integer = 0 To _dtDadosEcf.Rows.Count - 1
                        With _dtDadosEcf.Rows(iLinha)
                            Select Case iLinha
                                Case 0
                                    Cod1TextBox.Text = CStr(.Item("COD_TRIBUTADO"))
                                    Aliq1TextBox.Text = objAUX.FormatDec(CStr(.Item("PER_TRIBUTACAO")), 2, True)
                                    Vlr1TextBox.Text = objAUX.FormatDec(CStr(.Item("VLR_VENDA")), ProPublicas.iCasasVlr, True)
                                    Icm1TextBox.Text = objAUX.FormatDec(CStr(.Item("VLR_ICM")), ProPublicas.iCasasVlr, True)

                                Case 1
                                    Cod2TextBox.Text = CStr(.Item("COD_TRIBUTADO"))
                                    Aliq2TextBox.Text = objAUX.FormatDec(CStr(.Item("PER_TRIBUTACAO")), 2, True)
                                    Vlr2TextBox.Text = objAUX.FormatDec(CStr(.Item("VLR_VENDA")), ProPublicas.iCasasVlr, True)
                                    Icm2TextBox.Text = objAUX.FormatDec(CStr(.Item("VLR_ICM")), ProPublicas.iCasasVlr, True)

                                Case 2
                                    Cod3TextBox.Text = CStr(.Item("COD_TRIBUTADO"))
                                    Aliq3TextBox.Text = objAUX.FormatDec(CStr(.Item("PER_TRIBUTACAO")), 2, True)
                                    Vlr3TextBox.Text = objAUX.FormatDec(CStr(.Item("VLR_VENDA")), ProPublicas.iCasasVlr, True)
                                    Icm3TextBox.Text = objAUX.FormatDec(CStr(.Item("VLR_ICM")), ProPublicas.iCasasVlr, True)

                                Case 3
                                    Cod4TextBox.Text = CStr(.Item("COD_TRIBUTADO"))
                                    Aliq4TextBox.Text = objAUX.FormatDec(CStr(.Item("PER_TRIBUTACAO")), 2, True)
                                    Vlr4TextBox.Text = objAUX.FormatDec(CStr(.Item("VLR_VENDA")), ProPublicas.iCasasVlr, True)
                                    Icm4TextBox.Text = objAUX.FormatDec(CStr(.Item("VLR_ICM")), ProPublicas.iCasasVlr, True)

                                Case 4
                                    Cod5TextBox.Text = CStr(.Item("COD_TRIBUTADO"))
                                    Aliq5TextBox.Text = objAUX.FormatDec(CStr(.Item("PER_TRIBUTACAO")), 2, True)
                                    Vlr5TextBox.Text = objAUX.FormatDec(CStr(.Item("VLR_VENDA")), ProPublicas.iCasasVlr, True)
                                    Icm5TextBox.Text = objAUX.FormatDec(CStr(.Item("VLR_ICM")), ProPublicas.iCasasVlr, True)

                                Case 5
                                    Cod6TextBox.Text = CStr(.Item("COD_TRIBUTADO"))
                                    Aliq6TextBox.Text = objAUX.FormatDec(CStr(.Item("PER_TRIBUTACAO")), 2, True)
                                    Vlr6TextBox.Text = objAUX.FormatDec(CStr(.Item("VLR_VENDA")), ProPublicas.iCasasVlr, True)
                                    Icm6TextBox.Text = objAUX.FormatDec(CStr(.Item("VLR_ICM")), ProPublicas.iCasasVlr, True)

                                Case 6
                                    Cod7TextBox.Text = CStr(.Item("COD_TRIBUTADO"))
                                    Aliq7TextBox.Text = objAUX.FormatDec(CStr(.Item("PER_TRIBUTACAO")), 2, True)
                                    Vlr7TextBox.Text = objAUX.FormatDec(CStr(.Item("VLR_VENDA")), ProPublicas.iCasasVlr, True)
                                    Icm7TextBox.Text = objAUX.FormatDec(CStr(.Item("VLR_ICM")), ProPublicas.iCasasVlr, True)

                                Case 7
                                    Cod8TextBox.Text = CStr(.Item("COD_TRIBUTADO"))
                                    Aliq8TextBox.Text = objAUX.FormatDec(CStr(.Item("PER_TRIBUTACAO")), 2, True)
                                    Vlr8TextBox.Text = objAUX.FormatDec(CStr(.Item("VLR_VENDA")), ProPublicas.iCasasVlr, True)
                                    Icm8TextBox.Text = objAUX.FormatDec(CStr(.Item("VLR_ICM")), ProPublicas.iCasasVlr, True)

                                Case 8
                                    Cod9TextBox.Text = CStr(.Item("COD_TRIBUTADO"))
                                    Aliq9TextBox.Text = objAUX.FormatDec(CStr(.Item("PER_TRIBUTACAO")), 2, True)
                                    Vlr9TextBox.Text = objAUX.FormatDec(CStr(.Item("VLR_VENDA")), ProPublicas.iCasasVlr, True)
                                    Icm9TextBox.Text = objAUX.FormatDec(CStr(.Item("VLR_ICM")), ProPublicas.iCasasVlr, True)

                                Case 9
                                    Cod10TextBox.Text = CStr(.Item("COD_TRIBUTADO"))
                                    Aliq10TextBox.Text = objAUX.FormatDec(CStr(.Item("PER_TRIBUTACAO")), 2, True)
                                    Vlr10TextBox.Text = objAUX.FormatDec(CStr(.Item("VLR_VENDA")), ProPublicas.iCasasVlr, True)
                                    Icm10TextBox.Text = objAUX.FormatDec(CStr(.Item("VLR_ICM")), ProPublicas.iCasasVlr, True)

                                Case 10
                                    Cod11TextBox.Text = CStr(.Item("COD_TRIBUTADO"))
                                    Aliq11TextBox.Text = objAUX.FormatDec(CStr(.Item("PER_TRIBUTACAO")), 2, True)
                                    Vlr11TextBox.Text = objAUX.FormatDec(CStr(.Item("VLR_VENDA")), ProPublicas.iCasasVlr, True)
                                    Icm11TextBox.Text = objAUX.FormatDec(CStr(.Item("VLR_ICM")), ProPublicas.iCasasVlr, True)

                                Case 11
                                    Cod12TextBox.Text = CStr(.Item("COD_TRIBUTADO"))
                                    Aliq12TextBox.Text = objAUX.FormatDec(CStr(.Item("PER_TRIBUTACAO")), 2, True)
                                    Vlr12TextBox.Text = objAUX.FormatDec(CStr(.Item("VLR_VENDA")), ProPublicas.iCasasVlr, True)
                                    Icm12TextBox.Text = objAUX.FormatDec(CStr(.Item("VLR_ICM")), ProPublicas.iCasasVlr, True)

                            End Select
                        End With
                    Next
                End If
                ' Success depends only on the header row, so it is True even when no tax rows come
                ' back.
                bRetorno = True

            Else
                ' The alert is closed before the message box so that it does not stay on top of
                ' it; the Finally block calls FechaShow again.
                FechaShow(oMsg)

                ' The "not found" message appears only while the terminal combo is enabled;
                ' otherwise the screen is simply cleared.
                If TerminalComboBox.Enabled Then
                    MessageBox.Show(Me, "Não Localizado Informações Ecf ." & vbNewLine & _
                                    "Terminal : " & TerminalComboBox.Text.Trim & vbNewLine & _
                                    "Data Redução : " & ReducaoMaskedTextBox.Text, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                Limpatela(False)

            End If
        Catch ex As Exception
            ' Errors are reported here and not rethrown, so the method returns False and
            ' LocalizarDados sees an ordinary failure.
            MessageBox.Show(Me, ex.Message, "Erro PesquisaECF", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            FechaShow(oMsg)

        End Try

        Return bRetorno

    End Function

    ''' <summary>
    ''' Used from Load when no store is chosen. It requests the close from inside the Load handler,
    ''' and Load exits right after calling it.
    ''' </summary>
    Private Sub Sair()
        Try
            Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

End Class
