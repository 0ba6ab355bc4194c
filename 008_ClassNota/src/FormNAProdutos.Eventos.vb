' Runs the product-item editing form. Load builds the helper objects, connects to the database,
' clears and arranges the screen and sets focus. Preenche copies the item at index _iPosProduto of
' _oProdutos into the controls and fills the CFOP, ICMS base-mode and tax-situation choices.
' Shared handlers recolour fields on focus and typing, filter keystrokes by the decimal count from
' RetornaDecimais, and normalise values once they are validated. Changes to quantity and tab
' recompute derived tax values. Closing goes through Sair, which sets bClose so that FormClosing
' lets the form close.
Imports Conexao
Imports Auxiliares
Imports Almevik
Imports ClassNota.NFeSefaz

Partial Public Class FormNAProdutos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads the controls from the item at _iPosProduto (only when it is zero or more) and builds
    ''' the lookup lists. Any exception is rethrown with a "Preenche" prefix on its message.
    ''' TextBoxCFOP stays hidden while it fills, and the Finally block shows it again even after a
    ''' failure.
    ''' </summary>
    Private Sub Preenche()
        Dim dt As New DataTable
        Dim sStr As String = ""
        TextBoxCFOP.Visible = False
        Try
            ' A negative _iPosProduto means no stored item is shown, so every product field keeps
            ' whatever it already held.
            If _iPosProduto >= 0 Then
                ' Null numeric strings become empty so that the Replace calls below cannot fail on
                ' Nothing.
                If _oProdutos(_iPosProduto).prod.qCom Is Nothing Then _oProdutos(_iPosProduto).prod.qCom = ""
                If _oProdutos(_iPosProduto).prod.vUnCom Is Nothing Then _oProdutos(_iPosProduto).prod.vUnCom = ""
                If _oProdutos(_iPosProduto).prod.vDesc Is Nothing Then _oProdutos(_iPosProduto).prod.vDesc = ""

                If _oProdutos(_iPosProduto).prod.vOutro Is Nothing Then _oProdutos(_iPosProduto).prod.vOutro = ""

                TextBoxcProd.Text = _oProdutos(_iPosProduto).prod.cProd
                TextBoxxProd.Text = _oProdutos(_iPosProduto).prod.xProd
                TextBoxEAN.Text = _oProdutos(_iPosProduto).prod.cEAN
                TextBoxNCM.Text = _oProdutos(_iPosProduto).prod.NCM
                TextBoxCEST.Text = _oProdutos(_iPosProduto).prod.CEST
                TextBoxUnidade.Text = _oProdutos(_iPosProduto).prod.uCom
                ' Stored values use a dot as the decimal separator. The text boxes use a comma, so
                ' "2.5" is shown as "2,5".
                TextBoxQuantidade.Text = _oProdutos(_iPosProduto).prod.qCom.Replace(".", ",")
                TextBoxValorUnitario.Text = _oProdutos(_iPosProduto).prod.vUnCom.Replace(".", ",")
                TextBoxDesconto.Text = _oProdutos(_iPosProduto).prod.vDesc.Replace(".", ",")
                ' A minus sign in vOutro is removed from the text and shows up as an unchecked
                ' CheckBoxIncluirBC. For example, "-10.00" shows "10,00" with the box unchecked.
                TextBoxOutrasDespesas.Text = _oProdutos(_iPosProduto).prod.vOutro.Replace(".", ",").Replace("-", "")
                CheckBoxIncluirBC.Checked = _oProdutos(_iPosProduto).prod.vOutro.IndexOf("-") < 0

                ' Only the first rastro entry is shown, and only when the list exists and is not
                ' empty.
                If _oProdutos(_iPosProduto).prod.rastro IsNot Nothing AndAlso _oProdutos(_iPosProduto).prod.rastro.Count > 0 Then
                    If _oProdutos(_iPosProduto).prod.rastro(0).qLote Is Nothing Then _oProdutos(_iPosProduto).prod.rastro(0).qLote = ""
                    TextBoxLoteNumero.Text = _oProdutos(_iPosProduto).prod.rastro(0).nLote
                    TextBoxLoteQuantidade.Text = _oProdutos(_iPosProduto).prod.rastro(0).qLote.Replace(".", ",")
                    ' Dashes are removed from the stored date before it goes to oData.SToC. For
                    ' example, "2020-01-31" becomes "20200131".
                    MaskedTextBoxLoteDtFab.Text = oData.SToC(_oProdutos(_iPosProduto).prod.rastro(0).dFab.Replace("-", ""))
                    MaskedTextBoxLoteDtVal.Text = oData.SToC(_oProdutos(_iPosProduto).prod.rastro(0).dVal.Replace("-", ""))
                End If

                ' A null infAdProd becomes an empty string.
                sinfAdProd = If(_oProdutos(_iPosProduto).infAdProd, "")
                ' The numeric boxes are formatted to 4 decimals, the same count that
                ' RetornaDecimais gives these fields.
                TextBoxQuantidade.Text = objAUX.FormatDec(TextBoxQuantidade.Text, 4)
                TextBoxValorUnitario.Text = objAUX.FormatDec(TextBoxValorUnitario.Text, 4)
                TextBoxDesconto.Text = objAUX.FormatDec(TextBoxDesconto.Text, 4)
                TextBoxOutrasDespesas.Text = objAUX.FormatDec(TextBoxOutrasDespesas.Text, 4)
                TextBoxLoteQuantidade.Text = objAUX.FormatDec(TextBoxLoteQuantidade.Text, 4)

            End If
            dt = New DataTable
            sStr = ""
            _oComando.Parameters.Clear()
            _oComando.CommandText = AlmeVik.StringConexao.CFOP
            ' Each CFOP row goes into the autocomplete list as "code - DESCRIPTION", with the
            ' description in upper case. The row whose trimmed code equals the item's CFOP is also
            ' written into the box.
            If _oAdo.GenericReadSql(dt, _oComando, "TB_CFOP") Then
                If dt.Rows.Count > 0 Then
                    For Each oLin As DataRow In dt.Rows
                        TextBoxCFOP.AutoCompleteCustomSource.Add(oLin("COD_CFOP").ToString & " - " & oLin("DSC_CFOP").ToString.ToUpper)
                        If _iPosProduto >= 0 Then
                            If oLin("COD_CFOP").ToString.Trim = _oProdutos(_iPosProduto).prod.CFOP Then
                                sStr = oLin("COD_CFOP").ToString & " - " & oLin("DSC_CFOP").ToString.ToUpper
                                TextBoxCFOP.Text = sStr
                            End If
                        End If
                    Next
                End If
            End If

            If _iPosProduto >= 0 Then
                ' If no table row matched, or the query returned nothing, the raw CFOP code is
                ' shown and the user is warned that it is not registered.
                If TextBoxCFOP.Text = String.Empty Then
                    TextBoxCFOP.Text = _oProdutos(_iPosProduto).prod.CFOP
                    MessageBox.Show("CFOP Não Cadastrado na Base do Sistema, Verifique !" & vbNewLine & "[" & _oProdutos(_iPosProduto).prod.CFOP & "]")
                End If
            End If

            ComboBoxModBCICMS.Items.Clear()
            ' Fills the ICMS base-mode combo as "value - description". Enum members with an empty
            ' description or the value 999999 are skipped. Value 3 is marked as the default
            ' selection.
            For Each MyEnum As Object In [Enum].GetValues(GetType(Nota.enumModalidadeBCICMS))
                Dim strtmp As String = clsEnum.ToDescriptionFromEnum(MyEnum)
                If strtmp <> String.Empty AndAlso CInt(MyEnum) <> 999999 Then
                    strtmp = CInt(MyEnum) & " - " & strtmp
                    ComboBoxModBCICMS.Items.Add(strtmp)
                    If CInt(MyEnum) = 3 Then
                        sStr = strtmp
                    End If
                End If
            Next
            ' sStr is also used earlier for the CFOP text. If no member has the value 3, sStr
            ' still holds the earlier text, FindStringExact returns -1, and the first item is
            ' selected.
            If sStr <> String.Empty Then
                Dim iX As Integer = ComboBoxModBCICMS.FindStringExact(sStr)
                If iX < 0 Then iX = 0
                ComboBoxModBCICMS.SelectedIndex = iX
            End If

            ' Same pattern for the ICMS ST base mode, with value 0 as the default. If 0 is
            ' missing, the text left over from the previous combo falls back to index 0 in the
            ' same way.
            ComboBoxModBCICMSST.Items.Clear()
            For Each MyEnum As Object In [Enum].GetValues(GetType(Nota.enumModalidadeBCICMSST))
                Dim strtmp As String = clsEnum.ToDescriptionFromEnum(MyEnum)
                If strtmp <> String.Empty AndAlso CInt(MyEnum) <> 999999 Then
                    strtmp = CInt(MyEnum) & " - " & strtmp
                    ComboBoxModBCICMSST.Items.Add(strtmp)
                    If CInt(MyEnum) = 0 Then
                        sStr = strtmp
                    End If
                End If
            Next
            If sStr <> String.Empty Then
                Dim iX As Integer = ComboBoxModBCICMSST.FindStringExact(sStr)
                If iX < 0 Then iX = 0
                ComboBoxModBCICMSST.SelectedIndex = iX
            End If

            ' Adds each ICMS situation code to autocomplete. The code is the member name with
            ' "ICMS" and "SN" removed, so a name such as ICMSSN101 gives "101 - DESCRIPTION".
            For Each MyEnum As Object In [Enum].GetValues(GetType(Nota.enumCodigosICMS))
                Dim strtmp As String = clsEnum.ToDescriptionFromEnum(MyEnum)
                If strtmp <> String.Empty AndAlso CInt(MyEnum) <> 999999 Then
                    sStr = MyEnum.ToString.Replace("ICMS", "").Replace("SN", "").Trim
                    TextBoxSituacaoTributaria.AutoCompleteCustomSource.Add(sStr & " - " & strtmp.ToUpper)
                End If
            Next

            ' Tax fields are read back only when the item has tax items and the first one is the
            ' ICMS type. The conditions short-circuit, so Items is never indexed when it is null
            ' or empty.
            If _iPosProduto >= 0 AndAlso
               _oProdutos(_iPosProduto).imposto.Items IsNot Nothing AndAlso _oProdutos(_iPosProduto).imposto.Items.Count > 0 AndAlso
               _oProdutos(_iPosProduto).imposto.Items(0).GetType Is GetType(TNFeInfNFeDetImpostoICMS) Then
                Call LerImpostos(_oProdutos(_iPosProduto).imposto)
            End If

        Catch ex As Exception
            Throw New Exception("Preenche" & vbNewLine & ex.Message)
        Finally
            TextBoxCFOP.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Returns the number of decimals a field accepts: 0 for code fields, 2 for rates and tax
    ''' amounts, and 4 for quantity, prices and lot quantity. Any other control gets -1. In
    ''' EventTextBoxBackColor, -1 means no keystroke filtering at all.
    ''' </summary>
    Private Function RetornaDecimais(oControl As Control) As Integer
        Dim iQtdDecimais As Integer = -1

        If oControl Is TextBoxNCM OrElse
                oControl Is TextBoxCEST OrElse
                oControl Is TextBoxOrigem OrElse
                oControl Is TextBoxPISCST OrElse
                oControl Is TextBoxCOFINSCST Then

            iQtdDecimais = 0
        ElseIf oControl Is TextBoxICMS OrElse oControl Is TextBoxpDif OrElse
                oControl Is TextBoxICMSST OrElse oControl Is TextBoxIPIPer OrElse
                oControl Is TextBoxIPIVal OrElse
                oControl Is TextBoxRedBCICMS OrElse oControl Is TextBoxpFCP OrElse
                oControl Is TextBoxRedBCICMSST OrElse oControl Is TextBoxMVAST OrElse
                oControl Is TextBoxBCICMSST OrElse oControl Is TextBoxvICMSST OrElse
                oControl Is TextBoxpFCPST OrElse oControl Is TextBoxPISPer OrElse
                oControl Is TextBoxCOFINSPer OrElse
                oControl Is TextBoxFCPUFDestPer OrElse oControl Is TextBoxFCPUFDestVal OrElse
                oControl Is TextBoxICMSUFDestPer OrElse oControl Is TextBoxICMSUFDestVal OrElse
                oControl Is TextBoxBCUFDest OrElse oControl Is TextBoxICMSInter OrElse
                oControl Is TextBoxICMSInterPart OrElse oControl Is TextBoxICMSUFRemet Then

            iQtdDecimais = 2
        ElseIf oControl Is TextBoxQuantidade OrElse oControl Is TextBoxValorUnitario OrElse oControl Is TextBoxDesconto OrElse
            oControl Is TextBoxOutrasDespesas OrElse oControl Is TextBoxLoteQuantidade Then

            iQtdDecimais = 4
        End If

        Return iQtdDecimais
    End Function

    ''' <summary>
    ''' Closes the form and returns True, or returns False if the user refuses to abandon changes.
    ''' The option "F" skips the Alterou check, so failure paths can close without asking.
    ''' </summary>
    Private Function Sair(sOpcao As String) As Boolean
        Dim bRet As Boolean = False
        Try
            If sOpcao <> "F" Then
                If Alterou() Then
                    If MessageBox.Show(Me, "Dados Alterados !" & vbNewLine & "Confirma Abandono ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                        ' Exit Try leaves bRet False and skips setting bClose, so the form stays
                        ' open.
                        Exit Try
                    End If
                End If
            End If
            ' bClose must be set before Close, otherwise FormClosing cancels the close.
            bClose = True
            Me.Close()
            bRet = True
        Catch ex As Exception
            Throw New Exception("Sair: " & vbNewLine & ex.Message)
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' A single handler shared by several events. It finds out which event fired by walking the
    ''' current call stack for the nearest OnEnter, OnKeyUp, OnLeave or OnKeyPress frame. Only the
    ''' first match is acted on. If no such frame is found, nothing changes.
    ''' </summary>
    Private Sub EventTextBoxBackColor(sender As Object, e As EventArgs)
        For Each stack_frame As StackFrame In New StackTrace(True).GetFrames
            If stack_frame.GetMethod.Name.ToLower = "onenter" OrElse stack_frame.GetMethod.Name.ToLower = "onkeyup" Then

                ' On entering the field, or on a key release that leaves the field empty, the
                ' field is highlighted in CornflowerBlue with white text and a TextBox has all of
                ' its text selected. Clearing a field by typing therefore highlights it again.
                If stack_frame.GetMethod.Name.ToLower = "onenter" OrElse CType(sender, Control).Text = String.Empty Then
                    If CType(sender, Control).BackColor <> Color.CornflowerBlue Then
                        CType(sender, Control).BackColor = Color.CornflowerBlue
                        CType(sender, Control).ForeColor = Color.White
                    End If
                    If sender.GetType Is GetType(System.Windows.Forms.TextBox) Then CType(sender, TextBox).SelectAll()
                    Exit For
                End If

                ' On a key release that leaves text in the field, any plain key other than Shift,
                ' Tab or Enter restores white with black text. Shift and Tab are excluded, so
                ' moving focus does not remove the highlight.
                If e.GetType Is GetType(KeyEventArgs) Then
                    With CType(e, KeyEventArgs)
                        If .Modifiers = Keys.None AndAlso
                           .KeyData <> Keys.ShiftKey AndAlso
                           .KeyData <> Keys.Tab AndAlso
                           .KeyData <> Keys.Enter Then

                            If CType(sender, Control).BackColor <> Color.White Then
                                CType(sender, Control).BackColor = Color.White
                                CType(sender, Control).ForeColor = Color.Black
                            End If

                        End If
                    End With

                End If

                Exit For
            ElseIf stack_frame.GetMethod.Name.ToLower = "onleave" OrElse stack_frame.GetMethod.Name.ToLower = "onkeypress" Then
                If CType(sender, Control).BackColor <> Color.White Then
                    CType(sender, Control).BackColor = Color.White
                    CType(sender, Control).ForeColor = Color.Black
                End If
                If sender.GetType Is GetType(System.Windows.Forms.TextBox) Then
                    Dim iQtdDecimais As Integer = RetornaDecimais(CType(sender, Control))

                    ' Code fields (0 decimals) reject every character that is neither a digit nor
                    ' a control character such as backspace. Decimal fields hand the keystroke to
                    ' FormatVal.Valor with their decimal count.
                    If iQtdDecimais = 0 Then
                        If e.GetType Is GetType(KeyPressEventArgs) Then
                            If Not Char.IsDigit(CType(e, KeyPressEventArgs).KeyChar) AndAlso
                                Not Char.IsControl(CType(e, KeyPressEventArgs).KeyChar) Then
                                CType(e, KeyPressEventArgs).Handled = True
                            End If
                        End If
                    ElseIf iQtdDecimais > 0 Then
                        If e.GetType Is GetType(KeyPressEventArgs) Then
                            Call Auxiliares.FormatVal.Valor(CType(e, KeyPressEventArgs), CType(sender, TextBox), False, iQtdDecimais)
                        End If
                    End If
                End If
                ' When leaving, the IPI is recalculated from whichever IPI field was just edited:
                ' "V" after the rate box and "P" after the value box.
                If stack_frame.GetMethod.Name.ToLower = "onleave" Then
                    If sender Is TextBoxIPIPer Then
                        Call CalcularIPI("V")
                    ElseIf sender Is TextBoxIPIVal Then
                        Call CalcularIPI("P")
                    End If
                End If
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Refuses every close request made while bClose is False, including the window's close button.
    ''' </summary>
    Private Sub FormNAProdutos_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not bClose Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Makes Enter move to the next control. F9 and F12 run the matching buttons.
    ''' </summary>
    Private Sub FormNAProdutos_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Dim oControl As Control

            If e.Modifiers = Keys.None Then
                Select Case e.KeyValue
                    Case Keys.Enter
                        ' SuppressKeyPress, set below, stops the Enter key from reaching the
                        ' focused control, for example as a beep or a new line.
                        e.Handled = True
                        Dim bNext As Boolean = True
                        If sender.GetType Is GetType(FormNAProdutos) Then
                            oControl = CType(sender, Form).ActiveControl
                            e.SuppressKeyPress = True

                            ' If the product description differs from sGuardaxProd, focus moves on
                            ' only when PesquisarProduto returns True. An unchanged description
                            ' moves on without a search.
                            If oControl.Name = TextBoxxProd.Name AndAlso TextBoxxProd.Text <> String.Empty Then
                                bNext = TextBoxxProd.Text.Trim = sGuardaxProd.Trim
                                If Not bNext Then bNext = PesquisarProduto()
                            End If
                            If bNext Then
                                ' After the lot validity date, focus jumps to the tax tab instead
                                ' of the next control in tab order.
                                If oControl Is MaskedTextBoxLoteDtVal Then
                                    TabControlProduto.SelectedTab = TabPageTributos
                                    TextBoxSituacaoTributaria.Focus()
                                Else
                                    Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                                End If
                            End If
                        End If

                    Case Keys.F9
                        Call ButtonF9_Click(sender, New System.EventArgs())
                    Case Keys.F12
                        Call ButtonF12_Click(sender, New System.EventArgs())
                End Select
            ElseIf e.Modifiers = Keys.Control Then
                Select Case e.KeyCode
                    Case Keys.Delete
                        If sender.GetType Is GetType(FormNAProdutos) Then
                            oControl = CType(sender, Form).ActiveControl
                        End If
                End Select

            End If
        Catch ex As System.Exception
            MessageBox.Show(Me, ex.Message, "Erro FormNAProdutos_KeyDown", MessageBoxButtons.OK)
        End Try
    End Sub

    ''' <summary>
    ''' Sets up the helpers, the connection and the screen. DialogResult is preset to Cancel, so any
    ''' close that does not set it reports Cancel.
    ''' </summary>
    Private Sub FormNAProdutos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            _oComando = New GenericCommand
            oData = New Auxiliares.Data
            strDados = New Util.Server

            DialogResult = Windows.Forms.DialogResult.Cancel
            ' If the connection fails, the form closes through Sair("F") without the change
            ' prompt, and the rest of the setup is skipped.
            If Not Conectar(Me) Then
                MessageBox.Show(Me, "Erro ao Conectar Na Base de DadosVerifique !", "Atenção", MessageBoxButtons.OK)
                Sair("F")
                Exit Try
            End If

            oXMLClass = New Auxiliares.clsXMLJSonClass
            oNotasAvulsas = New TNFe
            _oAdo = New BraneRo.GenericSql()

            sGuardaProduto = ""
            sPathXML = ""
            sPathXMLSalvos = ""

            ' LimparTela runs before Desenhar and ControlesForm, so the layout and control setup
            ' act on a cleared screen.
            LimparTela()

            If _iPosProduto < 0 Then
                Call Desenhar(False)
            End If

            ControlesForm(Me.Controls)

            ' With no stored item, focus starts on the description. With a stored item, it starts
            ' on NCM.
            If _iPosProduto < 0 Then
                TextBoxxProd.Focus()
            Else
                TextBoxNCM.Focus()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro (FormNAProdutos_Load)", MessageBoxButtons.OK)
            Sair("F")
        End Try

    End Sub

    ''' <summary>
    ''' When the quantity changes, scales the ST base, the ST value and other expenses to the new
    ''' quantity. Each is scaled only when both its current box and its original value are above
    ''' zero. For example, original quantity 2, new quantity 5 and an original ST base of 100 give
    ''' 100 / 2 * 5 = 250, which is then passed through ProPublicas.Arredondar.
    ''' </summary>
    Private Sub TextBoxQuantidade_Leave(sender As Object, e As EventArgs) Handles TextBoxQuantidade.Leave
        Dim iQtde As Decimal = objAUX.IXROVELStrToFloat(TextBoxQuantidade.Text)
        Dim iQtdeOriginal As Decimal

        If _oProdutos IsNot Nothing AndAlso _iPosProduto > -1 Then
            ' The stored quantity's dot is changed to a comma before parsing, to match the form
            ' used in the text boxes. A null quantity is read as "0.00".
            Decimal.TryParse(If(_oProdutos(_iPosProduto).prod.qCom, "0.00").Replace(".", ","), iQtdeOriginal)
            ' With no usable stored quantity there is nothing to rescale from.
            If iQtdeOriginal = 0 Then iQtdeOriginal = iQtde
        Else
            iQtdeOriginal = iQtde
        End If


        ' Without a stored item, iQtdeOriginal equals iQtde. This test then fails, so the
        ' _oProdutos lookup below is only reached when a stored item exists, and iQtdeOriginal is
        ' never zero there.
        If iQtde > 0 AndAlso iQtde <> iQtdeOriginal Then
            If objAUX.IXROVELStrToFloat(TextBoxBCICMSST.Text) > 0 AndAlso strImpostoProdutoOriginal.dvBCST > 0 Then
                TextBoxBCICMSST.Text = ProPublicas.Arredondar("V", 1, (strImpostoProdutoOriginal.dvBCST / iQtdeOriginal) * iQtde, "", "S"c)
            End If

            If objAUX.IXROVELStrToFloat(TextBoxvICMSST.Text) > 0 AndAlso strImpostoProdutoOriginal.dvICMSST > 0 Then
                TextBoxvICMSST.Text = ProPublicas.Arredondar("V", 1, (strImpostoProdutoOriginal.dvICMSST / iQtdeOriginal) * iQtde, "", "S"c)
            End If

            ' The stored value uses a dot as decimal separator. Its sign is carried by CheckBoxIncluirBC.
            Dim dvOutroOriginal As Decimal
            ' Parsed with the invariant culture, so "12.50" reads as 12.5 whatever the system
            ' locale.
            Decimal.TryParse(If(_oProdutos(_iPosProduto).prod.vOutro, "").Replace("-", ""), System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture, dvOutroOriginal)
            If objAUX.IXROVELStrToFloat(TextBoxOutrasDespesas.Text) > 0 AndAlso dvOutroOriginal > 0 Then
                TextBoxOutrasDespesas.Text = ProPublicas.Arredondar("V", 1, (dvOutroOriginal / iQtdeOriginal) * iQtde, "", "S"c)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Owner-draws each tab header. The selected tab's text is drawn in CornflowerBlue and 2 pixels
    ''' lower (6 instead of 4). The text rectangle is widened by 5 pixels on each side so centred
    ''' titles are not clipped. Each brush is disposed right after use.
    ''' </summary>
    Private Sub TabControl1_DrawItem(sender As Object, e As DrawItemEventArgs) Handles TabControlProduto.DrawItem
        Dim g As Graphics = e.Graphics
        Dim brush As Brush
        Dim tp As TabPage = DirectCast(sender, TabControl).TabPages(e.Index)
        Dim sf As New StringFormat()
        sf.Alignment = StringAlignment.Center
        Dim txt As String = tp.Text
        If DirectCast(sender, TabControl).SelectedIndex = e.Index Then
            Dim r As New RectangleF(e.Bounds.X - 5, e.Bounds.Y + 6, e.Bounds.Width + 10, e.Bounds.Height)
            brush = New SolidBrush(tp.BackColor)
            g.FillRectangle(brush, e.Bounds)
            brush.Dispose()
            'cor do texto selecionado
            brush = New SolidBrush(Color.CornflowerBlue)
            g.DrawString(txt, DirectCast(sender, TabControl).Font, brush, r, sf)
            brush.Dispose()
        Else
            Dim r As New RectangleF(e.Bounds.X - 5, e.Bounds.Y + 4, e.Bounds.Width + 10, e.Bounds.Height)
            brush = New SolidBrush(tp.BackColor)
            g.FillRectangle(brush, e.Bounds)
            brush.Dispose()
            brush = New SolidBrush(tp.ForeColor)
            g.DrawString(txt, DirectCast(sender, TabControl).Font, brush, r, sf)
            brush.Dispose()
        End If
        sf.Dispose()

    End Sub

    ''' <summary>
    ''' On every tab change, recalculates IPI and then fills in the destination-state ICMS. This
    ''' happens only when the destination base is blank or zero and both the interstate rate and the
    ''' destination rate are positive, so a base the user typed is kept.
    ''' </summary>
    Private Sub TabControlProduto_Selected(sender As Object, e As TabControlEventArgs) Handles TabControlProduto.Selected
        Dim dvTotNotaT As Decimal = 0D
        Call CalcularIPI("V")

        If TextBoxBCUFDest.Text = String.Empty OrElse objAUX.IXROVELStrToFloat(TextBoxBCUFDest.Text) = 0 Then
            If objAUX.IXROVELStrToFloat(TextBoxICMSInter.Text) > 0 AndAlso
                objAUX.IXROVELStrToFloat(TextBoxICMSUFDestPer.Text) > 0 Then

                ' Base = unit price × quantity − discount + other expenses + IPI value. For
                ' example, 10 × 5 − 0 + 0 + 5 = 55.
                dvTotNotaT = objAUX.IXROVELStrToFloat(TextBoxValorUnitario.Text) * objAUX.IXROVELStrToFloat(TextBoxQuantidade.Text) -
                                 objAUX.IXROVELStrToFloat(TextBoxDesconto.Text) +
                                 objAUX.IXROVELStrToFloat(TextBoxOutrasDespesas.Text) +
                                 objAUX.IXROVELStrToFloat(TextBoxIPIVal.Text)
                TextBoxBCUFDest.Text = ProPublicas.Arredondar("V", 1, dvTotNotaT, "", "S"c)

                dvTotNotaT = Math.Abs(CDbl((objAUX.IXROVELStrToFloat(TextBoxICMSUFDestPer.Text) * dvTotNotaT / 100) - (objAUX.IXROVELStrToFloat(TextBoxICMSInter.Text) * dvTotNotaT / 100)))
                TextBoxICMSUFDestVal.Text = ProPublicas.Arredondar("V", 1, dvTotNotaT * objAUX.IXROVELStrToFloat(TextBoxICMSInterPart.Text) / 100, "", "S"c)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes sData back to the control only when oData.ValidaData returns True for it.
    ''' </summary>
    Private Sub ValidatedDate(sender As Object, e As EventArgs)
        Dim sData As String = CType(sender, Control).Text
        If oData.ValidaData(sData) Then
            CType(sender, Control).Text = sData
        End If
    End Sub

    ''' <summary>
    ''' Reformats a TextBox to its field's decimal count. Empty, unparsable or negative input is
    ''' replaced by zero formatted to that count.
    ''' </summary>
    Private Sub ValidatedDecimal(sender As Object, e As EventArgs)
        Dim sData As String = ""
        Dim dvAux As Decimal = -1
        Dim iQtdDecimais As Decimal = RetornaDecimais(CType(sender, Control))

        If sender.GetType Is GetType(System.Windows.Forms.TextBox) Then
            sData = CType(sender, TextBox).Text
            If sData = String.Empty OrElse Not Decimal.TryParse(sData, dvAux) OrElse dvAux < 0 Then
                CType(sender, TextBox).Text = objAUX.FormatDec("0", CInt(iQtdDecimais), True)
            Else
                CType(sender, TextBox).Text = objAUX.FormatDec(CType(sender, TextBox).Text, CInt(iQtdDecimais), True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Leaves valid non-negative whole numbers unchanged. Invalid or negative input clears CEST and
    ''' NCM, and sets any other field to zero with no decimals.
    ''' </summary>
    Private Sub ValidatedInteger(sender As Object, e As EventArgs)
        Dim sData As String = ""
        Dim lvAux As Long = -1

        If sender.GetType Is GetType(System.Windows.Forms.TextBox) Then
            sData = CType(sender, TextBox).Text
            If sData = String.Empty OrElse Not Long.TryParse(sData, lvAux) OrElse lvAux < 0 Then
                If sender Is TextBoxCEST OrElse sender Is TextBoxNCM Then
                    CType(sender, TextBox).Text = ""
                Else
                    CType(sender, TextBox).Text = objAUX.FormatDec("0", 0, True)
                End If
            End If
        End If

    End Sub

End Class
