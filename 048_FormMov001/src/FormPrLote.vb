' Collects how a product quantity is split across up to ten batches, checks each batch against the
' database, and hands the result back as a table. The user fills quantity and batch boxes row by
' row. Leaving a quantity box recomputes the typed total in DigitadoLabel, which every check
' compares with the expected total in InformadoLabel. Leaving a batch box looks the batch up
' through SelecionaLote and compares its stock with the row quantity. F12 confirms only when both
' totals match: GravaLote rebuilds dtLote from the filled rows and Saida runs the final checks
' before closing. F9 discards the entries.
Imports Auxiliares

Public Class FormPrLote
    ''' <summary>
    ''' Expected total for the whole split; Load copies it into InformadoLabel only when it is above
    ''' zero.
    ''' </summary>
    Public dQtd As Integer = 0
    ''' <summary>
    ''' Product code used as a lookup parameter in SelecionaLote and as the name of the result table
    ''' built in MontaLote.
    ''' </summary>
    Public sCodProd As String = String.Empty
    ''' <summary>
    ''' When not empty, appended to the result table name after a hyphen.
    ''' </summary>
    Public sCfop As String = String.Empty
    Public _sLoja As String = String.Empty
    ''' <summary>
    ''' Result of the form, with one row per saved batch. MontaLote replaces it with a new, empty
    ''' table, so it holds only what the last F9 or F12 left.
    ''' </summary>
    Public dtLote As New DataTable
    Public dsLote As New DataSet
    ''' <summary>
    ''' When True, VerificaPsi refuses to close the form on F12 while nothing has been typed against
    ''' a positive expected total.
    ''' </summary>
    Public bPsicotropico As Boolean = False
    Private dtaux As New DataTable
    Private oComando As New Conexao.GenericCommand
    ''' <summary>
    ''' Runs the batch query for SelecionaLote and fills its table.
    ''' </summary>
    Private oAdo As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' Converts the date columns returned by the batch query into the strings stored in dtLote.
    ''' </summary>
    Private oData As New Auxiliares.Data
    ''' <summary>
    ''' True while Enter in a batch box opens the next row, so Lote_Validated still checks that
    ''' batch.
    ''' </summary>
    Private bEnterLote As Boolean = False
#Region "Eventos"
    ''' <summary>
    ''' Abandons the batch entry. The button is disabled for the duration so a second click or F9
    ''' press cannot run this again while its message boxes are open.
    ''' </summary>
    Private Sub F9Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled Then
                F9Button.Enabled = False
                ' The reset happens only when the totals differ and the user answers Yes. When the
                ' totals already match, or the user answers No, the method re-enables the button
                ' and returns without closing the form.
                If Val(DigitadoLabel.Text) <> Val(InformadoLabel.Text) AndAlso MessageBox.Show("Quantidade Digitada Inválida, Zera Informação de Lote?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    MontaLote()
                Else
                    F9Button.Enabled = True
                    Exit Sub
                End If
                ' Saida(True) asks a second confirmation; answering No there leaves the form open
                ' with the new, empty dtLote.
                Saida(True)
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F9button", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F9Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Confirms the entry. The save runs only when the typed total exactly equals the expected
    ''' total. Otherwise the user is sent back to the first quantity box.
    ''' </summary>
    Private Sub F12Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled Then
                F12Button.Enabled = False
                ' The total is recomputed first because pressing F12 does not move focus, so the
                ' box being edited may not have raised Validated yet and DigitadoLabel could be
                ' stale.
                Qtd_Validated(sender, New System.EventArgs)
                If Val(DigitadoLabel.Text) > Val(InformadoLabel.Text) Then
                    MessageBox.Show("Quantidade Digitada Maior que a Informada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Qtd1TextBox.Select()
                ElseIf Val(DigitadoLabel.Text) < Val(InformadoLabel.Text) Then
                    MessageBox.Show("Quantidade Digitada Menor que a Informada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Qtd1TextBox.Select()
                ElseIf Val(DigitadoLabel.Text) = Val(InformadoLabel.Text) Then
                    GravaLote()
                    Saida(False)
                End If
                F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F12Button", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F12Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Opens the rows that already hold a quantity when the form loads, in order from row 2, and
    ''' leaves focus on the last opened batch box. The walk stops at the first empty row among rows
    ''' 2 to 8. Rows 9 and 10 are each checked without stopping. Example: rows 2 and 3 filled and
    ''' row 4 empty enables rows 2 and 3, focuses Lote3TextBox, and never looks at rows 5 to 10.
    ''' </summary>
    Private Sub AtivaCampos()
        Try
            'verifica se o campos estão vazio ou não Ativa Proximo Campo
            If Qtd2TextBox.Text <> String.Empty Then
                Qtd2TextBox.Enabled = True
                Lote2TextBox.Enabled = True
                Lote2TextBox.Select()
            Else
                Exit Sub
            End If
            If Qtd3TextBox.Text <> String.Empty Then
                Qtd3TextBox.Enabled = True
                Lote3TextBox.Enabled = True
                Lote3TextBox.Select()
            Else
                Exit Sub
            End If
            If Qtd4TextBox.Text <> String.Empty Then
                Qtd4TextBox.Enabled = True
                Lote4TextBox.Enabled = True
                Lote4TextBox.Select()
            Else
                Exit Sub
            End If
            If Qtd5TextBox.Text <> String.Empty Then
                Qtd5TextBox.Enabled = True
                Lote5TextBox.Enabled = True
                Lote5TextBox.Select()
            Else
                Exit Sub
            End If
            If Qtd6TextBox.Text <> String.Empty Then
                Qtd6TextBox.Enabled = True
                Lote6TextBox.Enabled = True
                Lote6TextBox.Select()
            Else
                Exit Sub
            End If
            If Qtd7TextBox.Text <> String.Empty Then
                Qtd7TextBox.Enabled = True
                Lote7TextBox.Enabled = True
                Lote7TextBox.Select()
            Else
                Exit Sub
            End If
            If Qtd8TextBox.Text <> String.Empty Then
                Qtd8TextBox.Enabled = True
                Lote8TextBox.Enabled = True
                Lote8TextBox.Select()
            Else
                Exit Sub
            End If
            ' Unlike the earlier rows, an empty row 9 does not end the walk, so row 10 is still
            ' tested.
            If Qtd9TextBox.Text <> String.Empty Then
                Qtd9TextBox.Enabled = True
                Lote9TextBox.Enabled = True
                Lote9TextBox.Select()
            End If
            If Qtd10TextBox.Text <> String.Empty Then
                Qtd10TextBox.Enabled = True
                Lote10TextBox.Enabled = True
                Lote10TextBox.Select()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro AtivaCampos", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the expected total, reopens rows that already hold data, and computes the starting
    ''' typed total if row 1 holds a quantity.
    ''' </summary>
    Private Sub FormPrVcto_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' When dQtd is zero or negative, InformadoLabel keeps whatever text it already had.
            If dQtd > 0 Then
                InformadoLabel.Text = dQtd
            End If
            AtivaCampos()
            ' Qtd_Validated sums all ten rows, so a single call covers every row that already
            ' holds data.
            If Qtd1TextBox.Text <> String.Empty Then Qtd_Validated(sender, New System.EventArgs)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormPrVcto_Load", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Quantity boxes accept only digits and control keys such as Backspace. Signs and decimal
    ''' separators are rejected, so typed quantities are whole numbers.
    ''' </summary>
    Private Sub Campos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Qtd1TextBox.KeyPress, Qtd2TextBox.KeyPress, Qtd3TextBox.KeyPress, Qtd4TextBox.KeyPress, Qtd5TextBox.KeyPress, Qtd6TextBox.KeyPress, Qtd7TextBox.KeyPress, Qtd8TextBox.KeyPress, Qtd9TextBox.KeyPress, Qtd10TextBox.KeyPress
        Try
            If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Campo_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' F9 and F12 are routed to the button handlers even when a text box has focus. For that to
    ''' happen, the form's KeyPreview must be True.
    ''' </summary>
    Private Sub FormPrVcto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F9
                    F9Button_Click(sender, New System.EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormPrVcto_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Replacing e.KeyChar makes the control insert the uppercase letter, so batch codes are
    ''' entered in capitals.
    ''' </summary>
    Private Sub FormPrVcto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            If Char.IsLetter(e.KeyChar) Then e.KeyChar = Char.ToUpper(e.KeyChar)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormPrVcto_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Enter in a batch box either opens the next row or confirms. While the typed total is below
    ''' the expected total, the next row is enabled and its quantity box focused. When the totals
    ''' are equal, the handler behaves as F12. When the typed total is higher, Enter does nothing.
    ''' </summary>
    Private Sub Lote_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Lote1TextBox.KeyDown, Lote2TextBox.KeyDown, Lote3TextBox.KeyDown, Lote4TextBox.KeyDown, Lote5TextBox.KeyDown, Lote6TextBox.KeyDown, Lote7TextBox.KeyDown, Lote8TextBox.KeyDown, Lote9TextBox.KeyDown, Lote10TextBox.KeyDown
        Try
            If e.KeyValue = 13 Then
                If Val(DigitadoLabel.Text) < Val(InformadoLabel.Text) Then
                    ' The flag is set before Select because moving focus raises Validated on this
                    ' batch box inside the Select call. Lote_Validated reads the flag to check
                    ' this batch even though the next row has just been enabled.
                    bEnterLote = True
                    Select Case sender.name
                        Case "Lote1TextBox"
                            Qtd2TextBox.Enabled = True
                            Lote2TextBox.Enabled = True
                            Qtd2TextBox.Select()
                        Case "Lote2TextBox"
                            Qtd3TextBox.Enabled = True
                            Lote3TextBox.Enabled = True
                            Qtd3TextBox.Select()
                        Case "Lote3TextBox"
                            Qtd4TextBox.Enabled = True
                            Lote4TextBox.Enabled = True
                            Qtd4TextBox.Select()
                        Case "Lote4TextBox"
                            Qtd5TextBox.Enabled = True
                            Lote5TextBox.Enabled = True
                            Qtd5TextBox.Select()
                        Case "Lote5TextBox"
                            Qtd6TextBox.Enabled = True
                            Lote6TextBox.Enabled = True
                            Qtd6TextBox.Select()
                        Case "Lote6TextBox"
                            Qtd7TextBox.Enabled = True
                            Lote7TextBox.Enabled = True
                            Qtd7TextBox.Select()
                        Case "Lote7TextBox"
                            Qtd8TextBox.Enabled = True
                            Lote8TextBox.Enabled = True
                            Qtd8TextBox.Select()
                        Case "Lote8TextBox"
                            Qtd9TextBox.Enabled = True
                            Lote9TextBox.Enabled = True
                            Qtd9TextBox.Select()
                        Case "Lote9TextBox"
                            Qtd10TextBox.Enabled = True
                            Lote10TextBox.Enabled = True
                            Qtd10TextBox.Select()
                        ' Row 10 has no next row, so Enter simply re-enables it and sends focus
                        ' back to its own quantity box.
                        Case "Lote10TextBox"
                            Qtd10TextBox.Enabled = True
                            Lote10TextBox.Enabled = True
                            Qtd10TextBox.Select()
                    End Select
                    bEnterLote = False
                ElseIf Val(DigitadoLabel.Text) = Val(InformadoLabel.Text) Then
                    F12Button_Click(sender, New System.EventArgs) 'vai para enter 
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Lote_Keydown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Enter in a quantity box moves to the batch box on the same row. That focus change raises
    ''' Qtd_Validated, which refreshes DigitadoLabel before any batch handler compares totals.
    ''' </summary>
    Private Sub QTD_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Qtd1TextBox.KeyDown, Qtd2TextBox.KeyDown, Qtd3TextBox.KeyDown, Qtd4TextBox.KeyDown, Qtd5TextBox.KeyDown, Qtd6TextBox.KeyDown, Qtd7TextBox.KeyDown, Qtd8TextBox.KeyDown, Qtd9TextBox.KeyDown, Qtd10TextBox.KeyDown
        Try
            If e.KeyValue = 13 Then 'vai para enter 
                Select Case sender.name
                    Case "Qtd1TextBox"
                        Lote1TextBox.Select()
                    Case "Qtd2TextBox"
                        Lote2TextBox.Select()
                    Case "Qtd3TextBox"
                        Lote3TextBox.Select()
                    Case "Qtd4TextBox"
                        Lote4TextBox.Select()
                    Case "Qtd5TextBox"
                        Lote5TextBox.Select()
                    Case "Qtd6TextBox"
                        Lote6TextBox.Select()
                    Case "Qtd7TextBox"
                        Lote7TextBox.Select()
                    Case "Qtd8TextBox"
                        Lote8TextBox.Select()
                    Case "Qtd9TextBox"
                        Lote9TextBox.Select()
                    Case "Qtd10TextBox"
                        Lote10TextBox.Select()
                End Select
                ' Suppressing the key press keeps Enter from reaching the text box as a character
                ' and from sounding the default beep.
                e.SuppressKeyPress = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro QTD_Keydown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' When a batch box loses focus, looks up that row's batch and checks that its stock covers the
    ''' row quantity. Only one Case runs per call, with the same steps for each row. A missing batch
    ''' sends focus back to the batch box. Insufficient stock sends it back to the quantity box.
    ''' </summary>
    Private Sub Lote_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lote1TextBox.Validated, Lote3TextBox.Validated, Lote2TextBox.Validated, Lote4TextBox.Validated, Lote5TextBox.Validated, Lote6TextBox.Validated, Lote7TextBox.Validated, Lote8TextBox.Validated, Lote9TextBox.Validated, Lote10TextBox.Validated
        ' Starts at zero on every call. This matters because SelecionaLote adds to this value when
        ' the batch query returns several rows.
        Dim dQtaLote As Decimal
        Dim dQtaPed As Decimal
        Dim sLote As String = String.Empty
        Dim sVenc As String = String.Empty
        Dim sFab As String = String.Empty
        Try
            ' Nothing is checked once the typed total is above the expected total. F12 reports
            ' that case instead.
            If Val(DigitadoLabel.Text) <= Val(InformadoLabel.Text) Then
                Select Case sender.name
                    Case "Lote1TextBox"
                        sLote = Trim(Lote1TextBox.Text)
                        If Qtd1TextBox.Text.Trim <> String.Empty Then
                            If Publicas.objAUX.TestNumero(Qtd1TextBox.Text.Trim) Then
                                ' The trimmed text is converted implicitly to Decimal. If
                                ' TestNumero rejects the text, dQtaPed stays 0, so Quantidade
                                ' passes for any stock that is not negative.
                                dQtaPed = Trim(Qtd1TextBox.Text)
                            End If
                        End If
                        If Trim(Qtd1TextBox.Text) <> String.Empty Then
                            If Trim(Lote1TextBox.Text) <> String.Empty Then
                                ' The check runs only while the next row is still disabled, that
                                ' is, when this is the last open row, or when Enter in this box
                                ' has just opened the next row. Row 10 has no next row, so
                                ' it is always checked.
                                If Not Lote2TextBox.Enabled OrElse bEnterLote Then
                                    If Not SelecionaLote(sCodProd, sLote, Trim(Qtd1TextBox.Text), dQtaLote, sVenc, sFab) Then
                                        MessageBox.Show(Me, "Lote Não Localizado!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        ' Focus is restored through BeginInvoke so that Select
                                        ' runs after the current focus change has finished. A
                                        ' direct Select inside Validated would be overridden by
                                        ' the move that is in progress.
                                        BeginInvoke(New MethodInvoker(AddressOf Lote1TextBox.Select))
                                        Lote1TextBox.SelectAll()
                                    ElseIf Not Quantidade(dQtaLote, dQtaPed) Then
                                        BeginInvoke(New MethodInvoker(AddressOf Qtd1TextBox.Select))
                                        Qtd1TextBox.SelectAll()
                                    End If
                                End If
                            End If
                        End If
                    Case "Lote2TextBox"
                        sLote = Trim(Lote2TextBox.Text)
                        If Qtd2TextBox.Text.Trim <> String.Empty Then
                            If Publicas.objAUX.TestNumero(Qtd2TextBox.Text.Trim) Then
                                dQtaPed = Trim(Qtd2TextBox.Text)
                            End If
                        End If
                        If Trim(Qtd2TextBox.Text) <> String.Empty Then
                            If Trim(Lote2TextBox.Text) <> String.Empty Then
                                If Not Lote3TextBox.Enabled OrElse bEnterLote Then
                                    If Not SelecionaLote(sCodProd, sLote, Trim(Qtd2TextBox.Text), dQtaLote, sVenc, sFab) Then
                                        MessageBox.Show(Me, "Lote Não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        BeginInvoke(New MethodInvoker(AddressOf Lote2TextBox.Select))
                                        Lote2TextBox.SelectAll()
                                    ElseIf Not Quantidade(dQtaLote, dQtaPed) Then
                                        BeginInvoke(New MethodInvoker(AddressOf Qtd2TextBox.Select))
                                        Qtd2TextBox.SelectAll()
                                    End If
                                End If
                            End If
                        End If
                    Case "Lote3TextBox"
                        sLote = Trim(Lote3TextBox.Text)
                        If Qtd3TextBox.Text.Trim <> String.Empty Then
                            If Publicas.objAUX.TestNumero(Qtd3TextBox.Text.Trim) Then
                                dQtaPed = Trim(Qtd3TextBox.Text)
                            End If
                        End If
                        If Trim(Qtd3TextBox.Text) <> String.Empty Then
                            If Trim(Lote3TextBox.Text) <> String.Empty Then
                                If Not Lote4TextBox.Enabled OrElse bEnterLote Then
                                    If Not SelecionaLote(sCodProd, sLote, Trim(Qtd3TextBox.Text), dQtaLote, sVenc, sFab) Then
                                        MessageBox.Show(Me, "Lote Não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        BeginInvoke(New MethodInvoker(AddressOf Lote3TextBox.Select))
                                        Lote3TextBox.SelectAll()
                                    ElseIf Not Quantidade(dQtaLote, dQtaPed) Then
                                        BeginInvoke(New MethodInvoker(AddressOf Qtd3TextBox.Select))
                                        Qtd3TextBox.SelectAll()
                                    End If
                                End If
                            End If
                        End If
                    Case "Lote4TextBox"
                        sLote = Trim(Lote4TextBox.Text)
                        If Qtd4TextBox.Text.Trim <> String.Empty Then
                            If Publicas.objAUX.TestNumero(Qtd4TextBox.Text.Trim) Then
                                dQtaPed = Trim(Qtd4TextBox.Text)
                            End If
                        End If
                        If Trim(Qtd4TextBox.Text) <> String.Empty Then
                            If Trim(Lote4TextBox.Text) <> String.Empty Then
                                If Not Lote5TextBox.Enabled OrElse bEnterLote Then
                                    If Not SelecionaLote(sCodProd, sLote, Trim(Qtd4TextBox.Text), dQtaLote, sVenc, sFab) Then
                                        MessageBox.Show(Me, "Lote Não Localizado!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        BeginInvoke(New MethodInvoker(AddressOf Lote4TextBox.Select))
                                        Lote4TextBox.SelectAll()
                                    ElseIf Not Quantidade(dQtaLote, dQtaPed) Then
                                        BeginInvoke(New MethodInvoker(AddressOf Qtd4TextBox.Select))
                                        Qtd4TextBox.SelectAll()
                                    End If
                                End If
                            End If
                        End If
                    Case "Lote5TextBox"
                        sLote = Trim(Lote5TextBox.Text)
                        If Qtd5TextBox.Text.Trim <> String.Empty Then
                            If Publicas.objAUX.TestNumero(Qtd5TextBox.Text.Trim) Then
                                dQtaPed = Trim(Qtd5TextBox.Text)
                            End If
                        End If
                        If Trim(Qtd5TextBox.Text) <> String.Empty Then
                            If Trim(Lote5TextBox.Text) <> String.Empty Then
                                If Not Lote6TextBox.Enabled OrElse bEnterLote Then
                                    If Not SelecionaLote(sCodProd, sLote, Trim(Qtd5TextBox.Text), dQtaLote, sVenc, sFab) Then
                                        MessageBox.Show(Me, "Lote Não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        BeginInvoke(New MethodInvoker(AddressOf Lote5TextBox.Select))
                                        Lote5TextBox.SelectAll()
                                    ElseIf Not Quantidade(dQtaLote, dQtaPed) Then
                                        BeginInvoke(New MethodInvoker(AddressOf Qtd5TextBox.Select))
                                        Qtd5TextBox.SelectAll()
                                    End If
                                End If
                            End If
                        End If
                    Case "Lote6TextBox"
                        sLote = Trim(Lote6TextBox.Text)
                        If Qtd6TextBox.Text.Trim <> String.Empty Then
                            If Publicas.objAUX.TestNumero(Qtd6TextBox.Text.Trim) Then
                                dQtaPed = Trim(Qtd6TextBox.Text)
                            End If
                        End If
                        If Trim(Qtd6TextBox.Text) <> String.Empty Then
                            If Trim(Lote6TextBox.Text) <> String.Empty Then
                                If Not Lote7TextBox.Enabled OrElse bEnterLote Then
                                    If Not SelecionaLote(sCodProd, sLote, Trim(Qtd6TextBox.Text), dQtaLote, sVenc, sFab) Then
                                        MessageBox.Show(Me, "Lote Não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        BeginInvoke(New MethodInvoker(AddressOf Lote6TextBox.Select))
                                        Lote6TextBox.SelectAll()
                                    ElseIf Not Quantidade(dQtaLote, dQtaPed) Then
                                        BeginInvoke(New MethodInvoker(AddressOf Qtd6TextBox.Select))
                                        Qtd6TextBox.SelectAll()
                                    End If
                                End If
                            End If
                        End If
                    Case "Lote7TextBox"
                        sLote = Trim(Lote7TextBox.Text)
                        If Qtd7TextBox.Text.Trim <> String.Empty Then
                            If Publicas.objAUX.TestNumero(Qtd7TextBox.Text.Trim) Then
                                dQtaPed = Trim(Qtd7TextBox.Text)
                            End If
                        End If
                        If Trim(Qtd7TextBox.Text) <> String.Empty Then
                            If Trim(Lote7TextBox.Text) <> String.Empty Then
                                If Not Lote8TextBox.Enabled OrElse bEnterLote Then
                                    If Not SelecionaLote(sCodProd, sLote, Trim(Qtd7TextBox.Text), dQtaLote, sVenc, sFab) Then
                                        MessageBox.Show(Me, "Lote Não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        BeginInvoke(New MethodInvoker(AddressOf Lote7TextBox.Select))
                                        Lote7TextBox.SelectAll()
                                    ElseIf Not Quantidade(dQtaLote, dQtaPed) Then
                                        BeginInvoke(New MethodInvoker(AddressOf Qtd7TextBox.Select))
                                        Qtd7TextBox.SelectAll()
                                    End If
                                End If
                            End If
                        End If
                    Case "Lote8TextBox"
                        sLote = Trim(Lote8TextBox.Text)
                        If Qtd8TextBox.Text.Trim <> String.Empty Then
                            If Publicas.objAUX.TestNumero(Qtd8TextBox.Text.Trim) Then
                                dQtaPed = Trim(Qtd8TextBox.Text)
                            End If
                        End If
                        If Trim(Qtd8TextBox.Text) <> String.Empty Then
                            If Trim(Lote8TextBox.Text) <> String.Empty Then
                                If Not Lote9TextBox.Enabled OrElse bEnterLote Then
                                    If Not SelecionaLote(sCodProd, sLote, Trim(Qtd8TextBox.Text), dQtaLote, sVenc, sFab) Then
                                        MessageBox.Show(Me, "Lote Não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        BeginInvoke(New MethodInvoker(AddressOf Lote8TextBox.Select))
                                        Lote8TextBox.SelectAll()
                                    ElseIf Not Quantidade(dQtaLote, dQtaPed) Then
                                        BeginInvoke(New MethodInvoker(AddressOf Qtd8TextBox.Select))
                                        Qtd8TextBox.SelectAll()
                                    End If
                                End If
                            End If
                        End If
                    Case "Lote9TextBox"
                        sLote = Trim(Lote9TextBox.Text)
                        If Qtd9TextBox.Text.Trim <> String.Empty Then
                            If Publicas.objAUX.TestNumero(Qtd9TextBox.Text.Trim) Then
                                dQtaPed = Trim(Qtd9TextBox.Text)
                            End If
                        End If
                        If Trim(Qtd9TextBox.Text) <> String.Empty Then
                            If Trim(Lote9TextBox.Text) <> String.Empty Then
                                If Not Lote10TextBox.Enabled OrElse bEnterLote Then
                                    If Not SelecionaLote(sCodProd, sLote, Trim(Qtd9TextBox.Text), dQtaLote, sVenc, sFab) Then
                                        MessageBox.Show(Me, "Lote Não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        BeginInvoke(New MethodInvoker(AddressOf Lote9TextBox.Select))
                                        Lote9TextBox.SelectAll()
                                    ElseIf Not Quantidade(dQtaLote, dQtaPed) Then
                                        BeginInvoke(New MethodInvoker(AddressOf Qtd9TextBox.Select))
                                        Qtd9TextBox.SelectAll()
                                    End If
                                End If
                            End If
                        End If
                    Case "Lote10TextBox"
                        sLote = Trim(Lote10TextBox.Text)
                        If Qtd10TextBox.Text.Trim <> String.Empty Then
                            If Publicas.objAUX.TestNumero(Qtd10TextBox.Text.Trim) Then
                                dQtaPed = Trim(Qtd10TextBox.Text)
                            End If
                        End If
                        If Trim(Qtd10TextBox.Text) <> String.Empty Then
                            If Trim(Lote10TextBox.Text) <> String.Empty Then
                                If Not SelecionaLote(sCodProd, sLote, Trim(Qtd10TextBox.Text), dQtaLote, sVenc, sFab) Then
                                    MessageBox.Show(Me, "Lote Não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    BeginInvoke(New MethodInvoker(AddressOf Lote10TextBox.Select))
                                    Lote10TextBox.SelectAll()
                                ElseIf Not Quantidade(dQtaLote, dQtaPed) Then
                                    BeginInvoke(New MethodInvoker(AddressOf Qtd10TextBox.Select))
                                    Qtd10TextBox.SelectAll()
                                End If
                            End If
                        End If
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Lote_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes DigitadoLabel from scratch as the sum of every quantity box holding a number
    ''' TestNumero accepts, whether the row is enabled or not. It is also called directly by Load
    ''' and F12 to refresh the total.
    ''' </summary>
    Private Sub Qtd_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Qtd1TextBox.Validated, Qtd2TextBox.Validated, Qtd3TextBox.Validated, Qtd4TextBox.Validated, Qtd5TextBox.Validated, Qtd6TextBox.Validated, Qtd7TextBox.Validated, Qtd8TextBox.Validated, Qtd9TextBox.Validated, Qtd10TextBox.Validated
        Try
            ' Resetting the label to zero first makes each call independent of earlier totals. For
            ' example, rows holding 3 and 2 give "5", and clearing the 2 later gives "3".
            DigitadoLabel.Text = "0"
            If Qtd1TextBox.Text.Trim <> String.Empty Then
                If Publicas.objAUX.TestNumero(Qtd1TextBox.Text.Trim) Then
                    ' The running sum is kept as label text and read back with Val on each row, so
                    ' the label always holds the partial total.
                    DigitadoLabel.Text = (Val(DigitadoLabel.Text) + Val(Qtd1TextBox.Text))
                End If
            End If
            If Qtd2TextBox.Text.Trim <> String.Empty Then
                If Publicas.objAUX.TestNumero(Qtd2TextBox.Text.Trim) Then
                    DigitadoLabel.Text = (Val(DigitadoLabel.Text) + Val(Qtd2TextBox.Text))
                End If
            End If
            If Qtd3TextBox.Text.Trim <> String.Empty Then
                If Publicas.objAUX.TestNumero(Qtd3TextBox.Text.Trim) Then
                    DigitadoLabel.Text = (Val(DigitadoLabel.Text) + Val(Qtd3TextBox.Text))
                End If
            End If
            If Qtd4TextBox.Text.Trim <> String.Empty Then
                If Publicas.objAUX.TestNumero(Qtd4TextBox.Text.Trim) Then
                    DigitadoLabel.Text = (Val(DigitadoLabel.Text) + Val(Qtd4TextBox.Text))
                End If
            End If
            If Qtd5TextBox.Text.Trim <> String.Empty Then
                If Publicas.objAUX.TestNumero(Qtd5TextBox.Text.Trim) Then
                    DigitadoLabel.Text = (Val(DigitadoLabel.Text) + Val(Qtd5TextBox.Text))
                End If
            End If
            If Qtd6TextBox.Text.Trim <> String.Empty Then
                If Publicas.objAUX.TestNumero(Qtd6TextBox.Text.Trim) Then
                    DigitadoLabel.Text = (Val(DigitadoLabel.Text) + Val(Qtd6TextBox.Text))
                End If
            End If
            If Qtd7TextBox.Text.Trim <> String.Empty Then
                If Publicas.objAUX.TestNumero(Qtd7TextBox.Text.Trim) Then
                    DigitadoLabel.Text = (Val(DigitadoLabel.Text) + Val(Qtd7TextBox.Text))
                End If
            End If
            If Qtd8TextBox.Text.Trim <> String.Empty Then
                If Publicas.objAUX.TestNumero(Qtd8TextBox.Text.Trim) Then
                    DigitadoLabel.Text = (Val(DigitadoLabel.Text) + Val(Qtd8TextBox.Text))
                End If
            End If
            If Qtd9TextBox.Text.Trim <> String.Empty Then
                If Publicas.objAUX.TestNumero(Qtd9TextBox.Text.Trim) Then
                    DigitadoLabel.Text = (Val(DigitadoLabel.Text) + Val(Qtd9TextBox.Text))
                End If
            End If
            If Qtd10TextBox.Text.Trim <> String.Empty Then
                If Publicas.objAUX.TestNumero(Qtd10TextBox.Text.Trim) Then
                    DigitadoLabel.Text = (Val(DigitadoLabel.Text) + Val(Qtd10TextBox.Text))
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Qtd_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
#End Region
#Region "Metodos"
    ''' <summary>
    ''' Rebuilds dtLote from the rows on screen. It starts by calling MontaLote to get an empty
    ''' table, so pressing F12 again does not duplicate rows. It then reads rows 1 to 10 in order
    ''' and adds one table row for each row with a positive quantity and a batch code, looking up
    ''' that batch's expiry and manufacture dates.
    ''' </summary>
    Private Function GravaLote() As Boolean
        Dim dQta As Decimal = 0
        Dim sLote As String = String.Empty
        Dim sVenc As String = String.Empty
        Dim sFab As String = String.Empty
        Try
            'carrega dados 
            MontaLote()
            'grava dados 
            For dPos As Integer = 1 To 10
                ' Quantity and batch are cleared on each pass so that a row failing TestNumero is
                ' skipped instead of reusing the previous row's values.
                dQta = 0
                sLote = String.Empty
                Select Case dPos
                    Case 1
                        If Qtd1TextBox.Text.Trim <> String.Empty Then
                            If Publicas.objAUX.TestNumero(Qtd1TextBox.Text.Trim) Then
                                dQta = Val(Qtd1TextBox.Text)
                                sLote = Trim(Lote1TextBox.Text)
                            End If
                        End If
                    Case 2
                        If Qtd2TextBox.Text.Trim <> String.Empty Then
                            If Publicas.objAUX.TestNumero(Qtd2TextBox.Text.Trim) Then
                                dQta = Val(Qtd2TextBox.Text)
                                sLote = Trim(Lote2TextBox.Text)
                            End If
                        End If
                    Case 3
                        If Qtd3TextBox.Text.Trim <> String.Empty Then
                            If Publicas.objAUX.TestNumero(Qtd3TextBox.Text.Trim) Then
                                dQta = Val(Qtd3TextBox.Text)
                                sLote = Trim(Lote3TextBox.Text)
                            End If
                        End If
                    Case 4
                        If Qtd4TextBox.Text.Trim <> String.Empty Then
                            If Publicas.objAUX.TestNumero(Qtd4TextBox.Text.Trim) Then
                                dQta = Val(Qtd4TextBox.Text)
                                sLote = Trim(Lote4TextBox.Text)
                            End If
                        End If
                    Case 5
                        If Qtd5TextBox.Text.Trim <> String.Empty Then
                            If Publicas.objAUX.TestNumero(Qtd5TextBox.Text.Trim) Then
                                dQta = Val(Qtd5TextBox.Text)
                                sLote = Trim(Lote5TextBox.Text)
                            End If
                        End If
                    Case 6
                        If Qtd6TextBox.Text.Trim <> String.Empty Then
                            If Publicas.objAUX.TestNumero(Qtd6TextBox.Text.Trim) Then
                                dQta = Val(Qtd6TextBox.Text)
                                sLote = Trim(Lote6TextBox.Text)
                            End If
                        End If
                    Case 7
                        If Qtd7TextBox.Text.Trim <> String.Empty Then
                            If Publicas.objAUX.TestNumero(Qtd7TextBox.Text.Trim) Then
                                dQta = Val(Qtd7TextBox.Text)
                                sLote = Trim(Lote7TextBox.Text)
                            End If
                        End If
                    Case 8
                        If Qtd8TextBox.Text.Trim <> String.Empty Then
                            If Publicas.objAUX.TestNumero(Qtd8TextBox.Text.Trim) Then
                                dQta = Val(Qtd8TextBox.Text)
                                sLote = Trim(Lote8TextBox.Text)
                            End If
                        End If
                    Case 9
                        If Qtd9TextBox.Text.Trim <> String.Empty Then
                            If Publicas.objAUX.TestNumero(Qtd9TextBox.Text.Trim) Then
                                dQta = Val(Qtd9TextBox.Text)
                                sLote = Trim(Lote9TextBox.Text)
                            End If
                        End If
                    Case 10
                        If Qtd10TextBox.Text.Trim <> String.Empty Then
                            If Publicas.objAUX.TestNumero(Qtd10TextBox.Text.Trim) Then
                                dQta = Val(Qtd10TextBox.Text)
                                sLote = Trim(Lote10TextBox.Text)
                            End If
                        End If
                End Select
                ' A quantity of 0 or an empty batch skips the row.
                If dQta > 0 AndAlso sLote <> String.Empty Then  'verifica se os campos foram preenchidos 
                    ' The dates are cleared per row because SelecionaLote hands their current
                    ' values to the query builder and overwrites them only when the batch is
                    ' found. A batch not found is therefore saved with empty dates rather than
                    ' those of the previous row.
                    sVenc = String.Empty
                    sFab = String.Empty
                    ' A copy is passed because SelecionaLote writes through both of its quantity
                    ' parameters by reference. The dQta written into the table must stay as typed.
                    Dim dQtaLote As Decimal = dQta
                    ' The return value is not checked here; the row is added whether or not the
                    ' batch was found.
                    SelecionaLote(sCodProd, sLote, dQtaLote, dQtaLote, sVenc, sFab)
                    ' Values go into the columns in order: QTD, LOTE, VENCIMENTO, FABRICACAO. For
                    ' example, quantity 12 with batch "L1" adds the row (12, "L1", expiry,
                    ' manufacture).
                    dtLote.Rows.Add(dQta, sLote, sVenc, sFab)
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro GravaLote", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Function

    ''' <summary>
    ''' Replaces dtLote with a new table that has the four result columns and no rows. F9 uses it to
    ''' discard entries and GravaLote uses it before filling.
    ''' </summary>
    Private Sub MontaLote()
        Try
            ' A new instance is created rather than clearing the rows, so any reference to the
            ' previous table keeps its old rows.
            dtLote = New DataTable
            dtLote.TableName = sCodProd
            ' For example, product "P1" with sCfop "C2" names the table "P1-C2"; with an empty
            ' sCfop it is just "P1". The columns are added without a type, so they hold strings.
            If sCfop <> String.Empty Then dtLote.TableName &= "-" & sCfop
            dtLote.Columns.Add("QTD")
            dtLote.Columns.Add("LOTE")
            dtLote.Columns.Add("VENCIMENTO")
            dtLote.Columns.Add("FABRICACAO")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro MontaLote", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False and warns the user when the batch stock is below the requested quantity. Equal
    ''' values pass: a stock of 8 against 8 requested returns True.
    ''' </summary>
    Private Function Quantidade(ByVal dQtaLote As Decimal, ByVal dQtaPed As Decimal) As Boolean
        Try
            ' The result is set to True before the comparison, so an exception in the comparison
            ' still leaves the check passed.
            Quantidade = True
            If dQtaLote < dQtaPed Then
                MessageBox.Show(Me, "Quantidade Informada Supera a Quantidade do Lote Informado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Quantidade", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Function

    ''' <summary>
    ''' Decides whether the form closes. With bF9 the user must confirm abandoning the entries.
    ''' Without it, the rows must be complete and the controlled-product rule satisfied. Any refusal
    ''' leaves the form open.
    ''' </summary>
    Private Sub Saida(ByVal bF9 As Boolean)
        Dim bOk As Boolean = True
        Dim sCamp As String = String.Empty
        Try
            If bF9 Then
                ' Answering No keeps the form open with focus on the first quantity box.
                If MessageBox.Show("Abandona Vencimentos Informados ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                    Qtd1TextBox.Select()
                    bOk = False
                End If
            Else
                ' When no row holds both fields and no enabled row is half filled, VerificaDados
                ' returns False with sCamp empty. Neither branch applies in that case, so the form
                ' closes.
                If VerificaDados(sCamp) Then 'verifica se existe informação 
                    If Not VerificaPsi() Then
                        MessageBox.Show("Informação de Lote e Vencimento Obrigatório." & vbNewLine & "Para Entrada de Produto Controlado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        Qtd1TextBox.Select()
                        bOk = False
                    End If
                ElseIf sCamp <> String.Empty Then
                    MessageBox.Show("Dados Inválido No Campo " & sCamp & "!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    bOk = False
                End If
            End If
            ' Exceptions raised by VerificaDados reach the Catch below, so the form stays open
            ' after that error message.
            If bOk Then Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Saida", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Queries the batches for the product and store and reports through its ByRef parameters. It
    ''' returns True when at least one row comes back. dQtaLote receives the stock, and sDtFab and
    ''' sDtVenc receive the dates of the first returned row. The incoming values of sDtFab and
    ''' sDtVenc are also handed to CommandMovimentacao.SelectLote before being overwritten, so
    ''' callers clear them first.
    ''' </summary>
    Private Function SelecionaLote(ByVal sCodProd As String, ByVal sLote As String, ByRef dQtaPed As Decimal, ByRef dQtaLote As Decimal, ByRef sDtVenc As String, ByRef sDtFab As String) As Boolean
        Dim oCom As New Conexao.GenericCommand
        Try
            SelecionaLote = False
            ' This local table shadows the form's dtaux field, so each lookup starts with an empty
            ' table.
            Dim dtaux As New DataTable
            oCom.Connection = Conexao.GenericCommand.GenericConnection
            With oCom.Parameters
                .Clear()
                .AddWithValue("@CODPRODUTO", sCodProd.Trim)
                .AddWithValue("@CODLOJA", _sLoja)
            End With
            ' The batch code and the current date strings go to the command builder. Product and
            ' store are passed as parameters.
            oCom.CommandText = CommandMovimentacao.SelectLote(sLote, sDtFab, sDtVenc, True)
            ' When the read fails or returns no rows, the function stays False and the ByRef
            ' values are left unchanged.
            If oAdo.GenericReadSql(dtaux, oCom, "LOTE", Nothing, True) Then 'retorna a data de emissão do vencimento
                If dtaux.Rows.Count > 0 Then
                    SelecionaLote = True
                    ' With several rows, the stock of every row is added onto the value dQtaLote
                    ' already holds. For example, rows with 10 and 5 and an incoming 0 give 15.
                    If dtaux.Rows.Count > 1 Then 'se mais de uma linha verifica a quantidade total em lote
                        For i As Integer = 0 To dtaux.Rows.Count - 1
                            dQtaLote += dtaux.Rows(i).Item("QTA_LOTE")
                            ' The dates are always taken from row 0, even inside the loop.
                            sDtFab = oData.DToST(dtaux.Rows(0).Item("DTA_FABRICACAO"), False)
                            sDtVenc = oData.DToST(dtaux.Rows(0).Item("DTA_VENCIMENTO"), False)
                        Next
                    Else
                        dQtaLote = dtaux.Rows(0).Item("QTA_LOTE")
                        sDtFab = oData.DToST(dtaux.Rows(0).Item("DTA_FABRICACAO"), False)
                        sDtVenc = oData.DToST(dtaux.Rows(0).Item("DTA_VENCIMENTO"), False)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception during the lookup counts as batch not found, after its message has
            ' been shown.
            SelecionaLote = False
            MessageBox.Show(ex.Message, "Erro Enter_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Function

    ''' <summary>
    ''' Returns False only when nothing has been typed, the product is flagged in bPsicotropico, and
    ''' the expected total is above zero. For example, typed 0, expected 10 and flag True blocks
    ''' closing. Any other combination returns True.
    ''' </summary>
    Private Function VerificaPsi() As Boolean
        Try
            VerificaPsi = False
            ' Saida calls this only after VerificaDados has returned True, so the zero total can
            ' only come from rows whose quantities add up to zero.
            If Val(DigitadoLabel.Text) = 0 AndAlso bPsicotropico AndAlso (Val(DigitadoLabel.Text) < Val(InformadoLabel.Text)) Then
                Return False
            End If
            Return True
        Catch ex As Exception
            VerificaPsi = False
        End Try
    End Function

    ''' <summary>
    ''' True when at least one row has both fields and no enabled row is missing one. The first
    ''' enabled row with only one of the two fields ends the scan with False and names the missing
    ''' field in sCampo. Enabled rows with both fields empty are skipped.
    ''' </summary>
    Private Function VerificaDados(ByRef sCampo As String) As Boolean
        Try
            VerificaDados = False
            sCampo = String.Empty
            For i As Integer = 1 To 10
                ' Rows are found by control name through Me.Controls, so the boxes must be direct
                ' children of the form. A missing name gives Nothing, and reading its Text raises
                ' an exception that is rethrown below.
                If Me.Controls("Qtd" & i & "TextBox").Text.Trim <> String.Empty AndAlso Me.Controls("Lote" & i & "TextBox").Text.Trim <> String.Empty Then
                    VerificaDados = True
                ElseIf Me.Controls("Qtd" & i & "TextBox").Enabled Then
                    ' A row with a quantity but no batch returns False with sCampo naming the
                    ' batch, so Saida reports it.
                    If Me.Controls("Lote" & i & "TextBox").Text.Trim <> String.Empty AndAlso Me.Controls("Qtd" & i & "TextBox").Text.Trim = String.Empty Then
                        ' A row with a batch but no quantity is reported by naming the quantity
                        ' field.
                        sCampo = "Quantidade Linha " & i
                        Return False
                    ElseIf Me.Controls("Qtd" & i & "TextBox").Text.Trim <> String.Empty Then
                        sCampo = "Lote Linha " & i
                        Return False
                    End If
                End If
            Next
        Catch ex As Exception
            ' The wrapped exception reaches the Catch in Saida, which shows it and leaves the form
            ' open.
            Throw New Exception("Erro VerificaDados" & vbNewLine & vbNewLine & ex.Message)
        End Try
    End Function
#End Region
End Class
