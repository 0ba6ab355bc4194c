' Handles the keyboard for the promotion form and builds the statement text that saves a promotion
' table. VerTabela reads the form's radio buttons, dates, percentage and e-commerce choice, and
' appends an insert or update for the promotion, plus its store rows, to the caller's
' StringBuilder. The _bAddTab flag chooses between insert and update. Enter_KeyDown and the two
' radio-button key handlers move focus from field to field and start the product search, the
' e-commerce markup and the F3/F4 actions. The form-level KeyDown maps function keys to the
' matching button handlers, and the grid handler runs Valida for one row or for every row.
Imports clseCommerce
Imports System.Text
Imports System.Data.SqlTypes
Imports System.Math
Imports Auxiliares
Imports Auxiliares.Constantes
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Conexao
Imports System.Data.SqlClient
Imports Almevik
Imports Almevik.ProPublicas

Partial Public Class FormPrm001
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Returns True after appending the promotion statement to sbComando, and False when the table
    ''' code already exists or an exception occurs. Only the duplicate check reads the database
    ''' here; the appended text is not executed. The method also changes form state as it goes:
    ''' NaoRadioButton, PercTextBox, ComboBoxeCommerce and EcommCheckBox can all be updated.
    ''' </summary>
    Private Function VerTabela(ByRef sbComando As StringBuilder) As Boolean
        Dim pdtTable As New DataTable
        Try
            VerTabela = True

            ' The existing _oMsg is passed to FechaShowAndNull before a new alert is shown. The
            ' Finally block passes it again, so the alert is handled on every exit path, including
            ' the duplicate-code Exit Function.
            FechaShowAndNull(_oMsg)
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Verificando Tabela de Promoção..."
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            Dim sPromo As String = ""
            Dim sEnv As String = ""

            ' sPromo is built from two letter codes, each followed by ";". The first comes from
            ' the promotion-type group and the second from the value-type group, so Normal plus
            ' Desconto gives "P;D;". Quantity promotions also force NaoRadioButton on. If no type
            ' button is checked, sPromo starts with the second letter.
            If NormalRadioButton.Checked Then
                sPromo = "P;"
            ElseIf PrecoFixoRadioButton.Checked Then
                sPromo = "F;"
            ElseIf CompraRadioButton.Checked Then
                sPromo = "M;"
            ElseIf LinhaRadioButton.Checked Then
                sPromo = "L;"
            ElseIf QtdRadionButton.Checked Then
                sPromo += "Q;"
                NaoRadioButton.Checked = True
            End If

            If DescontoRadioButton.Checked Then
                sPromo += "D;"
            ElseIf PrecoFinalRadioButton.Checked Then
                sPromo += "F;"
            ElseIf IndiceRadioButton.Checked Then
                sPromo += "I;"
            End If

            ' The percentage only matters for Indice promotions. For every other type it is reset
            ' to "0,00", which the later Replace and Val turn into 0.
            If Not IndiceRadioButton.Checked Then
                PercTextBox.Text = "0,00"
            End If

            'referente a combobox de ecommerce
            'caso nao selecione assume todos
            If ComboBoxeCommerce.SelectedIndex < 0 Then
                ComboBoxeCommerce.SelectedIndex = 0
            End If

            ' Index 1 maps to the fixed channel code "99999". Any other index takes the item text
            ' and looks it up in oeCommerce.Ativos by description, ignoring case, then uses that
            ' entry's Codigo. An unmatched description gives an empty sEnv. If Ativos is Nothing,
            ' the trimmed item text itself is kept as sEnv.
            If ComboBoxeCommerce.SelectedIndex = 1 Then
                sEnv = "99999"
            Else
                sEnv = ComboBoxeCommerce.Items(ComboBoxeCommerce.SelectedIndex).ToString.Trim()
                If Not (oeCommerce.Ativos Is Nothing) Then
                    Dim index As Integer = oeCommerce.Ativos.FindIndex(Function(f)
                                                                           Return f.Descricao.ToUpper = sEnv.ToUpper
                                                                       End Function)
                    If index > -1 Then
                        sEnv = oeCommerce.Ativos(index).Codigo
                    Else
                        sEnv = ""
                    End If
                End If

            End If

            ' The checkbox shows whether a channel value was found. When one exists,
            ' NaoRadioButton is forced on, the same way the quantity type does above.
            EcommCheckBox.Checked = (sEnv <> "")

            If EcommCheckBox.Checked Then
                NaoRadioButton.Checked = True
            End If

            ' Insert mode. The code in Tabela1TextBox is checked first, and any returned row means
            ' it is already taken. The user is then sent back to the code box with its text
            ' selected, and nothing is appended.
            If (_bAddTab) Then
                _oComando.CommandText = CommandPromocao.Promo(Trim(Tabela1TextBox.Text), True)

                Dim exErro As Exception = Nothing
                If _oAdo.GenericReadSql(pdtTable, _oComando, "Promocao", exErro, True) AndAlso pdtTable.Rows.Count > 0 Then
                    FechaShowAndNull(_oMsg)

                    MessageBox.Show("Código de Tabela já Utilizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

                    Tabela1TextBox.Enabled = True
                    Tabela1TextBox.SelectAll()
                    Tabela1TextBox.Select()

                    VerTabela = False
                    Exit Function
                End If
                ' Both statements pass the same fields, in the same order. These are: the trimmed
                ' table codes, the end and start dates converted by objDATA.CToS, status "A", the
                ' first sPromo part, S/N from SimRadioButton, two fixed "N" flags, the second
                ' sPromo part, L for a single store or M otherwise, the percentage and sEnv. The
                ' percentage is converted from comma to dot before Val, so "12,50" becomes
                ' "12.50", then 12.5, then CDec 12.5.
                sbComando.AppendLine(CommandPromocao.InsertPromo(Trim(Tabela1TextBox.Text), _
                                                                 Trim(Tabela2TextBox.Text), _
                                                                 objDATA.CToS(FinalMaskedTextBox.Text), _
                                                                 objDATA.CToS(InicioMaskedTextBox.Text), _
                                                                 "A", _
                                                                 objSTR.RetString(sPromo, ";", 1), _
                                                                 CStr(IIf(SimRadioButton.Checked, "S", "N")), _
                                                                 "N", "N", _
                                                                 objSTR.RetString(sPromo, ";", 2), _
                                                                 CStr(IIf(LojaRadioButton.Checked, "L", "M")), _
                                                                 CDec(Val(PercTextBox.Text.Replace(",", "."))), _
                                                                 sEnv))

                InserirLoja(sbComando)
            Else
                ' Update mode passes an extra leading "A" to UpdatePromo ahead of the same
                ' argument list used for the insert.
                sbComando.AppendLine(CommandPromocao.UpdatePromo("A", Trim(Tabela1TextBox.Text), _
                                                                 Trim(Tabela2TextBox.Text), _
                                                                 objDATA.CToS(FinalMaskedTextBox.Text), _
                                                                 objDATA.CToS(InicioMaskedTextBox.Text), "A", _
                                                                 objSTR.RetString(sPromo, ";", 1), _
                                                                 CStr(IIf(SimRadioButton.Checked, "S", "N")), _
                                                                 "N", "N", objSTR.RetString(sPromo, ";", 2), _
                                                                 CStr(IIf(LojaRadioButton.Checked, "L", "M")), _
                                                                 CDec(Val(PercTextBox.Text.Replace(",", "."))), _
                                                                 sEnv))
            End If

            ' Runs after either branch when bMultiloja is set. In insert mode it comes after the
            ' InserirLoja call above, on the same builder.
            If (bMultiloja) Then InserirLoja(sbComando)
            VerTabela = True

        Catch ex As Exception
            ' Any exception is shown to the user and turns into a False result. The caller cannot
            ' tell this case apart from a duplicate table code.
            MessageBox.Show(ex.Message, "Erro Ver Tabela", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            VerTabela = False
        Finally
            FechaShowAndNull(_oMsg)
        End Try
    End Function

    ''' <summary>
    ''' Shared KeyPress handler for the text and masked fields. It marks Enter (character 13) as
    ''' handled so the control does nothing further with it. PercTextBox also raises
    ''' PercTextBox_KeyPress for the same key.
    ''' </summary>
    Private Sub Campos_KeyPress( _
    ByVal sender As Object, _
    ByVal e As System.Windows.Forms.KeyPressEventArgs) _
    Handles Tabela1TextBox.KeyPress, _
            Tabela2TextBox.KeyPress, _
            DescricaoTextBox.KeyPress, _
            FinalMaskedTextBox.KeyPress, _
            InicioMaskedTextBox.KeyPress, _
            PercTextBox.KeyPress
        Try
            If e.KeyChar = Convert.ToChar(13) Then e.Handled = True

            ' sender is typed Object, so BackColor is reached through late binding. Any field that
            ' was coloured, for example to flag an error, goes back to white on its next key
            ' press.
            If sender.BackColor <> Color.White Then
                sender.BackColor = Color.White
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Central Enter handler. The sender's Name decides the outcome. bEcomm moves straight to the
    ''' next tab stop. bVaiFoco runs the wider focus decision further down. Cases that set neither
    ''' flag do their own work and leave focus where it is.
    ''' </summary>
    Private Sub Enter_KeyDown( _
    ByVal sender As Object, _
    ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles ComboBoxeCommerce.KeyDown, _
            CompraRadioButton.KeyDown, _
            DescontoRadioButton.KeyDown, _
            DescricaoTextBox.KeyDown, _
            FinalMaskedTextBox.KeyDown, _
            InicioMaskedTextBox.KeyDown, _
            IndiceRadioButton.KeyDown, _
            LinhaRadioButton.KeyDown, _
            LojaRadioButton.KeyDown, _
            NaoRadioButton.KeyDown, _
            NormalRadioButton.KeyDown, _
            PercTextBox.KeyDown, _
            PrecoFinalRadioButton.KeyDown, _
            PrecoFixoRadioButton.KeyDown, _
            QtdRadionButton.KeyDown, _
            SimRadioButton.KeyDown, _
            Tabela1TextBox.KeyDown, _
            Tabela2TextBox.KeyDown, TextBoxECAcrescimo.KeyDown
        Dim pdtAux As New DataTable
        Try
            Dim bPesqProd As Boolean = False
            Dim bVaiFoco As Boolean = False
            Dim bEcomm As Boolean = False

            If e.KeyValue = Keys.Enter Then
                bVaiFoco = False
                Select Case sender.NAME
                    Case ComboBoxeCommerce.Name
                        If (TextBoxECAcrescimo.Enabled) Then
                            bEcomm = True
                        Else
                            bVaiFoco = True
                        End If
                    ' Markup step for e-commerce prices. An unparsable or out-of-range entry
                    ' leaves decPerc at 0, so no grid row changes, and focus still moves on.
                    Case TextBoxECAcrescimo.Name

                        Dim decPerc As Decimal
                        Decimal.TryParse(TextBoxECAcrescimo.Text.Trim, decPerc)
                        Dim decValtot As Decimal
                        Dim decValFinal As Decimal

                        If decPerc > 0 AndAlso CDbl(decPerc) <= 999.999 Then
                            If MessageBox.Show(Me, _
                                                "Acrescentar +" & objAUX.FormatDec(TextBoxECAcrescimo.Text, 2, True) & _
                                                "% no Valor Final de TODOS Produtos Marcados ?", _
                                                "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then


                                ' For each grid row, the markup is applied to the sale price and
                                ' the final value is formatted to 3 decimals. The percentage is
                                ' then worked back from that final value, so it follows whatever
                                ' rounding FormatDec applies. Example: sale price 10 and 5% give a
                                ' markup of 0.5 and a final value of 10.5. Working back, (10.5 -
                                ' 10) / 10 × 100 = 5, which is stored in Desconto. Final receives
                                ' a copy of Final_visual.
                                With ProdutoDataGridView
                                    Dim intRow As Integer
                                    For intRow = 0 To (.Rows.Count - 1)
                                        With .Rows.Item(intRow)
                                            decValtot = (.Cells(Colunas.venda).Value * decPerc) / 100
                                            decValFinal = Convert.ToDecimal(objAUX.FormatDec(CStr(.Cells(Colunas.venda).Value + decValtot), 3, False).ToString)
                                            decValtot = ((decValFinal - .Cells(Colunas.venda).Value) / .Cells(Colunas.venda).Value) * 100
                                            .Cells(Colunas.Desconto).Value = Convert.ToDecimal(objAUX.FormatDec(decValtot.ToString, 3, False))
                                            .Cells(Colunas.Final_visual).Value = decValFinal
                                            .Cells(Colunas.Final).Value = .Cells(Colunas.Final_visual).Value
                                        End With
                                    Next
                                End With

                                ProdutoDataGridView.Refresh()
                                Application.DoEvents()
                            End If
                        End If

                        bVaiFoco = True


                    ' These controls are only stepping stones on Enter. Each of them just moves to
                    ' the next tab stop.
                    Case "CompraRadioButton", "DescontoRadioButton", "IndiceRadioButton", _
                        "InicioMaskedTextBox", "LinhaRadioButton", _
                        "NaoRadioButton", "NormalRadioButton", "PercTextBox", _
                        "PrecoFinalRadioButton", "PrecoFixoRadioButton", "QtdRadionButton", _
                        "SimRadioButton", "Tabela2TextBox"
                        bEcomm = True
                    ' An empty description triggers a warning, and answering No ends the handler.
                    ' Otherwise a "Aguarde..." alert is shown, and a line search or a product
                    ' search runs depending on LinhaRadioButton. On success, _bF3 is cleared and
                    ' F4Button_Click is called. Exit Sub skips the focus logic, and the Finally
                    ' block still passes the alert to FechaShowAndNull.
                    Case "DescricaoTextBox"
                        If Trim(DescricaoTextBox.Text) = String.Empty Then
                            If MessageBox.Show("Sem Informações a Pesquisa Pode Demorar" & vbCrLf & _
                                                "Continua Mesmo Assim ?", _
                                                "Atenção!", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                                Exit Sub
                            End If
                        End If
                        _oMsg = New FrmShowAlert
                        _oMsg.lblMSG.Text = "Aguarde..."
                        _oMsg.Show(Me)
                        _oMsg.lblMSG.Refresh()
                        _oMsg.Refresh()

                        If LinhaRadioButton.Checked = True Then
                            bPesqProd = PesqLinha()
                        Else
                            bPesqProd = PesqProduto()
                        End If

                        If bPesqProd Then
                            If _bF3 Then _bF3 = False
                            F4Button_Click(sender, New System.EventArgs())
                        End If

                        Exit Sub

                    ' The end date moves to the e-commerce combo when that combo is enabled.
                    ' Otherwise it goes through the general focus decision.
                    Case "FinalMaskedTextBox"

                        If Not ComboBoxeCommerce.Enabled Then
                            bVaiFoco = True
                        Else
                            bEcomm = True
                        End If
                    Case "LojaRadioButton"
                        SelecionaLoja(_arrSelect, False)

                    ' Table code "0" is reserved for the basic promotion and is refused with a
                    ' message. For any other code, PesquisaTabela runs, and when it succeeds and
                    ' _drPromo is set, F4Button_Click loads that promotion. A failed search sets
                    ' no flag, so focus stays put.
                    Case "Tabela1TextBox"
                        If Tabela1TextBox.Text.Trim <> "0" Then

                            If PesquisaTabela() Then
                                If Not (_drPromo Is Nothing) Then
                                    F4Button_Click(sender, New System.EventArgs())
                                    Exit Sub
                                End If
                            End If
                        Else
                            MessageBox.Show(Me, "Tabela já Cadastrada Para a Promoção Básica !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                End Select

                If bEcomm Then
                    e.Handled = True
                    e.SuppressKeyPress = True
                    ' The arguments ask for the next control in forward order, tab stops only,
                    ' nested controls included, wrapping at the end.
                    Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                    Exit Sub
                End If

                ' Focus decision after the header is complete. In add mode, Habilita runs first.
                ' Then the first matching case applies: the store panel, the F4 action when
                ' editing a promotion that already has grid rows, the description box, or F3 as
                ' the last resort.
                If bVaiFoco Then
                    If _bAddTab Then Habilita()

                    If LojaPanel.Enabled Then
                        e.Handled = True
                        e.SuppressKeyPress = True

                        Me.SelectNextControl(Me.ActiveControl, True, True, True, True)

                        ' SelectNextControl runs first so Enter is consumed. Focus then lands on
                        ' whichever store radio button is currently checked.
                        If MultilojaRadioButton.Checked Then
                            MultilojaRadioButton.Select()
                        Else
                            LojaRadioButton.Select()
                        End If

                    ElseIf Not _bAddTab AndAlso ProdutoDataGridView.RowCount > 0 Then
                        F4Button_Click(sender, New System.EventArgs())

                    ElseIf DescricaoTextBox.Enabled Then
                        DescricaoTextBox.Select()
                    Else
                        F3Button_Click(sender, New System.EventArgs()) 'New Promocao
                    End If
                End If

            ElseIf TypeOf (sender) Is RadioButton Then

                ' Arrow keys use their key codes: 37 left, 38 up, 39 right, 40 down. Moving
                ' forward from Compra, or backward from Qtd, asks AlterarTipoTabelaLinha whether
                ' Linha sits between them. When it returns True, focus goes to Linha. Otherwise
                ' Compra jumps to Qtd, or to Normal if Qtd is disabled, and Qtd jumps back to
                ' Compra.
                If (sender Is CompraRadioButton AndAlso (e.KeyValue = 40 OrElse e.KeyValue = 39)) OrElse (sender Is QtdRadionButton AndAlso (e.KeyValue = 38 OrElse e.KeyValue = 37)) Then

                    e.Handled = True
                    e.SuppressKeyPress = True

                    If Not AlterarTipoTabelaLinha() Then

                        If sender Is CompraRadioButton Then
                            If QtdRadionButton.Enabled Then
                                QtdRadionButton.Focus()
                                QtdRadionButton.Select()
                            Else
                                NormalRadioButton.Focus()
                                NormalRadioButton.Select()
                            End If
                        Else
                            CompraRadioButton.Focus()
                            CompraRadioButton.Select()
                        End If
                    Else
                        LinhaRadioButton.Focus()
                        LinhaRadioButton.Select()
                    End If

                Else
                    ' Remaining arrow moves give the order PrecoFixo, Compra, Linha, Qtd, Normal.
                    ' Setting Handled and SuppressKeyPress stops the default radio-button arrow
                    ' handling from also acting on the key.
                    Select Case e.KeyValue
                        Case 39, 40
                            If sender Is LinhaRadioButton Then
                                e.Handled = True
                                e.SuppressKeyPress = True
                                If QtdRadionButton.Enabled Then
                                    QtdRadionButton.Focus()
                                    QtdRadionButton.Select()
                                Else
                                    NormalRadioButton.Focus()
                                    NormalRadioButton.Select()
                                End If
                            ElseIf sender Is QtdRadionButton Then
                                e.Handled = True
                                e.SuppressKeyPress = True
                                NormalRadioButton.Focus()
                                NormalRadioButton.Select()
                            End If

                        Case 37, 38
                            If sender Is LinhaRadioButton Then
                                e.Handled = True
                                e.SuppressKeyPress = True
                                CompraRadioButton.Focus()
                                CompraRadioButton.Select()

                            ElseIf sender Is CompraRadioButton Then
                                e.Handled = True
                                e.SuppressKeyPress = True
                                PrecoFixoRadioButton.Focus()
                                PrecoFixoRadioButton.Select()
                            End If
                    End Select

                End If

            End If

        Catch ex As Exception
            ' The alert is passed to FechaShowAndNull here and again in Finally. Every exit,
            ' including the early Exit Sub paths, reaches the Finally call.
            FechaShowAndNull(_oMsg)
            MessageBox.Show(ex.Message, "Erro Enter_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            FechaShowAndNull(_oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Form-level shortcuts that call the button handlers directly. F4, F9 and F12 first close an
    ''' open e-commerce dropdown and suppress the key. This matters for F4 in particular, because a
    ''' ComboBox also uses F4 to toggle its list. Escape closes the form.
    ''' </summary>
    Private Sub FormPrm001_KeyDown(ByVal sender As Object, _
                                   ByVal e As System.Windows.Forms.KeyEventArgs) _
                                   Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F3
                    F3Button_Click(sender, New System.EventArgs())

                Case Keys.F4
                    If ComboBoxeCommerce.DroppedDown Then ComboBoxeCommerce.DroppedDown = False
                    e.Handled = True : e.SuppressKeyPress = True
                    F4Button_Click(sender, New System.EventArgs())

                Case Keys.F5
                    F5Button_Click(sender, New System.EventArgs())

                Case Keys.F6
                    F6Button_Click(sender, New System.EventArgs())

                Case Keys.F7
                    F7Button_Click(sender, New System.EventArgs())

                Case Keys.F9
                    If ComboBoxeCommerce.DroppedDown Then ComboBoxeCommerce.DroppedDown = False
                    e.Handled = True : e.SuppressKeyPress = True
                    F9Button_Click(sender, New System.EventArgs())

                Case Keys.F12
                    If ComboBoxeCommerce.DroppedDown Then ComboBoxeCommerce.DroppedDown = False
                    e.Handled = True : e.SuppressKeyPress = True
                    F12Button_Click(sender, New System.EventArgs())

                Case Keys.Escape
                    Me.Close()

            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormPrm001_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub PercTextBox_KeyPress(ByVal sender As Object, _
                                     ByVal e As System.Windows.Forms.KeyPressEventArgs) _
                                     Handles PercTextBox.KeyPress
        Try
            ' Every key press in the percentage box is passed to FormatVal.Valor with the
            ' arguments False and 2.
            FormatVal.Valor(e, PercTextBox, False, 2)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro PercTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Marks arrow keys as input keys for these three radio buttons. This lets them reach
    ''' Enter_KeyDown, so its custom arrow order can run, instead of being used by the form's
    ''' default arrow navigation.
    ''' </summary>
    Private Sub Preview_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) _
    Handles LinhaRadioButton.PreviewKeyDown, _
            QtdRadionButton.PreviewKeyDown, _
            CompraRadioButton.PreviewKeyDown

        If TypeOf (sender) Is RadioButton Then
            Select Case e.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right
                    e.IsInputKey = True

            End Select
        End If
    End Sub

    Private Sub ProdutoDataGridView_KeyDown(ByVal sender As Object, _
                                            ByVal e As System.Windows.Forms.KeyEventArgs) _
                                           Handles ProdutoDataGridView.KeyDown
        Try
            Dim iColuna As Integer = -1

            ' Enter in the grid works differently for the two layouts. For product promotions it
            ' runs Valida and then PreencheTela. For line promotions it only acts on the last
            ' row's Desconto column, where it calls ProdutoDataGridView_CellValidated with a
            ' Nothing event argument.
            If e.KeyValue = Keys.Enter Then
                If Not LinhaRadioButton.Checked Then
                    Valida()

                    PreencheTela()
                Else
                    iColuna = ProdutoDataGridView.CurrentCell.ColumnIndex

                    If ProdutoDataGridView.CurrentRow.Index = ProdutoDataGridView.RowCount - 1 AndAlso iColuna = ColunasLinha.Desconto Then
                        ProdutoDataGridView_CellValidated(sender, Nothing)
                    End If
                End If

            Else
                Select Case e.KeyCode
                    Case Keys.G

                        ' Ctrl+G needs exactly Control as the modifier, more than one row, and an
                        ' enabled grid. Each row in turn becomes the selected row with
                        ' Final_visual as the current cell before Valida runs, so Valida runs once
                        ' per row. The current cell then returns to the first row.
                        If ModifierKeys = Keys.Control AndAlso ProdutoDataGridView.RowCount > 1 AndAlso ProdutoDataGridView.Enabled Then

                            For Iii As Integer = 0 To ProdutoDataGridView.RowCount - 1

                                ProdutoDataGridView.Rows(Iii).Selected = True

                                ProdutoDataGridView.CurrentCell = ProdutoDataGridView.Rows(Iii).Cells(Colunas.Final_visual)

                                Valida()

                            Next

                            ProdutoDataGridView.Rows(0).Selected = True

                            ProdutoDataGridView.CurrentCell = ProdutoDataGridView.Rows(0).Cells(Colunas.Final_visual)

                        End If

                End Select
            End If

        Catch ex As Exception
            ' Errors in the grid handler are shown with an information icon, not the error icon
            ' used elsewhere in this file.
            MessageBox.Show(Me, ex.Message, "Erro ProdutoDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

End Class
