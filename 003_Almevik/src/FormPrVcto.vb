' Collects, for one product, up to ten rows of quantity, lot number, expiry date and manufacture
' date, and keeps the typed total equal to the expected quantity. On load the expected total goes
' into InformadoLabel, and the rows are filled from the dsLote table for this product or, failing
' that, from dtLote. Enter moves through each row in the order quantity, lot, manufacture, expiry,
' and may open the next row. Each quantity change updates the running total in DigitadoLabel. F12
' checks the dates and the totals, rebuilds dtLote with GravaLote and closes through Saida. F9
' abandons the entry, with an option to empty dtLote, and sets _bF9.
Imports Auxiliares.Publicas
Imports System.Windows.Forms

Public Class FormPrVcto

    ''' <summary>
    ''' Expected total quantity. It is shown in InformadoLabel at load only when it is greater than
    ''' zero.
    ''' </summary>
    Public dQtd As Integer = 0
    ''' <summary>
    ''' Product code. It names the DataTable that MontaLote builds, and VerificaLote uses it to find
    ''' the matching table in dsLote.
    ''' </summary>
    Public sCodProd As String = New String(String.Empty)
    ''' <summary>
    ''' Lot rows with the columns QTD, VENCIMENTO, FABRICACAO and LOTE. VerificaLote reads it to
    ''' prefill the rows. MontaLote replaces it with an empty table, and GravaLote then refills it
    ''' from the screen.
    ''' </summary>
    Public dtLote As New DataTable
    ''' <summary>
    ''' Lot tables entered earlier. VerificaLote looks here for a table named sCodProd, followed by
    ''' _iPosicao when that is zero or more.
    ''' </summary>
    Public dsLote As New DataSet
    ''' <summary>
    ''' Flags a controlled product. VerificaPsi uses it to refuse an exit when no quantity has been
    ''' typed.
    ''' </summary>
    Public bPsicotropico As Boolean
    ''' <summary>
    ''' Set only when Saida closes the form. True means the form was left through the F9 path.
    ''' </summary>
    Public _bF9 As Boolean
    ''' <summary>
    ''' When zero or more, it is appended to sCodProd to pick the dsLote table. The default of -1
    ''' leaves the product code alone.
    ''' </summary>
    Public _iPosicao As Integer = -1
    ''' <summary>
    ''' Maps each lot number (NRO_LOTE) to the row number it was typed in (IDE_CAMPO). DesenharTable
    ''' rebuilds it, VerificaLote fills it at load, and VerificaLoteDigitado fills it from the
    ''' screen.
    ''' </summary>
    Private _dtAuxLote As New DataTable

    Private oComando As New Conexao.GenericCommand
    Private oAdo As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' Supplies CToD, whose result is passed to CDate when manufacture and expiry dates are
    ''' compared.
    ''' </summary>
    Private oData As New Auxiliares.Data

    ''' <summary>
    ''' Abandon handler. It is reached by clicking the button or through FormPrVcto_KeyDown when F9
    ''' is pressed.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            ' Disabling the button while the handler runs stops a second F9 press from entering
            ' again before the dialogs close. Both the normal path and the Catch block turn it
            ' back on.
            If F9Button.Enabled Then
                F9Button.Enabled = False
                ' Val turns the label texts into numbers, so a blank label counts as 0. Only a
                ' mismatch offers to reset dtLote, through MontaLote, to an empty table with no
                ' rows.
                If Val(Me.DigitadoLabel.Text) <> Val(Me.InformadoLabel.Text) Then
                    If MessageBox.Show("Quantidade Digitada Inválida. Zerar Informação de Lote ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        MontaLote()
                    End If
                End If
                Saida(True)
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F9button", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F9Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Confirm handler, reached by click or by the F12 key. It saves only when the typed total
    ''' equals the expected total exactly.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled Then
                F12Button.Enabled = False
                ' The total is recalculated first because a quantity box that still has focus has
                ' not raised Validated yet, so DigitadoLabel could be stale when F12 is pressed
                ' from the keyboard.
                Qtd_Validated(sender, New System.EventArgs)
                ' Any non-blank date that fails objAUX.TestData stops the save before the totals
                ' are compared.
                If VerificaData() = False Then
                    MessageBox.Show(" Data Informada Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    F12Button.Enabled = True
                    Exit Sub
                End If
                ' Example: expected 10 and typed 12 gives the "greater" message, typed 8 gives the
                ' "less" message, and focus returns to the first quantity box. Only exactly 10
                ' moves on to saving.
                If Val(Me.DigitadoLabel.Text) > Val(Me.InformadoLabel.Text) Then
                    MessageBox.Show("Quantidade Digitado Maior Que a Informada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Qtd1TextBox.Select()
                ElseIf Val(Me.DigitadoLabel.Text) < Val(Me.InformadoLabel.Text) Then
                    MessageBox.Show("Quantidade Digitado Menor Que a Informada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Qtd1TextBox.Select()
                ElseIf Val(Me.DigitadoLabel.Text) = Val(Me.InformadoLabel.Text) Then
                    ' GravaLote rebuilds dtLote before Saida validates the rows. If Saida then
                    ' refuses to close, dtLote already holds the new rows.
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
    ''' Enables rows 2 to 8 in order, each one only while its quantity box has text, and stops at
    ''' the first empty one. Rows 9 and 10 are checked on their own even when earlier rows are
    ''' empty. Focus ends in the lot box of the last row enabled. Row 1 is not changed here.
    ''' </summary>
    Private Sub AtivaCampos()

        Try
            If Me.Qtd2TextBox.Text <> String.Empty Then
                Me.Qtd2TextBox.Enabled = True
                Me.Venc2MaskedTextBox.Enabled = True
                Me.Fab2MaskedTextBox.Enabled = True
                Me.Lote2TextBox.Enabled = True
                Me.Lote2TextBox.Select()
            Else
                Exit Sub
            End If

            If Me.Qtd3TextBox.Text <> String.Empty Then
                Me.Qtd3TextBox.Enabled = True
                Me.Venc3MaskedTextBox.Enabled = True
                Me.Fab3MaskedTextBox.Enabled = True
                Me.Lote3TextBox.Enabled = True
                Me.Lote3TextBox.Select()
            Else
                Exit Sub
            End If

            If Me.Qtd4TextBox.Text <> String.Empty Then
                Me.Qtd4TextBox.Enabled = True
                Me.Venc4MaskedTextBox.Enabled = True
                Me.Fab4MaskedTextBox.Enabled = True
                Me.Lote4TextBox.Enabled = True
                Me.Lote4TextBox.Select()
            Else
                Exit Sub
            End If

            If Me.Qtd5TextBox.Text <> String.Empty Then
                Me.Qtd5TextBox.Enabled = True
                Me.Venc5MaskedTextBox.Enabled = True
                Me.Fab5MaskedTextBox.Enabled = True
                Me.Lote5TextBox.Enabled = True
                Me.Lote5TextBox.Select()
            Else
                Exit Sub
            End If

            If Me.Qtd6TextBox.Text <> String.Empty Then
                Me.Qtd6TextBox.Enabled = True
                Me.Venc6MaskedTextBox.Enabled = True
                Me.Fab6MaskedTextBox.Enabled = True
                Me.Lote6TextBox.Enabled = True
                Me.Lote6TextBox.Select()
            Else
                Exit Sub
            End If

            If Me.Qtd7TextBox.Text <> String.Empty Then
                Me.Qtd7TextBox.Enabled = True
                Me.Venc7MaskedTextBox.Enabled = True
                Me.Fab7MaskedTextBox.Enabled = True
                Me.Lote7TextBox.Enabled = True
                Me.Lote7TextBox.Select()
            Else
                Exit Sub
            End If

            If Me.Qtd8TextBox.Text <> String.Empty Then
                Me.Qtd8TextBox.Enabled = True
                Me.Venc8MaskedTextBox.Enabled = True
                Me.Fab8MaskedTextBox.Enabled = True
                Me.Lote8TextBox.Enabled = True
                Me.Lote8TextBox.Select()
            Else
                Exit Sub
            End If

            ' Unlike the earlier rows, a blank row 9 does not end the method, so row 10 is still
            ' checked.
            If Me.Qtd9TextBox.Text <> String.Empty Then
                Me.Qtd9TextBox.Enabled = True
                Me.Venc9MaskedTextBox.Enabled = True
                Me.Fab9MaskedTextBox.Enabled = True
                Me.Lote9TextBox.Enabled = True
                Me.Lote9TextBox.Select()
            End If

            If Me.Qtd10TextBox.Text <> String.Empty Then
                Me.Qtd10TextBox.Enabled = True
                Me.Venc10MaskedTextBox.Enabled = True
                Me.Fab10MaskedTextBox.Enabled = True
                Me.Lote10TextBox.Enabled = True
                Me.Lote10TextBox.Select()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro AtivaCampos", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Replaces _dtAuxLote with an empty two-column table. Any error is rethrown with the method
    ''' name added to the message.
    ''' </summary>
    Private Sub DesenharTable()
        Try
            _dtAuxLote = New DataTable
            _dtAuxLote.Columns.Add("NRO_LOTE")
            _dtAuxLote.Columns.Add("IDE_CAMPO")
        Catch ex As Exception
            Throw New Exception("Erro DesenharTable" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Order matters here. The helper table must exist before VerificaLote adds rows to it, and the
    ''' total is recalculated only after VerificaLote may have filled the quantity boxes.
    ''' </summary>
    Private Sub FormPrVcto_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' With zero or a negative value, InformadoLabel keeps its designer text.
            If dQtd > 0 Then
                Me.InformadoLabel.Text = dQtd
            End If

            DesenharTable()

            AtivaCampos()

            VerificaLote()

            ' The total is recalculated only when row 1 received a quantity.
            If Me.Qtd1TextBox.Text <> String.Empty Then
                Qtd_Validated(sender, New System.EventArgs)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormPrVcto_Load", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        End Try

    End Sub

    ''' <summary>
    ''' Clears all ten rows. The row 1 date boxes are cleared first, and their empty text is then
    ''' copied into the date boxes of every row.
    ''' </summary>
    Private Sub LimpaTela()
        Try
            For i As Integer = 1 To 10
                If i = 1 Then
                    Me.Venc1MaskedTextBox.Clear()
                    Me.Fab1MaskedTextBox.Clear()
                End If
                Me.Controls.Item("Qtd" & i & "TextBox").Text = String.Empty
                Me.Controls.Item("Lote" & i & "TextBox").Text = String.Empty
                ' On the first pass, row 1 copies its own freshly cleared text, so every row ends
                ' with the same blank date text.
                Me.Controls.Item("Venc" & i & "MaskedTextBox").Text = Me.Venc1MaskedTextBox.Text
                Me.Controls.Item("Fab" & i & "MaskedTextBox").Text = Me.Fab1MaskedTextBox.Text
            Next
        Catch ex As Exception
            Throw New Exception("LimpaTela" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds dtLote from the ten rows on screen, merging rows that share a lot number into one
    ''' row with the summed quantity.
    ''' </summary>
    Private Function GravaLote() As Boolean
        Dim rTrue As Boolean
        ' This local dQtd hides the public field with the same name. Inside GravaLote it holds the
        ' quantity of the current row only.
        Dim dQtd As Decimal = 0
        Dim sLote1 As New String(String.Empty)
        Dim sVenc1 As New String(String.Empty)
        Dim sFabr1 As New String(String.Empty)
        Dim sLtNao As New String(String.Empty)
        Try
            ' Resetting dtLote first means saving twice never doubles the rows.
            Call MontaLote()
            For i As Integer = 1 To 10
                dQtd = 0
                sLote1 = String.Empty
                sVenc1 = String.Empty
                sFabr1 = String.Empty
                ' A blank quantity stays 0, so the row is skipped by the test below. CDec throws
                ' on text that is not numeric, and that error is rethrown with the method name.
                If Me.Controls.Item("Qtd" & i & "TextBox").Text <> String.Empty Then
                    dQtd = CDec(Me.Controls.Item("Qtd" & i & "TextBox").Text)
                End If
                sLote1 = Me.Controls.Item("Lote" & i & "TextBox").Text
                sVenc1 = Me.Controls.Item("Venc" & i & "MaskedTextBox").Text
                sFabr1 = Me.Controls.Item("Fab" & i & "MaskedTextBox").Text

                ' A row is saved only with a positive quantity, a non-empty lot and an expiry date
                ' that objAUX.TestData accepts. The manufacture date is copied without being
                ' checked here.
                If dQtd > 0 AndAlso sLote1 <> String.Empty AndAlso objAUX.TestData(sVenc1) Then
                    ' sLtNao is a semicolon-separated list of lots already added. Example: rows
                    ' with lot A and quantities 5 and 3. The first adds a row and sets sLtNao to
                    ' "A;". For the second, ";A;" is found in ";A;", so it takes the merge branch.
                    If (";" & sLtNao).IndexOf(";" & sLote1 & ";") < 0 Then
                        dtLote.Rows.Add(dQtd, sVenc1, sFabr1, sLote1)
                        sLtNao = sLtNao & sLote1 & ";"
                    Else
                        For c As Integer = 0 To dtLote.Rows.Count - 1 Step 1
                            If sLote1 = dtLote.Rows(c).Item("LOTE") Then
                                ' The columns were added without a type, so QTD holds text. The
                                ' late-bound addition turns "5" plus 3 into 8, and that value is
                                ' stored back.
                                dtLote.Rows(c).Item("QTD") = dtLote.Rows(c).Item("QTD") + dQtd
                            End If
                        Next
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("GravaLote" & vbCrLf & ex.Message)
        End Try
        Return rTrue
    End Function

    ''' <summary>
    ''' Creates an empty dtLote named after the product, with four untyped columns. Errors are shown
    ''' in a message box instead of being rethrown.
    ''' </summary>
    Private Sub MontaLote()
        Try
            dtLote = New DataTable
            ' The table name is sCodProd alone. VerificaLote, by contrast, searches dsLote using
            ' the product code plus _iPosicao.
            dtLote.TableName = sCodProd
            dtLote.Columns.Add("QTD")
            dtLote.Columns.Add("VENCIMENTO")
            dtLote.Columns.Add("FABRICACAO")
            dtLote.Columns.Add("LOTE")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro MontaLote", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the form after checks that depend on the path. bF9 True only asks for confirmation.
    ''' False requires the rows to pass VerificaDados and VerificaPsi.
    ''' </summary>
    Private Sub Saida(bF9 As Boolean)
        Dim bOpcao As Boolean = True
        Dim sCampo As String = String.Empty
        Try
            If bF9 Then
                ' Here Yes is the default button, unlike the reset question in F9Button_Click,
                ' whose default is No.
                If MessageBox.Show("Abandonar Vencimentos Informados ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                    Me.Qtd1TextBox.Select()
                    bOpcao = False
                End If
            Else
                ' sCampo comes back naming the first bad field (for example "Lote Linha 3"), or
                ' empty when there is nothing specific to report.
                If VerificaDados(sCampo) Then
                    If VerificaPsi() = False Then
                        MessageBox.Show("Informação de Lote e Vencimento Obrigatório, " & vbCrLf & "Para Entrada de Produto Controlado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        Me.Qtd1TextBox.Select()
                        bOpcao = False
                    End If
                ElseIf sCampo <> String.Empty Then
                    MessageBox.Show("Dados Inválido no Campo " & sCampo & " !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    bOpcao = False
                End If
            End If
            ' When VerificaDados fails with an empty sCampo, bOpcao is still True, so the form
            ' closes without a message.
            If bOpcao Then
                Me.Close()
                ' This is assigned after Close because Close does not end this method, so the flag
                ' is still recorded.
                _bF9 = bF9
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Saida", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Disables every enabled row whose four fields are all blank. That includes the row whose
    ''' expiry box has just taken focus.
    ''' </summary>
    Private Sub VerificaEnable()
        Try
            For i As Integer = 1 To 10
                ' A date box counts as blank once its slash literals are removed, so a mask
                ' showing only slashes is treated as empty.
                If Me.Controls.Item("Qtd" & i & "TextBox").Enabled = True AndAlso
                    Me.Controls.Item("Qtd" & i & "TextBox").Text.Trim = String.Empty AndAlso
                    Me.Controls.Item("Lote" & i & "TextBox").Text.Trim = String.Empty AndAlso
                    Me.Controls.Item("Venc" & i & "MaskedTextBox").Text.Replace("/", "").Trim = String.Empty AndAlso
                    Me.Controls.Item("Fab" & i & "MaskedTextBox").Text.Replace("/", "").Trim = String.Empty Then
                    Me.Controls.Item("Qtd" & i & "TextBox").Enabled = False
                    Me.Controls.Item("Lote" & i & "TextBox").Enabled = False
                    Me.Controls.Item("Venc" & i & "MaskedTextBox").Enabled = False
                    Me.Controls.Item("Fab" & i & "MaskedTextBox").Enabled = False
                End If
            Next
        Catch ex As Exception
            Throw New Exception("VerificaEnable" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False only when the typed total is 0, the product is controlled and the expected
    ''' total is above 0. Example: expected 10, typed 0, bPsicotropico True gives False. Any
    ''' exception also gives False.
    ''' </summary>
    Private Function VerificaPsi() As Boolean
        Dim bTrue As Boolean
        Try
            bTrue = False
            ' The first and last conditions both read DigitadoLabel. Once the typed total is 0,
            ' the last one reduces to the expected total being above 0.
            If Val(DigitadoLabel.Text) = 0 AndAlso bPsicotropico = True AndAlso Val(Me.DigitadoLabel.Text) < Val(Me.InformadoLabel.Text) Then
                bTrue = False
            Else
                bTrue = True
            End If
        Catch ex As Exception
            bTrue = False
        End Try
        Return bTrue
    End Function

    ''' <summary>
    ''' Scans rows 1 to 10. A row is complete when it has a quantity, a lot and an expiry date, and
    ''' the manufacture date is not required. Each complete row sets True, but the first enabled
    ''' incomplete row ends the scan with False, even after earlier complete rows.
    ''' </summary>
    Private Function VerificaDados(ByRef sCampo As String) As Boolean
        Dim bTrue As Boolean
        Try
            bTrue = False
            sCampo = String.Empty
            For i As Integer = 1 To 10
                If Me.Controls.Item("Qtd" & i & "TextBox").Text.Trim <> String.Empty AndAlso
                    Me.Controls.Item("Lote" & i & "TextBox").Text.Trim <> String.Empty AndAlso
                    Me.Controls.Item("Venc" & i & "MaskedTextBox").Text.Replace("/", "").Trim <> String.Empty Then
                    ' A later complete row does not undo an earlier failure, because the loop has
                    ' already exited at that point.
                    bTrue = True
                Else
                    ' Incomplete rows that are disabled are skipped. The first enabled incomplete
                    ' row stops the loop with False. sCampo gets a value only when that row has a
                    ' lot number or a quantity.
                    If Me.Controls.Item("Qtd" & i & "TextBox").Enabled Then
                        If Me.Controls.Item("Lote" & i & "TextBox").Text.Trim <> String.Empty Then
                            ' The quantity is checked before the expiry date, so when both are
                            ' missing, only "Quantidade Linha n" is reported.
                            If Me.Controls.Item("Qtd" & i & "TextBox").Text.Trim = String.Empty Then sCampo = "Quantidade Linha " & i
                            If sCampo = String.Empty AndAlso Me.Controls.Item("Venc" & i & "MaskedTextBox").Text.Replace("/", "").Trim = String.Empty Then sCampo = "Vencimento Linha " & i
                        ElseIf Me.Controls.Item("Qtd" & i & "TextBox").Text.Trim <> String.Empty Then
                            sCampo = "Lote Linha " & i
                        End If
                        bTrue = False
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("Erro VerificaDados" & vbCrLf & vbCrLf & ex.Message)
        End Try
        Return bTrue
    End Function

    ''' <summary>
    ''' Checks each row's expiry date and then its manufacture date, from row 1 to row 10, and stops
    ''' at the first non-blank date that objAUX.TestData rejects. Blank dates pass.
    ''' </summary>
    Private Function VerificaData() As Boolean
        Dim bTrue As Boolean
        Try
            bTrue = True
            ' bTrue starts as True, so an all-blank form returns True.
            If Me.Venc1MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                bTrue = objAUX.TestData(Me.Venc1MaskedTextBox.Text)
            End If

            ' Exit Function returns the implicit function value, which is False by default, not
            ' bTrue. This gives the right answer only because every exit happens when bTrue is
            ' already False.
            If bTrue = False Then Exit Function

            If Me.Fab1MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                bTrue = objAUX.TestData(Me.Fab1MaskedTextBox.Text)
            End If

            If bTrue = False Then Exit Function

            If Me.Venc2MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                bTrue = objAUX.TestData(Me.Venc2MaskedTextBox.Text)
            End If

            If bTrue = False Then Exit Function

            If Me.Fab2MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                bTrue = objAUX.TestData(Me.Fab2MaskedTextBox.Text)
            End If

            If bTrue = False Then Exit Function

            If Me.Venc3MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                bTrue = objAUX.TestData(Me.Venc3MaskedTextBox.Text)
            End If

            If bTrue = False Then Exit Function

            If Me.Fab3MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                bTrue = objAUX.TestData(Me.Fab3MaskedTextBox.Text)
            End If

            If bTrue = False Then Exit Function

            If Me.Venc4MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                bTrue = objAUX.TestData(Me.Venc4MaskedTextBox.Text)
            End If

            If bTrue = False Then Exit Function

            If Me.Fab4MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                bTrue = objAUX.TestData(Me.Fab4MaskedTextBox.Text)
            End If

            If bTrue = False Then Exit Function

            If Me.Venc5MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                bTrue = objAUX.TestData(Me.Venc5MaskedTextBox.Text)
            End If

            If bTrue = False Then Exit Function

            If Me.Fab5MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                bTrue = objAUX.TestData(Me.Fab5MaskedTextBox.Text)
            End If

            If bTrue = False Then Exit Function

            If Me.Venc6MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                bTrue = objAUX.TestData(Me.Venc6MaskedTextBox.Text)
            End If

            If bTrue = False Then Exit Function

            If Me.Fab6MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                bTrue = objAUX.TestData(Me.Fab6MaskedTextBox.Text)
            End If

            If bTrue = False Then Exit Function

            If Me.Venc7MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                bTrue = objAUX.TestData(Me.Venc7MaskedTextBox.Text)
            End If

            If bTrue = False Then Exit Function

            If Me.Fab7MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                bTrue = objAUX.TestData(Me.Fab7MaskedTextBox.Text)
            End If

            If bTrue = False Then Exit Function

            If Me.Venc8MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                bTrue = objAUX.TestData(Me.Venc8MaskedTextBox.Text)
            End If

            If bTrue = False Then Exit Function

            If Me.Fab8MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                bTrue = objAUX.TestData(Me.Fab8MaskedTextBox.Text)
            End If

            If bTrue = False Then Exit Function


            If Me.Venc9MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                bTrue = objAUX.TestData(Me.Venc9MaskedTextBox.Text)
            End If

            If bTrue = False Then Exit Function

            If Me.Fab9MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                bTrue = objAUX.TestData(Me.Fab9MaskedTextBox.Text)
            End If

            If bTrue = False Then Exit Function

            If Me.Venc10MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                bTrue = objAUX.TestData(Me.Venc10MaskedTextBox.Text)
            End If

            If bTrue = False Then Exit Function

            If Me.Fab10MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                bTrue = objAUX.TestData(Me.Fab10MaskedTextBox.Text)
            End If

        Catch ex As Exception
            Throw New Exception("VerificaData - " & ex.Message)
        End Try
        Return bTrue
    End Function

    ''' <summary>
    ''' Returns True when the expiry date of row iText is blank. Otherwise it returns True only when
    ''' the expiry date is strictly later than the manufacture date.
    ''' </summary>
    Private Function VerificaFab(ByVal iText As Integer) As Boolean
        Dim bTrue As Boolean
        Dim sVenc As String
        Dim sFab As String
        Try
            bTrue = False
            sVenc = "Venc" & iText & "MaskedTextBox"
            sFab = "Fab" & iText & "MaskedTextBox"
            sVenc = Me.Controls.Item(sVenc).Text
            sFab = Me.Controls.Item(sFab).Text
            ' Only the expiry box is tested for blank. The manufacture text is converted as it
            ' stands, and a conversion error is rethrown with the method name.
            If sVenc.Replace("/", "").Trim <> String.Empty Then
                ' The comparison is strict, so a manufacture date on the same day as the expiry
                ' date fails, which matches the message shown in Datas_Validated.
                bTrue = CDate(oData.CToD(sVenc)) > CDate(oData.CToD(sFab))
            Else
                bTrue = True
            End If
        Catch ex As Exception
            Throw New Exception("VerificaFab-" & vbCrLf & ex.Message)
        End Try
        Return bTrue
    End Function

    ''' <summary>
    ''' Fills the rows from earlier data. First it looks for a dsLote table matching the product
    ''' label. If that leaves lot 1 blank, it copies dtLote instead. Each filled row is enabled, and
    ''' focus ends on the last filled quantity box.
    ''' </summary>
    Private Sub VerificaLote()
        Dim oControle As New Control
        Dim sLabel As New String(String.Empty)
        Try
            ' Verifica os que já foram digitados
            sLabel = sCodProd

            ' Example: sCodProd "123" with _iPosicao 2 looks for a table named "1232". With -1, it
            ' looks for "123".
            If _iPosicao >= 0 Then
                sLabel = sLabel & _iPosicao
            End If

            For J = 0 To dsLote.Tables.Count - 1 Step 1
                If dsLote.Tables(J).TableName = sLabel Then
                    For i = 0 To dsLote.Tables(J).Rows.Count - 1 Step 1
                        With dsLote.Tables(J)
                            ' Only the first ten rows fit on screen, and any further rows of the
                            ' table are ignored.
                            If i >= 10 Then Exit For
                            ' Convert.ToInt32 shows the stored quantity as a whole number, which
                            ' matches the digits-only input rule for quantity boxes.
                            Me.Controls.Item("Qtd" & i + 1 & "TextBox").Text = Convert.ToInt32(.Rows(i).Item("QTD"))
                            Me.Controls.Item("Venc" & i + 1 & "MaskedTextBox").Text = .Rows(i).Item("VENCIMENTO")
                            Me.Controls.Item("Fab" & i + 1 & "MaskedTextBox").Text = .Rows(i).Item("FABRICACAO")
                            Me.Controls.Item("Lote" & i + 1 & "TextBox").Text = .Rows(i).Item("LOTE")
                            Me.Controls.Item("Qtd" & i + 1 & "TextBox").Enabled = True
                            Me.Controls.Item("Lote" & i + 1 & "TextBox").Enabled = True
                            Me.Controls.Item("Venc" & i + 1 & "MaskedTextBox").Enabled = True
                            Me.Controls.Item("Fab" & i + 1 & "MaskedTextBox").Enabled = True
                            Me.Controls.Item("Qtd" & i + 1 & "TextBox").Select()
                            ' Records the lot and its row number, so lots loaded here are in
                            ' _dtAuxLote before anything is typed.
                            Me._dtAuxLote.Rows.Add(.Rows(i).Item("LOTE"), i + 1)
                        End With
                    Next
                End If
            Next

            ' Verifica vindo do pedido
            If Me.dtLote.Rows.Count > 0 AndAlso Me.Lote1TextBox.Text.Trim = String.Empty Then
                ' Rows taken from dtLote are not added to _dtAuxLote here. VerificaLoteDigitado
                ' picks them up later from the enabled lot boxes.
                For i As Integer = 0 To Me.dtLote.Rows.Count - 1 Step 1
                    With Me.dtLote
                        Me.Controls.Item("Qtd" & i + 1 & "TextBox").Text = Convert.ToInt32(.Rows(i).Item("QTD"))
                        Me.Controls.Item("Venc" & i + 1 & "MaskedTextBox").Text = .Rows(i).Item("VENCIMENTO")
                        Me.Controls.Item("Fab" & i + 1 & "MaskedTextBox").Text = .Rows(i).Item("FABRICACAO")
                        Me.Controls.Item("Lote" & i + 1 & "TextBox").Text = .Rows(i).Item("LOTE")
                        Me.Controls.Item("Qtd" & i + 1 & "TextBox").Enabled = True
                        Me.Controls.Item("Lote" & i + 1 & "TextBox").Enabled = True
                        Me.Controls.Item("Venc" & i + 1 & "MaskedTextBox").Enabled = True
                        Me.Controls.Item("Fab" & i + 1 & "MaskedTextBox").Enabled = True
                        Me.Controls.Item("Qtd" & i + 1 & "TextBox").Select()
                    End With
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro VerificaLote", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds _dtAuxLote from the screen. Each enabled lot box with text adds its trimmed lot and
    ''' its row number. Disabled rows and blank lots are left out.
    ''' </summary>
    Private Sub VerificaLoteDigitado()
        Try
            _dtAuxLote = New DataTable
            Me.DesenharTable()
            For i As Integer = 1 To 10
                If Me.Controls.Item("Lote" & i & "TextBox").Enabled Then
                    If Me.Controls.Item("Lote" & i & "TextBox").Text.Trim <> String.Empty Then
                        ' IDE_CAMPO holds the row number 1 to 10, which is the number inside the
                        ' control names.
                        Me._dtAuxLote.Rows.Add(Me.Controls.Item("Lote" & i & "TextBox").Text.Trim, CInt(i))
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("VerificaLoteDigitado" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Lets only digits and control keys such as Backspace into the quantity and expiry boxes. So
    ''' quantities are whole numbers and cannot be negative. Lot and manufacture boxes are not
    ''' filtered here.
    ''' </summary>
    Private Sub Campos_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Qtd1TextBox.KeyPress,
        Qtd2TextBox.KeyPress, Qtd3TextBox.KeyPress, Qtd4TextBox.KeyPress, Qtd5TextBox.KeyPress,
        Qtd6TextBox.KeyPress, Qtd7TextBox.KeyPress, Qtd8TextBox.KeyPress, Qtd9TextBox.KeyPress,
        Qtd10TextBox.KeyPress, Venc1MaskedTextBox.KeyPress, Venc2MaskedTextBox.KeyPress,
        Venc3MaskedTextBox.KeyPress, Venc4MaskedTextBox.KeyPress, Venc5MaskedTextBox.KeyPress,
        Venc6MaskedTextBox.KeyPress, Venc7MaskedTextBox.KeyPress, Venc8MaskedTextBox.KeyPress,
        Venc9MaskedTextBox.KeyPress, Venc10MaskedTextBox.KeyPress
        Try
            ' Setting Handled drops the character before it reaches the box.
            If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Campo_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Maps function keys to the two buttons. Each button handler has its own Enabled guard against
    ''' running twice.
    ''' </summary>
    Private Sub FormPrVcto_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' Key codes 120 and 123 are Keys.F9 and Keys.F12.
            Select Case e.KeyValue
                Case 120
                    F9Button_Click(sender, New System.EventArgs)
                Case 123
                    F12Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormPrVcto_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Enter in the manufacture box of row n moves focus to that row's expiry box and selects its
    ''' contents, so a new date can be typed over the old one.
    ''' </summary>
    Private Sub Fab_Keydown(sender As Object, e As KeyEventArgs) Handles Fab1MaskedTextBox.KeyDown,
        Fab2MaskedTextBox.KeyDown, Fab3MaskedTextBox.KeyDown, Fab4MaskedTextBox.KeyDown,
        Fab5MaskedTextBox.KeyDown, Fab6MaskedTextBox.KeyDown, Fab7MaskedTextBox.KeyDown, Fab8MaskedTextBox.KeyDown,
        Fab9MaskedTextBox.KeyDown, Fab10MaskedTextBox.KeyDown
        Dim iQtd As Integer
        Dim iPosicao As Integer
        Try
            If e.KeyValue = Keys.Enter Then
                iPosicao = 3
                ' The row number sits between the three letters of "Fab" and "MaskedTextBox".
                ' Example: for "Fab10MaskedTextBox", IndexOf gives 5 and Substring(3, 2) gives
                ' "10", which late binding turns into 10.
                iQtd = sender.name.indexof("MaskedTextBox")
                iQtd = sender.name.substring(iPosicao, iQtd - iPosicao)
                ' The Select Case below selects the same box again, this time after selecting all
                ' of its text.
                Me.Controls.Item("Venc" & iQtd & "MaskedTextBox").Select()
                Select Case iQtd
                    Case 1
                        Me.Venc1MaskedTextBox.SelectAll()
                        Me.Venc1MaskedTextBox.Select()
                    Case 2
                        Me.Venc2MaskedTextBox.SelectAll()
                        Me.Venc2MaskedTextBox.Select()
                    Case 3
                        Me.Venc3MaskedTextBox.SelectAll()
                        Me.Venc3MaskedTextBox.Select()
                    Case 4
                        Me.Venc4MaskedTextBox.SelectAll()
                        Me.Venc4MaskedTextBox.Select()
                    Case 5
                        Me.Venc5MaskedTextBox.SelectAll()
                        Me.Venc5MaskedTextBox.Select()
                    Case 6
                        Me.Venc6MaskedTextBox.SelectAll()
                        Me.Venc6MaskedTextBox.Select()
                    Case 7
                        Me.Venc7MaskedTextBox.SelectAll()
                        Me.Venc7MaskedTextBox.Select()
                    Case 8
                        Me.Venc8MaskedTextBox.SelectAll()
                        Me.Venc8MaskedTextBox.Select()
                    Case 9
                        Me.Venc9MaskedTextBox.SelectAll()
                        Me.Venc9MaskedTextBox.Select()
                    Case 10
                        Me.Venc10MaskedTextBox.SelectAll()
                        Me.Venc10MaskedTextBox.Select()
                End Select
                ' Suppressing the key stops Enter from also being handled as a key press by the
                ' masked box.
                e.SuppressKeyPress = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro QTD_Keydown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Enter in the lot box of row n moves to that row's manufacture box, not the expiry box. The
    ''' entry order is quantity, lot, manufacture, expiry.
    ''' </summary>
    Private Sub Lote_Keydown(sender As Object, e As KeyEventArgs) Handles Lote1TextBox.KeyDown,
        Lote2TextBox.KeyDown, Lote3TextBox.KeyDown, Lote4TextBox.KeyDown, Lote5TextBox.KeyDown,
        Lote6TextBox.KeyDown, Lote7TextBox.KeyDown, Lote8TextBox.KeyDown, Lote9TextBox.KeyDown,
        Lote10TextBox.KeyDown
        Dim iQtd As Integer
        Dim iPosicao As Integer
        Try
            If e.KeyValue = Keys.Enter Then
                ' "Lote" has four letters. Example: for "Lote3TextBox", IndexOf("TextBox") gives 5
                ' and Substring(4, 1) gives "3".
                iPosicao = 4
                iQtd = sender.name.indexof("TextBox")
                iQtd = sender.name.substring(iPosicao, iQtd - iPosicao)
                Me.Controls.Item("Fab" & iQtd & "MaskedTextBox").Select()
                Select Case iQtd
                    Case 1
                        Me.Fab1MaskedTextBox.SelectAll()
                        Me.Fab1MaskedTextBox.Select()
                    Case 2
                        Me.Fab2MaskedTextBox.SelectAll()
                        Me.Fab2MaskedTextBox.Select()
                    Case 3
                        Me.Fab3MaskedTextBox.SelectAll()
                        Me.Fab3MaskedTextBox.Select()
                    Case 4
                        Me.Fab4MaskedTextBox.SelectAll()
                        Me.Fab4MaskedTextBox.Select()
                    Case 5
                        Me.Fab5MaskedTextBox.SelectAll()
                        Me.Fab5MaskedTextBox.Select()
                    Case 6
                        Me.Fab6MaskedTextBox.SelectAll()
                        Me.Fab6MaskedTextBox.Select()
                    Case 7
                        Me.Fab7MaskedTextBox.SelectAll()
                        Me.Fab7MaskedTextBox.Select()
                    Case 8
                        Me.Fab8MaskedTextBox.SelectAll()
                        Me.Fab8MaskedTextBox.Select()
                    Case 9
                        Me.Fab9MaskedTextBox.SelectAll()
                        Me.Fab9MaskedTextBox.Select()
                    Case 10
                        Me.Fab10MaskedTextBox.SelectAll()
                        Me.Fab10MaskedTextBox.Select()
                End Select
                e.SuppressKeyPress = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Lote_Keydown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Enter in the quantity box of row n moves focus to that row's lot box.
    ''' </summary>
    Private Sub QTD_Keydown(sender As Object, e As KeyEventArgs) Handles Qtd1TextBox.KeyDown,
        Qtd2TextBox.KeyDown, Qtd3TextBox.KeyDown, Qtd4TextBox.KeyDown, Qtd5TextBox.KeyDown,
        Qtd6TextBox.KeyDown, Qtd7TextBox.KeyDown, Qtd8TextBox.KeyDown, Qtd9TextBox.KeyDown,
        Qtd10TextBox.KeyDown
        Dim iQtd As Integer
        Dim iPosicao As Integer
        Try
            If e.KeyValue = Keys.Enter Then
                ' "Qtd" has three letters. Example: for "Qtd7TextBox", IndexOf gives 4 and
                ' Substring(3, 1) gives "7".
                iPosicao = 3
                iQtd = sender.name.indexof("TextBox")
                iQtd = sender.name.substring(iPosicao, iQtd - iPosicao)
                Me.Controls.Item("Lote" & iQtd & "TextBox").Select()
                e.SuppressKeyPress = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro QTD_Keydown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Enter in the expiry box of row n, the last field of a row, may open row n+1 and then moves
    ''' focus to the next quantity box or to F12.
    ''' </summary>
    Private Sub Venc_Keydown(sender As Object, e As KeyEventArgs) Handles Venc1MaskedTextBox.KeyDown,
        Venc2MaskedTextBox.KeyDown, Venc3MaskedTextBox.KeyDown, Venc4MaskedTextBox.KeyDown,
        Venc5MaskedTextBox.KeyDown, Venc6MaskedTextBox.KeyDown, Venc7MaskedTextBox.KeyDown, Venc8MaskedTextBox.KeyDown,
        Venc9MaskedTextBox.KeyDown, Venc10MaskedTextBox.KeyDown
        Dim iQtd As Integer
        Dim iPosicao As Integer
        Dim bEnable As Boolean
        Dim aDados() As DataRow
        Try
            If e.KeyValue = Keys.Enter Then
                iPosicao = 4
                iQtd = sender.name.indexof("MaskedTextBox")
                iQtd = sender.name.substring(iPosicao, iQtd - iPosicao)
                ' The lot table is rebuilt from the screen first, so the lookup below sees lots as
                ' they are now.
                VerificaLoteDigitado()
                ' Single quotes in the lot are doubled so that they stay literal inside the
                ' DataTable filter string.
                aDados = _dtAuxLote.Select("nro_lote ='" & Me.Controls.Item("Lote" & iQtd & "TextBox").Text.Replace("'", "''") & "'")
                If aDados.Length = 1 Then
                    If iQtd <> aDados(0).Item("IDE_CAMPO") Then
                    End If
                ElseIf aDados.Length <= 1 Then
                    Me._dtAuxLote.Rows.Add(sender.Text, iQtd)
                End If

                ' True while the typed total is below the expected total. Example: expected 10 and
                ' row 1 at 6 gives True. When row 2 brings the total to 10, it gives False.
                bEnable = Val(DigitadoLabel.Text) < Val(InformadoLabel.Text)

                If iQtd < 10 Then
                    ' The next row's state changes only when it is still disabled and every field
                    ' of the current row is filled. A row that is already enabled is never
                    ' disabled here.
                    If Me.Controls.Item("Qtd" & iQtd + 1 & "TextBox").Enabled = False AndAlso
                    Me.Controls.Item("Qtd" & iQtd & "TextBox").Text.Trim <> String.Empty AndAlso
                    Me.Controls.Item("Lote" & iQtd & "TextBox").Text.Trim <> String.Empty AndAlso
                    Me.Controls.Item("Venc" & iQtd & "MaskedTextBox").Text.Replace("/", "").Trim <> String.Empty AndAlso
                    Me.Controls.Item("Fab" & iQtd & "MaskedTextBox").Text.Replace("/", "").Trim <> String.Empty AndAlso
                        iQtd < 10 Then
                        Me.Controls.Item("Qtd" & iQtd + 1 & "TextBox").Enabled = bEnable
                        Me.Controls.Item("Lote" & iQtd + 1 & "TextBox").Enabled = bEnable
                        Me.Controls.Item("Venc" & iQtd + 1 & "MaskedTextBox").Enabled = bEnable
                        Me.Controls.Item("Fab" & iQtd + 1 & "MaskedTextBox").Enabled = bEnable
                    End If
                End If

                ' Once the total is reached, focus goes to the next row only if it is already
                ' enabled, and otherwise to F12. Row 10 always sends focus to F12.
                If Not bEnable Then
                    If iQtd < 10 AndAlso Me.Controls.Item("Qtd" & iQtd + 1 & "TextBox").Enabled Then
                        Me.Controls.Item("Qtd" & iQtd + 1 & "TextBox").Select()
                    Else
                        Me.F12Button.Select()
                    End If
                Else
                    If iQtd < 10 Then
                        Me.Controls.Item("Qtd" & iQtd + 1 & "TextBox").Select()
                    Else
                        Me.F12Button.Select()
                    End If
                End If
                e.SuppressKeyPress = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro QTD_Keydown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Sums the ten quantity boxes with Val, so a blank box counts as 0 and only the leading digits
    ''' of any text are read. The sum goes into DigitadoLabel, which all the total checks read.
    ''' </summary>
    Private Sub Qtd_Validated(sender As Object, e As EventArgs) Handles Qtd1TextBox.Validated,
        Qtd2TextBox.Validated, Qtd3TextBox.Validated, Qtd4TextBox.Validated, Qtd5TextBox.Validated,
        Qtd6TextBox.Validated, Qtd7TextBox.Validated, Qtd8TextBox.Validated, Qtd9TextBox.Validated,
        Qtd10TextBox.Validated
        Try
            DigitadoLabel.Text = Val(Me.Qtd1TextBox.Text) + Val(Me.Qtd2TextBox.Text) + Val(Me.Qtd3TextBox.Text) +
                Val(Me.Qtd4TextBox.Text) + Val(Me.Qtd5TextBox.Text) + Val(Me.Qtd6TextBox.Text) + Val(Me.Qtd7TextBox.Text) +
                Val(Me.Qtd8TextBox.Text) + Val(Me.Qtd9TextBox.Text) + Val(Me.Qtd10TextBox.Text)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Qtd_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Checks a date when the box loses focus. It handles an invalid date, an expiry date before
    ''' the company billing date, and a manufacture date that is not before the expiry date. Nothing
    ''' is checked while F9Button has focus, so moving to the abandon button raises no date prompts.
    ''' </summary>
    Private Sub Datas_Validated(sender As Object, e As EventArgs) Handles Venc1MaskedTextBox.Validated,
        Venc2MaskedTextBox.Validated, Venc3MaskedTextBox.Validated, Venc4MaskedTextBox.Validated,
        Venc5MaskedTextBox.Validated, Venc6MaskedTextBox.Validated, Venc7MaskedTextBox.Validated, Venc8MaskedTextBox.Validated,
        Venc9MaskedTextBox.Validated, Venc10MaskedTextBox.Validated, Fab1MaskedTextBox.Validated, Fab2MaskedTextBox.Validated,
        Fab3MaskedTextBox.Validated, Fab4MaskedTextBox.Validated, Fab5MaskedTextBox.Validated, Fab6MaskedTextBox.Validated,
        Fab7MaskedTextBox.Validated, Fab8MaskedTextBox.Validated, Fab9MaskedTextBox.Validated, Fab10MaskedTextBox.Validated
        Dim sCampo As String
        Dim iContador As Integer = 0
        Try
            sCampo = sender.name

            If F9Button.Focused = False Then
                If Not objAUX.TestData(sender.text) Then
                    ' An invalid date that is only mask slashes is treated as blank and passes
                    ' silently.
                    If sender.text.replace("/", "").trim <> String.Empty Then
                        MessageBox.Show("Data Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' BeginInvoke puts off Select until the current focus change has finished,
                        ' so the focus really goes back to the faulty box.
                        BeginInvoke(New MethodInvoker(AddressOf sender.Select))
                    End If
                Else
                    ' The first letter of the control name tells the two kinds apart. "V" is an
                    ' expiry box and is compared with DTA_FATURAMENTO of drEmpresa. Answering Yes
                    ' keeps the earlier date.
                    If sCampo.Substring(0, 1) = "V" AndAlso CType(oData.CToD(sender.text), Date) < Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO") Then
                        If MessageBox.Show("Data Inferior a Data Atual, Continua Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.No Then
                            BeginInvoke(New MethodInvoker(AddressOf sender.Select))
                            Exit Sub
                        End If
                    End If

                    If sCampo.Substring(0, 1) = "F" Then
                        ' "Fab" has three letters, so Substring(3, ...) takes the row number.
                        ' Example: "Fab4MaskedTextBox" gives 4, which VerificaFab uses to find the
                        ' matching expiry box.
                        iContador = CInt(sCampo.Substring(3, sCampo.IndexOf("MaskedTextBox") - 3))
                        If Not VerificaFab(iContador) Then
                            MessageBox.Show(Me, "Data de Fabricação Maior ou Igual a Data de Vencimento.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            BeginInvoke(New MethodInvoker(AddressOf sender.Select))
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Data_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Entering any expiry box runs VerificaEnable, which disables every enabled row that is still
    ''' fully blank.
    ''' </summary>
    Private Sub Vencimento_GotFocus(sender As Object, e As EventArgs) Handles Venc1MaskedTextBox.GotFocus,
        Venc2MaskedTextBox.GotFocus, Venc3MaskedTextBox.GotFocus, Venc4MaskedTextBox.GotFocus,
        Venc5MaskedTextBox.GotFocus, Venc6MaskedTextBox.GotFocus, Venc7MaskedTextBox.GotFocus,
        Venc8MaskedTextBox.GotFocus, Venc9MaskedTextBox.GotFocus, Venc10MaskedTextBox.GotFocus
        Try
            VerificaEnable()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Vencimento_GotFocus", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
