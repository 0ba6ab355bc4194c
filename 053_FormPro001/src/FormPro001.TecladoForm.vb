' Keyboard handling for the product form. The key-down handler on the tab control turns function
' keys into calls of the matching button handlers, PageUp and PageDown into record navigation, and
' a few letter keys into hidden actions. Per-field handlers move focus on Enter along fixed chains
' of fallbacks. Combo boxes that list an "ADICIONAR..." entry open a table-editing dialog on Enter
' and then refill themselves. Numeric boxes pass each typed character to FormatVal.Valor, and
' Delete is replayed to it as a character. State is shared through the _bAlt, _bD and _bE flags,
' the loaded record _drPesquisa and _frmCadtab.
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports Auxiliares
Imports Conexao
Imports Almevik

Partial Public Class FormPro001
    Inherits Form

    ''' <summary>
    ''' Central shortcut dispatcher wired to the tab control's KeyDown. The flags _bAlt, _bD and _bE
    ''' form a key sequence: each step exits early, so the reset at the end is skipped, and any
    ''' other key that reaches the end clears all three. Trace: Alt sets _bAlt, then D sets _bD,
    ''' then E sets _bE, and finally M unlocks DcalculadaTextBox. Pressing D without Alt first falls
    ''' through and resets everything.
    ''' </summary>
    Private Sub FormPro001_KeyDown(sender As Object, e As KeyEventArgs) Handles ProdutoTabControl.KeyDown
        Dim fDs As New FormLogSql

        Try
            Select Case e.KeyCode
                ' Keys.Menu is the Alt key itself; exiting here keeps _bAlt set for the next key.
                Case Keys.Menu
                    _bAlt = True
                    Exit Sub
                Case Keys.ControlKey
                    Proxima_Loja()
                Case Keys.D
                    ' Without _bAlt this case does nothing and the flags are cleared below, so D
                    ' only counts directly after Alt.
                    If _bAlt Then
                        _bD = True
                        Exit Sub
                    End If
                Case Keys.E
                    If _bAlt AndAlso _bD Then
                        _bE = True
                        Exit Sub
                    End If
                ' F1 opens FormOcor001 modally for the current product with cTipo "P". In
                ' multi-store mode the store code is the first entry of _frmLoja.arrCodLojas;
                ' otherwise it is the COD_LOJA column of drEmpresa.
                Case Keys.F1
                    Dim frm As New FormOcor001
                    frm.cTipo = "P"c
                    If bMultiloja Then
                        frm.sCodLoja = Trim(_frmLoja.arrCodLojas.Item(0).ToString)
                    Else
                        frm.sCodLoja = Trim(drEmpresa("COD_LOJA").ToString)
                    End If
                    frm.sCodProd = Trim(CodigoTextBox.Text)

                    frm.ShowDialog()
                ' F3 to F12 are routed to the same handlers as the on-screen buttons with a fresh
                ' EventArgs, so keyboard and mouse take the same path.
                Case Keys.F3
                    F3Button_Click(sender, New System.EventArgs)
                Case Keys.F4
                    F4Button_Click(sender, New System.EventArgs)
                Case Keys.F5
                    F5Button_Click(sender, New System.EventArgs)
                Case Keys.F6
                    F6Button_Click(sender, New System.EventArgs)
                Case Keys.F7
                    F7Button_Click(sender, New System.EventArgs)
                Case Keys.F8
                    F8Button_Click(sender, New System.EventArgs)
                Case Keys.F9
                    F9Button_Click(sender, New System.EventArgs)
                ' The F10 handler depends on the visible tab: the fiscal tab and the info tab each
                ' have their own, and any other tab uses F10Button_Click. Tabs are compared by
                ' Name.
                Case Keys.F10
                    If ProdutoTabControl.SelectedTab.Name = FiscalTabPage.Name Then
                        F10ProdButton_Click(sender, New System.EventArgs)
                    ElseIf ProdutoTabControl.SelectedTab.Name = InfoTabPage.Name Then
                        F10infoButton_Click(sender, New System.EventArgs)
                    Else
                        F10Button_Click(sender, New System.EventArgs)
                    End If
                Case Keys.F11
                    F11Button_Click(sender, New System.EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New System.EventArgs)
                Case Keys.I
                    If Control.ModifierKeys = Keys.Control Then
                        VerificaRemoto(False)
                    End If
                ' Left and Right move focus backwards or forwards through tab stops, wrapping at
                ' the ends. SuppressKeyPress keeps the arrow from also acting on the focused
                ' control.
                Case Keys.Left
                    Me.SelectNextControl(Me.ActiveControl, False, True, True, True)
                    e.SuppressKeyPress = True
                ' Last step of the Alt, D, E sequence. It unlocks the box only while it is still
                ' disabled, then selects its whole text for overwriting.
                Case Keys.M
                    If _bE AndAlso DcalculadaTextBox.Enabled = False Then
                        DcalculadaTextBox.Enabled = True
                        DcalculadaTextBox.Select()
                        DcalculadaTextBox.SelectAll()
                    End If
                ' With any modifier held, Handled stays False so the key keeps its default
                ' handling. A bare PageUp calls Proximo with True and a bare PageDown with False.
                Case Keys.PageUp
                    If Control.ModifierKeys <> Keys.None Then
                        e.Handled = False
                    Else
                        Proximo(True, False)
                    End If
                Case Keys.PageDown
                    If Control.ModifierKeys <> Keys.None Then
                        e.Handled = False
                    Else
                        Proximo(False, False)
                    End If
                Case Keys.Right
                    Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                    e.SuppressKeyPress = True
                ' Alt+T unlocks the product code for editing. This happens only while F4Button is
                ' enabled and the loaded record _drPesquisa has the same COD_PRODUTO as the code
                ' box. _bAlteraCodigo records that the code is being changed.
                Case Keys.T
                    If Control.ModifierKeys = Keys.Alt Then
                        If F4Button.Enabled _
                            AndAlso Not _drPesquisa Is Nothing Then
                            If _drPesquisa.Item("COD_PRODUTO") = CodigoTextBox.Text.Trim Then
                                _bAlteraCodigo = True
                                CodigoTextBox.Enabled = True
                                CodigoTextBox.Select()
                                CodigoTextBox.SelectAll()
                            End If
                        End If
                    End If
                ' Enter is listed so it reaches the flag reset below without any other action.
                Case Keys.Enter
            End Select

            ' Reached by every key that did not exit early, ending any partial Alt, D, E sequence.
            _bAlt = False
            _bD = False
            _bE = False

        Catch ex As Exception
            ' Errors are shown with the handler name as caption and are not rethrown, so a failing
            ' shortcut leaves the form open.
            MessageBox.Show(Me, ex.Message, "Erro FormPro001_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Turns each typed letter into upper case by replacing KeyChar before the character is
    ''' inserted; digits and symbols pass unchanged.
    ''' </summary>
    Private Sub FormPro001_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            If Char.IsLetter(e.KeyChar) Then
                e.KeyChar = Char.ToUpper(e.KeyChar)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPro001_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' On Enter, the "ADICIONAR..." entry opens the table editor for GRUPO_PRODUTO. Any other entry
    ''' moves focus to TipoComboBox, or to KitCheckBox if Tipo is disabled.
    ''' </summary>
    Private Sub GrupoComboBox_KeyDown(sender As Object, e As KeyEventArgs) Handles GrupoComboBox.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    If GrupoComboBox.Text = "ADICIONAR..." Then
                        _frmCadtab = New FormTab001.AlterForm
                        _frmCadtab.bProduto = True
                        _frmCadtab.sCad = "GRUPO_PRODUTO"
                        _frmCadtab.ShowDialog()
                        ' Clearing and then refilling reloads the list with any group added in the
                        ' dialog. The "ADICIONAR..." entry is appended again so it stays last.
                        GrupoComboBox.Items.Clear()
                        ProPublicas.FillCombo(GrupoComboBox, "GRUPO", False, "", Nothing)
                        GrupoComboBox.Items.Add("ADICIONAR...")
                        ' Restores the text from the loaded record's group code, since the combo
                        ' would otherwise still show "ADICIONAR...". With no record loaded, the
                        ' text is left as is.
                        If Not _drPesquisa Is Nothing Then
                            GrupoComboBox.Text = GetNomeTab(_drPesquisa.Item("COD_GRUPO_PRODUTO").ToString, "GRUPO", "")
                        End If
                    ElseIf TipoComboBox.Enabled Then
                        TipoComboBox.Select()
                    ElseIf KitCheckBox.Enabled Then
                        KitCheckBox.Select()
                    End If

                    ' Suppressing the key stops Enter from reaching the combo itself after focus
                    ' has moved.
                    e.SuppressKeyPress = True
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro GrupoComboBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the group combo, for LINHA_PRODUTO; the focus chain goes to
    ''' Atributo1ComboBox, then Atributo2ComboBox.
    ''' </summary>
    Private Sub LinhaComboBox_KeyDown(sender As Object, e As KeyEventArgs) Handles LinhaComboBox.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    If LinhaComboBox.Text = "ADICIONAR..." Then
                        _frmCadtab = New FormTab001.AlterForm
                        _frmCadtab.bProduto = True
                        _frmCadtab.sCad = "LINHA_PRODUTO"
                        _frmCadtab.ShowDialog()
                        LinhaComboBox.Items.Clear()
                        ProPublicas.FillCombo(LinhaComboBox, "LINHA", False, "", Nothing)
                        LinhaComboBox.Items.Add("ADICIONAR...")
                        If Not _drPesquisa Is Nothing Then
                            ' COD_LINHA_PRODUTO of the loaded record is turned back into a display
                            ' name with GetNomeTab.
                            LinhaComboBox.Text = GetNomeTab(_drPesquisa.Item("COD_LINHA_PRODUTO").ToString, "LINHA", "")
                        End If
                    ElseIf Atributo1ComboBox.Enabled Then
                        Atributo1ComboBox.Select()
                    ElseIf Atributo2ComboBox.Enabled Then
                        Atributo2ComboBox.Select()
                    End If

                    e.SuppressKeyPress = True
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LinhaComboBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub


    ''' <summary>
    ''' Enter on the kit check box advances to the next tab stop, wrapping at the end, and is not
    ''' passed on to the box.
    ''' </summary>
    Private Sub KitCheckBox_KeyDown(sender As Object, e As KeyEventArgs) Handles KitCheckBox.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                    e.SuppressKeyPress = True
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro KitCheckBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Each typed character of the margin box goes through FormatVal.Valor with 4 as the last
    ''' argument. The KeyPress arguments themselves are handed over, so the formatter acts on the
    ''' real event.
    ''' </summary>
    Private Sub MargemTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MargemTextBox.KeyPress
        Try
            Call FormatVal.Valor(e, MargemTextBox, False, 4)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MargemTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Enter is swallowed without moving focus. Delete raises no KeyPress of its own, so it is
    ''' replayed as Chr(127), the ASCII DEL character, letting FormatVal.Valor see deletions as
    ''' well. The original Delete key is not suppressed.
    ''' </summary>
    Private Sub MargemTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles MargemTextBox.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    e.SuppressKeyPress = True
                Case Keys.Delete
                    MargemTextBox_KeyPress(sender, New KeyPressEventArgs(Chr(127)))
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MargemTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Same as the margin box, but with 2 as the last argument to FormatVal.Valor.
    ''' </summary>
    Private Sub MaximoTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MaximoTextBox.KeyPress
        Try
            Call FormatVal.Valor(e, MaximoTextBox, False, 2)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MaximoTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves to LoteButton, then EtiquetaComboBox, then EnderecoComboBox, whichever is
    ''' enabled first. If none is enabled, focus stays here.
    ''' </summary>
    Private Sub MaximoTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles MaximoTextBox.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    If LoteButton.Enabled Then
                        LoteButton.Select()
                    ElseIf EtiquetaComboBox.Enabled Then
                        EtiquetaComboBox.Select()
                    ElseIf EnderecoComboBox.Enabled Then
                        EnderecoComboBox.Select()
                    End If

                    e.SuppressKeyPress = True
                Case Keys.Delete
                    MaximoTextBox_KeyPress(sender, New KeyPressEventArgs(Chr(127)))
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MaximoTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Uses 4 as the last argument to FormatVal.Valor, like the margin box.
    ''' </summary>
    Private Sub MinimoTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MinimoTextBox.KeyPress
        Try
            Call FormatVal.Valor(e, MinimoTextBox, False, 4)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MinimoTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Enter tries DinformadaTextBox, then DcalculadaTextBox, which stays disabled until the Alt,
    ''' D, E, M sequence unlocks it, then the code box and the description box.
    ''' </summary>
    Private Sub MinimoTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles MinimoTextBox.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    If DinformadaTextBox.Enabled Then
                        DinformadaTextBox.Select()
                    ElseIf DcalculadaTextBox.Enabled Then
                        DcalculadaTextBox.Select()
                    ElseIf CodigoTextBox.Enabled Then
                        CodigoTextBox.Select()
                    ElseIf DescricaoTextBox.Enabled Then
                        DescricaoTextBox.Select()
                    End If

                    e.SuppressKeyPress = True
                Case Keys.Delete
                    MinimoTextBox_KeyPress(sender, New KeyPressEventArgs(Chr(127)))
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MinimoTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Enter on the "ADICIONAR" entry, written without the dots used by the other combos, opens
    ''' FormFiscal001 in add mode. This happens only when a classification row _drClasfis is loaded.
    ''' </summary>
    Private Sub OperacaoComboBox_KeyDown(sender As Object, e As KeyEventArgs) Handles OperacaoComboBox.KeyDown
        Dim Dlg As New FormTab001.FormFiscal001

        Try
            If e.KeyValue = Keys.Enter AndAlso OperacaoComboBox.Text = "ADICIONAR" AndAlso Not _drClasfis Is Nothing Then

                Dlg._bAdiciona = True
                ' The selected store list is passed only in multi-store mode; otherwise _arrLojas
                ' is not assigned here.
                If bMultiloja Then
                    Dlg._arrLojas = _frmLoja.arrCodLojas
                End If

                Dlg._drClassificacao = _drClasfis
                Dlg._sCodProd = CodigoTextBox.Text.Trim
                Dlg._sDscProd = DescricaoTextBox.Text.Trim
                Dlg.ShowDialog(Me)

                ' Called only after the modal dialog closes, so it runs against whatever the
                ' dialog changed.
                VerificaFiscais()

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "OperacaoComboBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Both price boxes pass ProPublicas.iCasasVlr as the last argument, so they follow one shared
    ''' setting instead of a fixed number.
    ''' </summary>
    Private Sub PrecocompraTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles PrecocompraTextBox.KeyPress
        Try
            Call FormatVal.Valor(e, PrecocompraTextBox, False, ProPublicas.iCasasVlr)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PrecocompraTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Like the margin box: Enter is swallowed without moving focus, and Delete is replayed as
    ''' Chr(127).
    ''' </summary>
    Private Sub PrecocompraTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles PrecocompraTextBox.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    e.SuppressKeyPress = True
                Case Keys.Delete
                    PrecocompraTextBox_KeyPress(sender, New KeyPressEventArgs(Chr(127)))
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PrecocompraTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Same formatting call as the purchase price, with the shared ProPublicas.iCasasVlr setting.
    ''' </summary>
    Private Sub PrecoVendaTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles PrecoVendaTextBox.KeyPress
        Try
            Call FormatVal.Valor(e, PrecoVendaTextBox, False, ProPublicas.iCasasVlr)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PrecoVendaTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves through MargemCheckBox, ControleCheckBox, DescontoTextBox and
    ''' ValorDescontoTextBox, stopping at the first enabled one.
    ''' </summary>
    Private Sub PrecoVendaTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles PrecoVendaTextBox.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    If MargemCheckBox.Enabled Then
                        MargemCheckBox.Select()
                    ElseIf ControleCheckBox.Enabled Then
                        ControleCheckBox.Select()
                    ElseIf DescontoTextBox.Enabled Then
                        DescontoTextBox.Select()
                    ElseIf ValorDescontoTextBox.Enabled Then
                        ValorDescontoTextBox.Select()
                    End If

                    e.SuppressKeyPress = True
                Case Keys.Delete
                    PrecoVendaTextBox_KeyPress(sender, New KeyPressEventArgs(Chr(127)))
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PrecoVendaTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Enter goes to LinhaComboBox, or to Atributo1ComboBox when the line combo is disabled.
    ''' </summary>
    Private Sub ProprioCheckBox_KeyDown(sender As Object, e As KeyEventArgs) Handles ProprioCheckBox.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    If LinhaComboBox.Enabled Then
                        LinhaComboBox.Select()
                    ElseIf Atributo1ComboBox.Enabled Then
                        Atributo1ComboBox.Select()
                    End If

                    e.SuppressKeyPress = True
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProprioCheckBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Only moves focus to F5Button; unlike the other handlers, it does not set SuppressKeyPress.
    ''' </summary>
    Private Sub ReducaoButton_KeyDown(sender As Object, e As KeyEventArgs) Handles ReducaoButton.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                If F5Button.Enabled Then
                    F5Button.Select()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ReducaoButton_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enter jumps to ArredCheckBox when it is enabled. The key is suppressed either way, so the
    ''' text box never receives it.
    ''' </summary>
    Private Sub TecnicaTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles TecnicaTextBox.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    If ArredCheckBox.Enabled Then
                        ArredCheckBox.Select()
                    End If

                    e.SuppressKeyPress = True
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TecnicaTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the group combo, for TIPO_PRODUTO, restoring COD_TIPO_PRODUTO from
    ''' _drPesquisa. Any other entry moves focus to ComplTextBox, then TecnicaTextBox.
    ''' </summary>
    Private Sub TipoComboBox_KeyDown(sender As Object, e As KeyEventArgs) Handles TipoComboBox.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    If TipoComboBox.Text = "ADICIONAR..." Then
                        _frmCadtab = New FormTab001.AlterForm
                        _frmCadtab.bProduto = True
                        _frmCadtab.sCad = "TIPO_PRODUTO"
                        _frmCadtab.ShowDialog()
                        TipoComboBox.Items.Clear()
                        ProPublicas.FillCombo(TipoComboBox, "TIPO", False, "", Nothing)
                        TipoComboBox.Items.Add("ADICIONAR...")
                        If Not _drPesquisa Is Nothing Then
                            TipoComboBox.Text = GetNomeTab(_drPesquisa.Item("COD_TIPO_PRODUTO").ToString, "TIPO", "")
                        End If
                    ElseIf ComplTextBox.Enabled Then
                        ComplTextBox.Select()
                    ElseIf TecnicaTextBox.Enabled Then
                        TecnicaTextBox.Select()
                    End If

                    e.SuppressKeyPress = True
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TipoComboBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' For UNIDADE the list is refilled without Clear and without restoring the text from
    ''' _drPesquisa, unlike the group, line and type combos. Any other entry moves focus to
    ''' GrupoComboBox, then TipoComboBox.
    ''' </summary>
    Private Sub UnidadeComboBox_KeyDown(sender As Object, e As KeyEventArgs) Handles UnidadeComboBox.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    If UnidadeComboBox.Text = "ADICIONAR..." Then
                        _frmCadtab = New FormTab001.AlterForm
                        _frmCadtab.bProduto = True
                        _frmCadtab.sCad = "UNIDADE"
                        _frmCadtab.ShowDialog()
                        ProPublicas.FillCombo(UnidadeComboBox, "UNIDADE", False, "", Nothing)
                        UnidadeComboBox.Items.Add("ADICIONAR...")
                    ElseIf GrupoComboBox.Enabled Then
                        GrupoComboBox.Select()
                    ElseIf TipoComboBox.Enabled Then
                        TipoComboBox.Select()
                    End If

                    e.SuppressKeyPress = True
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro UnidadeComboBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Wired to ValidoTEditData; Enter moves to MaximoTextBox, then LoteButton, and is suppressed
    ''' even when neither is enabled.
    ''' </summary>
    Private Sub ValidoMaskedTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles ValidoTEditData.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    If MaximoTextBox.Enabled Then
                        MaximoTextBox.Select()
                    ElseIf LoteButton.Enabled Then
                        LoteButton.Select()
                    End If

                    e.SuppressKeyPress = True
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ValidoMaskedTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

End Class
