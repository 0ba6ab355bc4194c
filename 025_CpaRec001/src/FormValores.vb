' Edits the purchase price, package quantity, margin and sale price of one product held in
' _strValores, which the caller fills before showing the form and reads back afterwards together
' with _bSair. FormValores_Load copies the stored values into the text boxes. Each box's Validated
' event reformats the box and calls Venda, which recomputes the sale price, the purchase price or
' the margin from the others, depending on sFlgMargem and on which box was validated. F12 compares
' the boxes with the stored values, checks permission for a zero sale price, copies the boxes back
' into _strValores and, only when something changed, writes them through GravaValores before
' closing. F9 closes without saving, and CadastroButton opens the product registration dialog and
' reloads the values it returns.
Imports FormPro001
Imports Conexao.ADOSeven
Imports Almevik.ProPublicas
Imports Conexao.GenericCommand
Imports System.Data.SqlClient
Imports Auxiliares.Publicas
Imports Auxiliares

Public Class FormValores
    ''' <summary>
    ''' Shared with the caller: it is set before the form is shown, holds the stored values the
    ''' boxes are compared against, and receives the edited values when F12 confirms.
    ''' </summary>
    Public _strValores As ClassComando.ValorCadastro = New ClassComando.ValorCadastro()
    ''' <summary>
    ''' Set by Sair: True when the form is left with F9 and False after F12, so the caller can tell
    ''' which key closed it.
    ''' </summary>
    Public _bSair As Boolean = False
    ''' <summary>
    ''' Store code used when writing values; if the caller leaves it empty, Load falls back to the
    ''' global sCodLoja.
    ''' </summary>
    Public _sCodLoja As String = String.Empty

    ''' <summary>
    ''' Bound to GenericConnection in Load, then reused for the product search and for the update in
    ''' GravaValores.
    ''' </summary>
    Private _oComando As New Conexao.GenericCommand
    Private _oAdo As New Conexao.ADOSeven.GenericSql


    ''' <summary>
    ''' Opens the product registration dialog preloaded with the current product. If the dialog
    ''' returns a row, that row's purchase, package, margin and sale values become the new stored
    ''' values.
    ''' </summary>
    Private Sub CadastroButton_Click(sender As Object, e As EventArgs) Handles CadastroButton.Click
        Dim frmPro As New FormPro001.FormPro001()
        Dim drP As DataRow = Nothing
        Dim PadSel As Almevik.ProPublicas.PadraoSelecao = Nothing
        Dim bTemMultUnid As Boolean
        Try
            ' Checking Enabled and then disabling the button stops a second click from opening
            ' another dialog while one is running.
            If CadastroButton.Enabled Then
                CadastroButton.Enabled = False
                frmPro._bRecepcao = True
                frmPro._bCadRecep = True
                PadSel.sStatus = "A"
                ' Looks the product up by sCodProduto in the global store sCodLoja, not _sCodLoja;
                ' when nothing is found drP stays Nothing and the dialog opens without a preloaded
                ' row.
                PsqProduto(_strValores.sCodProduto, "A", True, PadSel, drP, _oComando, sCodLoja, bTemMultUnid, False, True, False, False, False, False, "", "P")
                If Not drP Is Nothing Then
                    frmPro._drPesquisa = drP
                End If
                frmPro.ShowDialog(Me)
                ' The dialog hands its row back through _drPesquisa; Nothing means there are no
                ' values to take.
                drP = frmPro._drPesquisa
                If Not drP Is Nothing Then
                    ' Only the four catalogue values come from the row, but all seven boxes are
                    ' then rewritten from _strValores, so any unsaved edits in the received, unit
                    ' and discount boxes are replaced by their stored values.
                    With _strValores
                        .dCompra = drP("VALOR_COMPRA")
                        .dEmbalagem = drP("QTA_EMBALAGEM")
                        .dMargem = drP("PER_MARGEM")
                        .dVenda = drP("VALOR_VENDA")

                        RecebidoTextBox.Text = objAUX.FormatDec(.dRecebido, iCasasQtd, True)
                        UnitarioTextBox.Text = objAUX.FormatDec(.dUnitario, iCasasVlr, True)
                        DescontoTextBox.Text = objAUX.FormatDec(.dDesconto, 2, True)

                        CompraTextBox.Text = objAUX.FormatDec(.dCompra, iCasasVlr, True)
                        EmbalagemTextBox.Text = objAUX.FormatDec(.dEmbalagem, iCasasQtd, True)
                        MargemTextBox.Text = objAUX.FormatDec(.dMargem, 4, True)
                        VendaTextBox.Text = objAUX.FormatDec(.dVenda, iCasasVlr, True)
                    End With
                End If
                CadastroButton.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CadastroButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            CadastroButton.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Leaves without saving: _strValores keeps the values it had and _bSair becomes True.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            ' This check matters because FormValores_KeyDown calls the handler directly, bypassing
            ' the button's own disabled state.
            If F9Button.Enabled Then
                F9Button.Enabled = False
                Me.Sair(True)
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim bPerm As Boolean
        Try
            If F12Button.Enabled Then
                F12Button.Enabled = False
                With _strValores
                    ' Asks for the fixed function code 615 for the current user and store; the
                    ' answer only matters when the sale price is zero or negative.
                    bPerm = Conexao.Permissao.Autoriza_Modulo_Funcao(615,
                                                         sUser,
                                                         sCodLoja,
                                                         Conexao.GenericCommand.GenericConnection,
                                                         False, "", False)
                    ' A difference in any of the six editable boxes marks the record as changed;
                    ' the received box is not compared. If Convert.ToDecimal cannot parse a box's
                    ' text it throws, and the Catch keeps the form open.
                    If (.dCompra <> Convert.ToDecimal(CompraTextBox.Text)) OrElse
                       (.dVenda <> Convert.ToDecimal(VendaTextBox.Text)) OrElse
                       (.dEmbalagem <> Convert.ToDecimal(EmbalagemTextBox.Text)) OrElse
                       (.dMargem <> Convert.ToDecimal(MargemTextBox.Text)) OrElse
                       (.dUnitario <> Convert.ToDecimal(UnitarioTextBox.Text)) OrElse
                       (.dDesconto <> Convert.ToDecimal(DescontoTextBox.Text)) Then
                        .sAltera = "S"
                    Else
                        .sAltera = "N"
                    End If
                    ' A zero or negative sale price is blocked only for users without the
                    ' permission and only when something changed. The box is reset to "0" and
                    ' focused, Exit Sub leaves the form open, and Finally still re-enables F12.
                    If Not bPerm AndAlso
                       Convert.ToDecimal(VendaTextBox.Text) <= 0 AndAlso
                       .sAltera = "S" Then
                        MessageBox.Show(Me, "Usuário Não Tem Acesso a Gravar Valor de Venda Zerado ." & vbCrLf & "Verifique .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        VendaTextBox.Text = "0"
                        VendaTextBox.Select()
                        Exit Sub
                    End If
                    ' The stored values are overwritten before the write, so _strValores reflects
                    ' the boxes even when GravaValores fails.
                    .dCompra = Convert.ToDecimal(CompraTextBox.Text)
                    .dVenda = Convert.ToDecimal(VendaTextBox.Text)
                    .dEmbalagem = Convert.ToDecimal(EmbalagemTextBox.Text)
                    .dMargem = Convert.ToDecimal(MargemTextBox.Text)
                    .dUnitario = Convert.ToDecimal(UnitarioTextBox.Text)
                    .dDesconto = Convert.ToDecimal(DescontoTextBox.Text)
                End With
                ' The database is written only when something changed. dConversor and sFlgMargem
                ' pass through unchanged, since this form never edits them.
                If _strValores.sAltera = "S" AndAlso
                    Not GravaValores(_strValores.dCompra, _strValores.sCodProduto,
                                     _strValores.dMargem, _strValores.dEmbalagem,
                                     _strValores.sFlgMargem, _strValores.dVenda,
                                     _strValores.dConversor) Then
                    MessageBox.Show(Me, "Não Foi Possíbel Atualizar Valores!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                ' If GravaValores returned False, the form still closes with _bSair False after
                ' the message; if it threw, the Catch shows the error and the form stays open.
                Me.Sair(False)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            F12Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Shows the caller's values using the same decimal places as the KeyPress and Validated
    ''' formatting, so Venda can later detect edits by comparing each box's text with its
    ''' re-formatted stored value.
    ''' </summary>
    Private Sub FormValores_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            With _strValores
                RecebidoTextBox.Text = objAUX.FormatDec(.dRecebido, iCasasQtd, True)
                UnitarioTextBox.Text = objAUX.FormatDec(.dUnitario, iCasasVlr, True)
                DescontoTextBox.Text = objAUX.FormatDec(.dDesconto, 2, True)

                CompraTextBox.Text = objAUX.FormatDec(.dCompra, iCasasVlr, True)
                EmbalagemTextBox.Text = objAUX.FormatDec(.dEmbalagem, iCasasQtd, True)
                MargemTextBox.Text = objAUX.FormatDec(.dMargem, 4, True)
                VendaTextBox.Text = objAUX.FormatDec(.dVenda, iCasasVlr, True)
            End With
            ' Must run before the product search or GravaValores uses _oComando.
            _oComando.Connection = GenericConnection
            If _sCodLoja = String.Empty Then _sCodLoja = sCodLoja
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormValores_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the update text with ClassComando.AtualizaValor for _sCodLoja, runs it through _oAdo
    ''' and returns the execution result. Any exception is rethrown with "GravaValores" prefixed to
    ''' its message, so F12's Catch shows where it came from.
    ''' </summary>
    Private Function GravaValores(ByVal dCompra As Decimal, ByVal sCodProd As String,
                      ByVal dMargem As Decimal, ByVal dEmbalagem As Decimal,
                      ByVal sFixa As String, ByVal dVenda As Decimal,
                      ByVal dConversor As Decimal) As Boolean

        Dim bRet As Boolean
        Try
            _oComando.CommandText = ClassComando.AtualizaValor(dCompra, sCodProd, _sCodLoja,
                                                  dMargem, dEmbalagem, sFixa, dVenda,
                                                  dConversor)
            bRet = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
            Return bRet
        Catch ex As Exception
            Throw New Exception("GravaValores" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Closes the form and records in _bSair how it was left; the Object parameter is converted
    ''' with CBool.
    ''' </summary>
    Private Sub Sair(ByVal bSair As Object)
        Try
            Me.Close()
            _bSair = CBool(bSair)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Recalculates the dependent price after a box is validated. bCompra is False only when the
    ''' sale box was validated, and bMargem is True when sFlgMargem is "S", meaning the margin is
    ''' held and the price on the other side is recomputed.
    ''' </summary>
    Private Sub Venda(ByVal bCompra As Boolean, ByVal bMargem As Boolean)
        Dim iAux As Boolean = True
        Dim oTexto As New TextBox
        Dim dRecebido As Decimal
        Dim dUnitario As Decimal
        Dim dVenda As Decimal
        Dim dEmbalagem As Decimal
        Dim dConversor As Decimal
        Dim dMargem As Decimal
        Dim bAlterado As Boolean = False

        Try
            With _strValores
                ' Nothing was edited when every box still shows its stored value, formatted the
                ' same way, so no recalculation happens.
                If RecebidoTextBox.Text = objAUX.FormatDec(.dRecebido, iCasasQtd, True) AndAlso
                    UnitarioTextBox.Text = objAUX.FormatDec(.dUnitario, iCasasVlr, True) AndAlso
                    DescontoTextBox.Text = objAUX.FormatDec(.dDesconto, 2, True) AndAlso
                    CompraTextBox.Text = objAUX.FormatDec(.dCompra, iCasasVlr, True) AndAlso
                    EmbalagemTextBox.Text = objAUX.FormatDec(.dEmbalagem, iCasasQtd, True) AndAlso
                    MargemTextBox.Text = objAUX.FormatDec(.dMargem, 4, True) AndAlso
                    VendaTextBox.Text = objAUX.FormatDec(.dVenda, iCasasVlr, True) Then Exit Sub
            End With
            dRecebido = 0
            ' The boxes use a comma as decimal separator and dots between thousands; removing the
            ' dots and turning the comma into a dot gives text Val can read, e.g. "1.234,56"
            ' becomes "1234.56". Note that dUnitario receives the sale box and dVenda the purchase
            ' box.
            dUnitario = Val(VendaTextBox.Text.Replace(".", "").Replace(",", "."))
            dVenda = Val(CompraTextBox.Text.Replace(".", "").Replace(",", "."))
            ' The conversion factor is always 1 here; the stored dConversor only decides, below,
            ' whether the package box is used.
            dConversor = 1
            ' When no conversion factor is stored but a package quantity is, the purchase price is
            ' taken as already per unit and the package box is ignored.
            If _strValores.dConversor <= 0 AndAlso
               _strValores.dEmbalagem > 0 Then
                dEmbalagem = 1
            Else
                dEmbalagem = Val(EmbalagemTextBox.Text.Replace(".", "").Replace(",", "."))
            End If
            dMargem = Val(MargemTextBox.Text.Replace(".", "").Replace(",", "."))

            ' Gives the unit cost, e.g. a purchase of 10,00 with package 2 gives 5. A zero package
            ' makes this Decimal division throw, and the ArithmeticException branch passes the
            ' error on to DadosCadastro_Validated.
            dRecebido = (dVenda / dEmbalagem) / dConversor
            ' The sale box counts as out of line when it differs from the unit cost plus the
            ' margin, e.g. a unit cost of 5 with margin 50 expects 7,50.
            bAlterado = (VendaTextBox.Text <> objAUX.FormatDec(dRecebido + ((dRecebido * dMargem) / 100), iCasasVlr, True))
            ' Only one guard in this chain runs. A zero purchase price is replaced by 1 in both
            ' the variable and the box, and the dConversor branch never applies because the factor
            ' was just set to 1.
            If dVenda = 0 Then
                dVenda = 1
                CompraTextBox.Text = "1"
                FormatVal.Valor(Nothing, CompraTextBox, True, iCasasVlr)
            ElseIf dConversor = 0 Then
                dConversor = 1
            ElseIf dEmbalagem = 0 Then
                dEmbalagem = 1
                EmbalagemTextBox.Text = 1
                FormatVal.Valor(Nothing, EmbalagemTextBox, True, iCasasQtd)
            End If
            ' If the four price boxes still equal their stored values, only the received, unit or
            ' discount boxes changed, and no price is recalculated.
            If bAlterado AndAlso
               CompraTextBox.Text = objAUX.FormatDec(_strValores.dCompra, iCasasVlr, True) AndAlso
               EmbalagemTextBox.Text = objAUX.FormatDec(_strValores.dEmbalagem, iCasasQtd, True) AndAlso
               MargemTextBox.Text = objAUX.FormatDec(_strValores.dMargem, 4, True) AndAlso
               VendaTextBox.Text = objAUX.FormatDec(_strValores.dVenda, iCasasVlr, True) Then bAlterado = False
            If bAlterado Then
                If bMargem Then
                    Select Case bCompra
                        Case True
                            ' iAux is always True, so this branch always recomputes the sale price
                            ' from the purchase price, the package and the held margin.
                            If iAux = True Then
                                dRecebido = (dVenda / dEmbalagem) / dConversor
                                VendaTextBox.Text = objAUX.FormatDec(dRecebido + ((dRecebido * dMargem) / 100), iCasasVlr, True)
                                FormatVal.Valor(Nothing, VendaTextBox, True, iCasasVlr)
                            End If
                        Case False
                            ' Removes the margin from the sale price as sale × 100 / (100 +
                            ' margin), e.g. 7,50 with margin 50 gives 5; times package 2 that
                            ' gives a purchase price of 10,00.
                            dRecebido = dUnitario - ((dUnitario * dMargem) / (100 + dMargem))
                            CompraTextBox.Text = objAUX.FormatDec(((dRecebido * dEmbalagem) * dConversor), iCasasVlr, True)
                            FormatVal.Valor(Nothing, CompraTextBox, True, iCasasVlr)
                    End Select
                Else
                    ' Which value is recomputed depends on which box has focus when this runs, not
                    ' on which box was validated. With the margin box focused the sale price
                    ' follows the margin; otherwise the margin follows the sale price.
                    If MargemTextBox.Focused Then
                        dRecebido = (dVenda / dEmbalagem) / dConversor
                        VendaTextBox.Text = objAUX.FormatDec(dRecebido + ((dRecebido * dMargem) / 100), iCasasVlr, True)
                        FormatVal.Valor(Nothing, VendaTextBox, True, iCasasVlr)
                    Else
                        ' Derives the margin from the sale price and the unit cost, e.g. a sale of
                        ' 7,50 against 10,00 / 2 gives 750 / 5 − 100 = 50.
                        MargemTextBox.Text = objAUX.FormatDec(((dUnitario * 100) / (dVenda / dEmbalagem)) - 100, 4, True)
                    End If
                    ' Caps the margin at 999,9999, the largest four-decimal value below 1000,
                    ' written in the comma format the boxes use.
                    If Convert.ToDouble(Convert.ToDecimal(MargemTextBox.Text)) > 999.9999 Then
                        MargemTextBox.Text = "999,9999"
                    End If
                End If
            End If
        Catch ex As ArithmeticException
            ' Arithmetic errors go to the caller instead of being shown here; other errors are
            ' shown and swallowed.
            Throw ex
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Venda", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus in a fixed cycle (purchase, package, margin, sale, unit, discount, then
    ''' back to purchase) and selects the next box's text, so typing replaces it.
    ''' </summary>
    Private Sub Dados_KeyDown(sender As Object, e As KeyEventArgs) _
        Handles UnitarioTextBox.KeyDown, VendaTextBox.KeyDown, MargemTextBox.KeyDown,
                EmbalagemTextBox.KeyDown, CompraTextBox.KeyDown, DescontoTextBox.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                ' The name is read late-bound from sender and upper-cased, so the cases match
                ' regardless of how the control name is cased.
                Select Case sender.NAME.TOUPPER
                    Case "COMPRATEXTBOX"
                        EmbalagemTextBox.SelectAll()
                        EmbalagemTextBox.Select()
                    Case "DESCONTOTEXTBOX"
                        CompraTextBox.SelectAll()
                        CompraTextBox.Select()
                    Case "EMBALAGEMTEXTBOX"
                        MargemTextBox.SelectAll()
                        MargemTextBox.Select()
                    Case "MARGEMTEXTBOX"
                        VendaTextBox.SelectAll()
                        VendaTextBox.Select()
                    Case "UNITARIOTEXTBOX"
                        DescontoTextBox.SelectAll()
                        DescontoTextBox.Select()
                    Case "VENDATEXTBOX"
                        UnitarioTextBox.SelectAll()
                        UnitarioTextBox.Select()
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Dados_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Filters each keystroke through FormatVal.Valor with the box's decimal places: 4 for margin,
    ''' 2 for discount, iCasasQtd for package and iCasasVlr for the rest. These match the places
    ''' used when the values are displayed.
    ''' </summary>
    Private Sub Dados_KeyPress(sender As Object, e As KeyPressEventArgs) _
        Handles UnitarioTextBox.KeyPress, VendaTextBox.KeyPress, MargemTextBox.KeyPress,
                EmbalagemTextBox.KeyPress, CompraTextBox.KeyPress, DescontoTextBox.KeyPress
        Try
            If sender.name = "MargemTextBox" Then
                FormatVal.Valor(e, sender, False, 4)
            ElseIf sender.name = "DescontoTextBox" Then
                FormatVal.Valor(e, sender, False, 2)
            ElseIf sender.name = "EmbalagemTextBox" Then
                FormatVal.Valor(e, sender, False, iCasasQtd)
            Else
                FormatVal.Valor(e, sender, False, iCasasVlr)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Dados_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' 120 and 123 are the F9 and F12 key codes, so the function keys run the same handlers as the
    ''' buttons.
    ''' </summary>
    Private Sub FormValores_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            Select Case e.KeyValue
                Case 120
                    Me.F9Button_Click(sender, New System.EventArgs)
                Case 123
                    Me.F12Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormValores_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Once a box validates, its text is reformatted with the final flag set and Venda
    ''' recalculates.
    ''' </summary>
    Private Sub DadosCadastro_Validated(sender As Object, e As EventArgs) Handles _
        UnitarioTextBox.Validated, VendaTextBox.Validated, MargemTextBox.Validated,
        EmbalagemTextBox.Validated, DescontoTextBox.Validated, CompraTextBox.Validated
        Try
            If sender.name = "MargemTextBox" Then
                FormatVal.Valor(Nothing, sender, True, 4)
            ElseIf sender.name = "DescontoTextBox" Then
                FormatVal.Valor(Nothing, sender, True, 2)
            ElseIf sender.name = "EmbalagemTextBox" Then
                FormatVal.Valor(Nothing, sender, True, iCasasQtd)
            Else
                FormatVal.Valor(Nothing, sender, True, iCasasVlr)
            End If
            If sender.name = "VendaTextBox" Then
                ' With a held margin, validating the sale box back-computes the purchase price;
                ' every other box recomputes forward from the purchase price.
                Call Venda(False, _strValores.sFlgMargem = "S")
            Else
                Call Venda(True, _strValores.sFlgMargem = "S")
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DadosCadastro_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
