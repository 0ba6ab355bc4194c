' Collects up to ten lot rows for one product, each a quantity, lot number, manufacture date and
' expiry date held in controls named by row number (Qtd1TextBox, Lote1TextBox, Fab1MaskedTextBox,
' Venc1MaskedTextBox up to row 10) and reached through Me.Controls by building those names. On
' load the expected quantity from dQtd is shown, rows whose quantity box already holds text are
' enabled, and earlier entries are reloaded from the dsLote table keyed by sCodProd plus
' _iPosicao, or else from dtLote. Enter walks quantity, lot, manufacture and expiry in turn,
' opening the next row while the typed total is below the expected one. F12 requires the typed
' total to equal the expected one and every filled date to pass objAUX.TestData, then rebuilds
' dtLote with duplicate lots merged and closes. F9 abandons, optionally emptying dtLote, and _bF9
' records which path closed the form.
Imports Auxiliares.Publicas

Public Class FormPrVcto2
    ''' <summary>
    ''' Expected total quantity. It is copied to InformadoLabel only when above zero, and every
    ''' total check compares DigitadoLabel against that label, not against this field.
    ''' </summary>
    Public dQtd As Integer = 0
    ''' <summary>
    ''' Used as the TableName of the rebuilt dtLote and as the base of the key that VerificaLote
    ''' looks for among the dsLote tables.
    ''' </summary>
    Public sCodProd As String = String.Empty
    ''' <summary>
    ''' Result table with columns QTD, VENCIMENTO, FABRICACAO, LOTE in that order. If it already has
    ''' rows at load and row 1's lot box is still empty, its rows are copied into the screen;
    ''' MontaLote replaces it with a new empty table.
    ''' </summary>
    Public dtLote As New DataTable
    ''' <summary>
    ''' At load, every table whose TableName equals sCodProd, plus _iPosicao when that is zero or
    ''' more, fills the rows on screen.
    ''' </summary>
    Public dsLote As New DataSet

    ''' <summary>
    ''' When True, VerificaPsi refuses a close where the typed total is zero and below the expected
    ''' quantity.
    ''' </summary>
    Public bPsicotropico As Boolean

    ''' <summary>
    ''' Set by Saida once the form is told to close: True for the F9 (abandon) path, False for the
    ''' F12 (save) path.
    ''' </summary>
    Public _bF9 As Boolean
    ''' <summary>
    ''' Suffix appended to sCodProd for the dsLote lookup; -1 means no suffix. Example: sCodProd
    ''' "123" and _iPosicao 2 give the key "1232".
    ''' </summary>
    Public _iPosicao As Integer = -1

    ''' <summary>
    ''' Pairs of lot number (NRO_LOTE) and row number (IDE_CAMPO); both columns are created without
    ''' a type, so they hold text.
    ''' </summary>
    Dim _dtAuxLote As New DataTable

    Dim oComando As New Conexao.GenericCommand
    Dim oAdo As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' Its CToD converts masked date text into comparable values for the checks in VerificaFab and
    ''' Datas_Validated.
    ''' </summary>
    Dim oData As New Auxiliares.Data

    ''' <summary>
    ''' Abandon path. The button is disabled while its dialogs are open so a second click or F9
    ''' press is ignored; when the typed and expected totals differ the user may empty dtLote,
    ''' otherwise dtLote keeps whatever it held before.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            ' FormPrVcto_KeyDown calls this handler directly, so the Enabled test is the only
            ' thing stopping re-entry from the keyboard.
            If F9Button.Enabled Then
                F9Button.Enabled = False
                If Val(DigitadoLabel.Text) <> Val(InformadoLabel.Text) Then
                    If MessageBox.Show("Quantidade Digitada Inválida. Zerar Informação de Lote ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        MontaLote()
                    End If
                End If
                ' Saida still asks for confirmation, and on No the form stays open with the button
                ' re-enabled below.
                Saida(True)
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F9button", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F9Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Save path: recompute the total, check every filled date, require the typed total to equal
    ''' the expected one, then rebuild dtLote and try to close.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled Then
                F12Button.Enabled = False
                ' Recomputes DigitadoLabel first, because when F12 is pressed from the keyboard
                ' the quantity box being edited has not lost focus and its Validated event has not
                ' yet run.
                Qtd_Validated(sender, New EventArgs)

                ' Blank date boxes pass; only a filled date that objAUX.TestData rejects stops the
                ' save here.
                If Not VerificaData() Then
                    MessageBox.Show(" Data Informada Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    F12Button.Enabled = True
                    Exit Sub
                End If

                ' Val reads the label text as a number; any difference, larger or smaller, keeps
                ' the form open and returns focus to the first quantity.
                If Val(DigitadoLabel.Text) > Val(InformadoLabel.Text) Then
                    MessageBox.Show("Quantidade Digitado Maior Que a Informada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Qtd1TextBox.Select()
                ElseIf Val(DigitadoLabel.Text) < Val(InformadoLabel.Text) Then
                    MessageBox.Show("Quantidade Digitado Menor Que a Informada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Qtd1TextBox.Select()
                Else
                    If Val(DigitadoLabel.Text) = Val(InformadoLabel.Text) Then
                        ' dtLote is rebuilt before Saida runs its checks, so it already holds the
                        ' new rows even if Saida then refuses to close.
                        GravaLote()
                        Saida(False)
                    End If
                End If
                F12Button.Enabled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F12Button", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F12Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Enables rows 2 to 8 in order and stops at the first whose quantity box is empty; rows 9 and
    ''' 10 are each tested on their own, with no early exit. Each enabled row moves focus to its lot
    ''' box, so focus ends on the last row enabled. Row 1 is left as it is.
    ''' </summary>
    Private Sub AtivaCampos()
        Try
            If Qtd2TextBox.Text <> String.Empty Then
                Qtd2TextBox.Enabled = True
                Venc2MaskedTextBox.Enabled = True
                Fab2MaskedTextBox.Enabled = True
                Lote2TextBox.Enabled = True
                Lote2TextBox.Select()
            Else
                Exit Sub
            End If

            If Qtd3TextBox.Text <> String.Empty Then
                Qtd3TextBox.Enabled = True
                Venc3MaskedTextBox.Enabled = True
                Fab3MaskedTextBox.Enabled = True
                Lote3TextBox.Enabled = True
                Lote3TextBox.Select()
            Else
                Exit Sub
            End If

            If Qtd4TextBox.Text <> String.Empty Then
                Qtd4TextBox.Enabled = True
                Venc4MaskedTextBox.Enabled = True
                Fab4MaskedTextBox.Enabled = True
                Lote4TextBox.Enabled = True
                Lote4TextBox.Select()
            Else
                Exit Sub
            End If

            If Qtd5TextBox.Text <> String.Empty Then
                Qtd5TextBox.Enabled = True
                Venc5MaskedTextBox.Enabled = True
                Fab5MaskedTextBox.Enabled = True
                Lote5TextBox.Enabled = True
                Lote5TextBox.Select()
            Else
                Exit Sub
            End If

            If Qtd6TextBox.Text <> String.Empty Then
                Qtd6TextBox.Enabled = True
                Venc6MaskedTextBox.Enabled = True
                Fab6MaskedTextBox.Enabled = True
                Lote6TextBox.Enabled = True
                Lote6TextBox.Select()
            Else
                Exit Sub
            End If

            If Qtd7TextBox.Text <> String.Empty Then
                Qtd7TextBox.Enabled = True
                Venc7MaskedTextBox.Enabled = True
                Fab7MaskedTextBox.Enabled = True
                Lote7TextBox.Enabled = True
                Lote7TextBox.Select()
            Else
                Exit Sub
            End If

            If Qtd8TextBox.Text <> String.Empty Then
                Qtd8TextBox.Enabled = True
                Venc8MaskedTextBox.Enabled = True
                Fab8MaskedTextBox.Enabled = True
                Lote8TextBox.Enabled = True
                Lote8TextBox.Select()
            Else
                Exit Sub
            End If

            If Qtd9TextBox.Text <> String.Empty Then
                Qtd9TextBox.Enabled = True
                Venc9MaskedTextBox.Enabled = True
                Fab9MaskedTextBox.Enabled = True
                Lote9TextBox.Enabled = True
                Lote9TextBox.Select()
            End If

            If Qtd10TextBox.Text <> String.Empty Then
                Qtd10TextBox.Enabled = True
                Venc10MaskedTextBox.Enabled = True
                Fab10MaskedTextBox.Enabled = True
                Lote10TextBox.Enabled = True
                Lote10TextBox.Select()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro AtivaCampos", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Starts a new, empty _dtAuxLote with the two columns that VerificaLote and
    ''' VerificaLoteDigitado add rows to.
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
    ''' The order matters: the auxiliary table must exist before VerificaLote adds rows to it, and
    ''' the typed total is computed only after the rows have been filled in.
    ''' </summary>
    Private Sub FormPrVcto_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            If dQtd > 0 Then
                InformadoLabel.Text = dQtd
            End If

            Call DesenharTable()
            Call AtivaCampos()
            ' Runs after AtivaCampos so that rows loaded from dsLote or dtLote are re-enabled, and
            ' focus ends on the quantity of the last loaded row.
            Call VerificaLote()

            ' Computes DigitadoLabel right away when row 1 came pre-filled, so that the F12 and F9
            ' comparisons see the loaded quantities.
            If Qtd1TextBox.Text <> String.Empty Then
                Call Qtd_Validated(sender, New EventArgs)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormPrVcto_Load", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Clears row 1's dates first and then copies that now-cleared text into the date boxes of
    ''' every row, while quantity and lot boxes are set to empty strings.
    ''' </summary>
    Private Sub LimpaTela()
        Try
            For i As Integer = 1 To 10
                If i = 1 Then
                    Venc1MaskedTextBox.Clear()
                    Fab1MaskedTextBox.Clear()
                End If
                ' Me.Controls returns Nothing for a name it does not hold, so the assignment then
                ' throws and the Catch rethrows it with the method name.
                Me.Controls("Qtd" & i & "TextBox").text = String.Empty
                Me.Controls("Lote" & i & "TextBox").text = String.Empty

                Me.Controls("Venc" & i & "MaskedTextBox").text = Venc1MaskedTextBox.Text
                Me.Controls("Fab" & i & "MaskedTextBox").text = Fab1MaskedTextBox.Text
            Next

        Catch ex As Exception
            Throw New Exception("LimpaTela" + vbCrLf + ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Resets dtLote through MontaLote, then scans rows 1 to 10. A row becomes a dtLote row only
    ''' when its quantity is above zero, its lot is not empty and objAUX.TestData accepts its expiry
    ''' text; any other row is skipped silently.
    ''' </summary>
    Private Function GravaLote() As Boolean
        Dim _dQuant As Decimal = 0
        Dim _sLote As String = String.Empty
        Dim _sVenc As String = String.Empty
        Dim _sFab As String = String.Empty
        Dim _sLoteD As String = String.Empty
        Try
            'monta o tabledettle
            Call MontaLote()

            For il As Integer = 1 To 10
                ' The working values are reset on each pass so that an empty quantity box reads as
                ' zero rather than keeping the previous row's value.
                _dQuant = 0
                _sLote = String.Empty
                _sVenc = String.Empty
                _sFab = String.Empty

                If Me.Controls("Qtd" & il & "TextBox").text <> String.Empty Then
                    ' CDec throws on text that is not numeric; Campos_KeyPress only lets digits
                    ' and control keys into these boxes.
                    _dQuant = CDec(Me.Controls("Qtd" & il & "TextBox").text)
                End If

                _sLote = Me.Controls("Lote" & il & "TextBox").text
                _sVenc = Me.Controls("Venc" & il & "MaskedTextBox").text
                _sFab = Me.Controls("Fab" & il & "MaskedTextBox").text

                If _dQuant > 0 AndAlso _sLote <> String.Empty Then
                    If objAUX.TestData(_sVenc) Then
                        ' _sLoteD lists the lots already added, each followed by ";". Putting ";"
                        ' in front of both strings makes only whole lots match. Example: with lots
                        ' A, B, A and quantities 5, 3, 2, _sLoteD becomes "A;B;", and the third
                        ' row finds ";A;" in ";A;B;", so 2 is added to the A row, giving 7.
                        If (";" & _sLoteD).IndexOf(";" & _sLote & ";") < 0 Then
                            dtLote.Rows.Add(_dQuant, _sVenc, _sFab, _sLote)
                            _sLoteD = _sLoteD & _sLote & ";"
                        Else
                            ' Adds the quantity to every existing row whose LOTE equals this lot,
                            ' compared as exact text.
                            For ik As Integer = 0 To dtLote.Rows.Count - 1
                                If _sLote = dtLote.Rows(ik)("LOTE") Then
                                    dtLote.Rows(ik)("QTD") += _dQuant
                                End If
                            Next
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception("GravaLote" + vbCrLf + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Replaces dtLote with a new table named after sCodProd, so any other holder of the old table
    ''' reference keeps the old rows. The column order must match the Rows.Add call in GravaLote.
    ''' </summary>
    Private Sub MontaLote()
        Try
            dtLote = New DataTable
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
    ''' Decides whether the form closes. With bF9 True it asks for confirmation. With bF9 False it
    ''' checks the rows with VerificaDados and the controlled-product rule with VerificaPsi. When
    ''' VerificaDados fails without naming a field in _sCampo, bSair stays True and the form closes
    ''' anyway. For example, this happens when the first failing row has no lot typed.
    ''' </summary>
    Private Sub Saida(ByVal bF9 As Boolean)
        Dim bSair As Boolean = True
        Dim _sCampo As String = String.Empty
        Try
            If bF9 Then
                ' Answering No keeps the form open with focus on the first quantity.
                If MessageBox.Show("Abandonar Vencimentos Informados ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                    Qtd1TextBox.Select()
                    bSair = False
                End If
            Else
                If VerificaDados(_sCampo) Then
                    If Not VerificaPsi() Then
                        MessageBox.Show("Informação de Lote e Vencimento Obrigatório, " & vbCrLf & "Para Entrada de Produto Controlado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                        Qtd1TextBox.Select()
                        bSair = False
                    End If
                Else
                    If _sCampo <> String.Empty Then
                        MessageBox.Show("Dados Inválido no Campo " & _sCampo & " !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        bSair = False
                    End If
                End If
            End If
            If bSair Then
                ' _bF9 is assigned after Close so that it records which path closed the form.
                Me.Close()
                _bF9 = bF9
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Saida", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Disables every enabled row whose four boxes are all blank. Slashes are stripped before the
    ''' check, so a masked box showing only its date separators counts as empty. This includes the
    ''' row whose expiry box just received focus.
    ''' </summary>
    Private Sub VerificaEnable()
        Try
            For ik As Integer = 1 To 10
                If Me.Controls("Qtd" & ik & "TextBox").Enabled Then
                    If Me.Controls("Qtd" & ik & "TextBox").Text.Trim = String.Empty _
                        AndAlso Me.Controls("Lote" & ik & "TextBox").Text.Trim = String.Empty _
                        AndAlso Me.Controls("Venc" & ik & "MaskedTextBox").Text.Replace("/", "").Trim = String.Empty _
                        AndAlso Me.Controls("Fab" & ik & "MaskedTextBox").Text.Replace("/", "").Trim = String.Empty Then

                        Me.Controls("Qtd" & ik & "TextBox").Enabled = False
                        Me.Controls("Lote" & ik & "TextBox").Enabled = False
                        Me.Controls("Venc" & ik & "MaskedTextBox").Enabled = False
                        Me.Controls("Fab" & ik & "MaskedTextBox").Enabled = False
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception("VerificaEnable" + vbCrLf + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False only when all three hold at once: the typed total is zero, bPsicotropico is
    ''' set, and the typed total is below the expected one. An exception also returns False.
    ''' </summary>
    Private Function VerificaPsi() As Boolean
        Try
            VerificaPsi = False
            If Val(DigitadoLabel.Text) = 0 AndAlso bPsicotropico AndAlso Val(DigitadoLabel.Text) < Val(InformadoLabel.Text) Then
                VerificaPsi = False
            Else
                VerificaPsi = True
            End If

        Catch ex As Exception
            VerificaPsi = False
        End Try
    End Function

    ''' <summary>
    ''' Scans rows in order. A row with quantity, lot and expiry all filled sets True and the scan
    ''' goes on. The first row that is not complete but is enabled ends the scan with False.
    ''' Disabled incomplete rows are skipped.
    ''' </summary>
    Private Function VerificaDados(ByRef sCampo As String) As Boolean
        Try
            VerificaDados = False
            sCampo = String.Empty
            For i As Integer = 1 To 10
                If Me.Controls("Qtd" & i & "TextBox").Text.Trim <> String.Empty AndAlso _
                         Me.Controls("Lote" & i & "TextBox").Text.Trim <> String.Empty AndAlso _
                         Me.Controls("Venc" & i & "MaskedTextBox").Text.Replace("/", "").Trim <> String.Empty Then

                    VerificaDados = True
                ElseIf Me.Controls("Qtd" & i & "TextBox").Enabled Then
                    If Me.Controls("Lote" & i & "TextBox").Text.Trim <> String.Empty Then
                        If Me.Controls("Qtd" & i & "TextBox").Text.Trim = String.Empty Then
                            sCampo = "Quantidade Linha " & i
                        End If

                        If sCampo = String.Empty Then
                            If Me.Controls("Venc" & i & "MaskedTextBox").Text.Replace("/", "").Trim = String.Empty Then
                                sCampo = "Vencimento Linha " & i
                            End If
                        End If

                    End If
                    VerificaDados = False
                    Exit For
                End If
            Next

        Catch ex As Exception
            Throw New Exception("Erro VerificaDados" & vbCrLf & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Checks the dates in the order Venc1, Fab1, Venc2, Fab2 and so on up to row 10, and stops at
    ''' the first filled box that objAUX.TestData rejects. Blank boxes leave the running result
    ''' True. It does not compare manufacture with expiry; that is done in VerificaFab.
    ''' </summary>
    Private Function VerificaData() As Boolean
        'FACO A VERIFICAÇÃO ANTES DO BOTAO SALVAR NO CLICK
        Try
            VerificaData = True

            If Venc1MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                VerificaData = objAUX.TestData(Venc1MaskedTextBox.Text)
            End If

            If Not VerificaData Then Exit Function

            If Fab1MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                VerificaData = objAUX.TestData(Fab1MaskedTextBox.Text)
            End If

            If Not VerificaData Then Exit Function

            If Venc2MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                VerificaData = objAUX.TestData(Venc2MaskedTextBox.Text)
            End If

            If Not VerificaData Then Exit Function

            If Fab2MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                VerificaData = objAUX.TestData(Fab2MaskedTextBox.Text)
            End If

            If Not VerificaData Then Exit Function

            If Venc3MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                VerificaData = objAUX.TestData(Venc3MaskedTextBox.Text)
            End If

            If Not VerificaData Then Exit Function

            If Fab3MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                VerificaData = objAUX.TestData(Fab3MaskedTextBox.Text)
            End If

            If Not VerificaData Then Exit Function

            If Venc4MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                VerificaData = objAUX.TestData(Venc4MaskedTextBox.Text)
            End If

            If Not VerificaData Then Exit Function

            If Fab4MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                VerificaData = objAUX.TestData(Fab4MaskedTextBox.Text)
            End If

            If Not VerificaData Then Exit Function

            If Venc5MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                VerificaData = objAUX.TestData(Venc5MaskedTextBox.Text)
            End If

            If Not VerificaData Then Exit Function

            If Fab5MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                VerificaData = objAUX.TestData(Fab5MaskedTextBox.Text)
            End If

            If Not VerificaData Then Exit Function

            If Venc6MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                VerificaData = objAUX.TestData(Venc6MaskedTextBox.Text)
            End If

            If Not VerificaData Then Exit Function

            If Fab6MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                VerificaData = objAUX.TestData(Fab6MaskedTextBox.Text)
            End If

            If Not VerificaData Then Exit Function

            If Venc7MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                VerificaData = objAUX.TestData(Venc7MaskedTextBox.Text)
            End If

            If Not VerificaData Then Exit Function

            If Fab7MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                VerificaData = objAUX.TestData(Fab7MaskedTextBox.Text)
            End If

            If Not VerificaData Then Exit Function

            If Venc8MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                VerificaData = objAUX.TestData(Venc8MaskedTextBox.Text)
            End If

            If Not VerificaData Then Exit Function

            If Fab8MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                VerificaData = objAUX.TestData(Fab8MaskedTextBox.Text)
            End If

            If Not VerificaData Then Exit Function

            If Venc9MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                VerificaData = objAUX.TestData(Venc9MaskedTextBox.Text)
            End If

            If Not VerificaData Then Exit Function

            If Fab9MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                VerificaData = objAUX.TestData(Fab9MaskedTextBox.Text)
            End If

            If Not VerificaData Then Exit Function

            If Venc10MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                VerificaData = objAUX.TestData(Venc10MaskedTextBox.Text)
            End If

            If Not VerificaData Then Exit Function

            If Fab10MaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                VerificaData = objAUX.TestData(Fab10MaskedTextBox.Text)
            End If

        Catch ex As Exception
            Throw New Exception("VerificaData - " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Takes a row number and first builds the two control names, then reuses the same variables
    ''' for the texts. It returns True when the row's expiry is blank, otherwise True only when the
    ''' expiry is strictly later than the manufacture date, as converted by oData.CToD.
    ''' </summary>
    Private Function VerificaFab(ByVal iText As Integer) As Boolean
        Try
            VerificaFab = False
            Dim sTextV As String = "Venc" & iText & "MaskedTextBox"
            Dim sTextF As String = "Fab" & iText & "MaskedTextBox"

            sTextV = Me.Controls(sTextV).Text
            sTextF = Me.Controls(sTextF).Text

            If sTextV.Replace("/", "").Trim <> String.Empty Then
                VerificaFab = (oData.CToD(sTextV) > oData.CToD(sTextF))
            Else
                VerificaFab = True
            End If
        Catch ex As Exception
            Throw New Exception("VerificaFab-" & vbCrLf & ex.Message)
        End Try
    End Function

    Private Sub VerificaLote()
        Dim ctlControle As New Control
        Dim sChave As String = String.Empty
        Try
            sChave = sCodProd

            ' Builds the dsLote key. Example: sCodProd "123" with _iPosicao -1 stays "123".
            If _iPosicao >= 0 Then
                sChave = sChave & _iPosicao
            End If

            For i As Integer = 0 To dsLote.Tables.Count - 1
                If dsLote.Tables(i).TableName = sChave Then
                    For ik As Integer = 0 To dsLote.Tables(i).Rows.Count - 1
                        With dsLote.Tables(i)
                            ' Only the first ten rows of a matching table have controls; the Exit
                            ' For leaves the row loop and the table loop goes on.
                            If ik < 10 Then
                                ' Each loaded row is shown as a whole number, enabled as a full
                                ' row and focused, so focus ends on the last loaded row.
                                Me.Controls("Qtd" & ik + 1 & "TextBox").text = Convert.ToInt32(.Rows(ik)("QTD"))
                                Me.Controls("Venc" & ik + 1 & "MaskedTextBox").text = .Rows(ik)("VENCIMENTO")
                                Me.Controls("Fab" & ik + 1 & "MaskedTextBox").text = .Rows(ik)("FABRICACAO")
                                Me.Controls("Lote" & ik + 1 & "TextBox").text = .Rows(ik)("LOTE")
                                Me.Controls("Qtd" & ik + 1 & "TextBox").Enabled = True
                                Me.Controls("Lote" & ik + 1 & "TextBox").Enabled = True
                                Me.Controls("Venc" & ik + 1 & "MaskedTextBox").Enabled = True
                                Me.Controls("Fab" & ik + 1 & "MaskedTextBox").Enabled = True
                                Me.Controls("Qtd" & ik + 1 & "TextBox").Select()

                                ' Records the lot and its row number (1 to 10) in the auxiliary
                                ' table.
                                _dtAuxLote.Rows.Add(.Rows(ik)("LOTE"), ik + 1)
                            Else
                                Exit For
                            End If
                        End With
                    Next
                End If
            Next

            ' The dtLote rows are used only when row 1's lot is still empty after the dsLote pass.
            ' This block has no ten-row limit: for an eleventh row the control lookup returns
            ' Nothing, and the resulting exception is shown by the Catch.
            If dtLote.Rows.Count > 0 AndAlso Lote1TextBox.Text.Trim = String.Empty Then
                With dtLote
                    For i = 0 To .Rows.Count - 1
                        With .Rows(i)
                            Me.Controls("Qtd" & i + 1 & "TextBox").Text = Convert.ToInt32(.Item("QTD"))
                            Me.Controls("Venc" & i + 1 & "MaskedTextBox").Text = .Item("VENCIMENTO")
                            Me.Controls("Fab" & i + 1 & "MaskedTextBox").Text = .Item("FABRICACAO")
                            Me.Controls("Lote" & i + 1 & "TextBox").Text = .Item("LOTE")
                            Me.Controls("Qtd" & i + 1 & "TextBox").Enabled = True
                            Me.Controls("Lote" & i + 1 & "TextBox").Enabled = True
                            Me.Controls("Venc" & i + 1 & "MaskedTextBox").Enabled = True
                            Me.Controls("Fab" & i + 1 & "MaskedTextBox").Enabled = True
                            Me.Controls("Qtd" & i + 1 & "TextBox").Select()
                        End With
                    Next
                End With

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro VerificaLote", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds _dtAuxLote from the screen, adding a row with the trimmed lot text and the row
    ''' number for each enabled row whose lot box is not blank.
    ''' </summary>
    Private Sub VerificaLoteDigitado()
        Try
            _dtAuxLote = New DataTable
            DesenharTable()

            For ik As Integer = 1 To 10
                If Me.Controls("Lote" & ik & "TextBox").Enabled Then
                    If Me.Controls("Lote" & ik & "TextBox").Text.Trim <> String.Empty Then
                        _dtAuxLote.Rows.Add(Me.Controls("Lote" & ik & "TextBox").Text.Trim, ik)
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception("VerificaLoteDigitado" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles only the quantity and expiry boxes. Any key press that is not a digit or a control
    ''' character, such as backspace, is marked handled and never reaches the box.
    ''' </summary>
    Private Sub Campos_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Qtd10TextBox.KeyPress, Qtd2TextBox.KeyPress, Qtd3TextBox.KeyPress, Qtd4TextBox.KeyPress, Qtd5TextBox.KeyPress, Qtd6TextBox.KeyPress, Qtd7TextBox.KeyPress, Qtd8TextBox.KeyPress, Qtd9TextBox.KeyPress, Qtd1TextBox.KeyPress, Venc2MaskedTextBox.KeyPress, Venc4MaskedTextBox.KeyPress, Venc8MaskedTextBox.KeyPress, Venc1MaskedTextBox.KeyPress, Venc3MaskedTextBox.KeyPress, Venc5MaskedTextBox.KeyPress, Venc6MaskedTextBox.KeyPress, Venc7MaskedTextBox.KeyPress, Venc10MaskedTextBox.KeyPress, Venc9MaskedTextBox.KeyPress
        Try
            If Not ((Char.IsDigit(e.KeyChar)) OrElse (Char.IsControl(e.KeyChar))) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Campo_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub FormPrVcto_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' 120 and 123 are the Keys.F9 and Keys.F12 values; both run the same handlers as the
            ' buttons, including their Enabled guard.
            If e.KeyValue = 120 Then 'F9
                F9Button_Click(sender, New EventArgs)
            ElseIf e.KeyValue = 123 Then 'F12
                F12Button_Click(sender, New EventArgs)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormPrVcto_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' On Enter in a manufacture box, moves to the same row's expiry box with its text selected,
    ''' and suppresses the key so the Enter does not reach the box.
    ''' </summary>
    Private Sub Fab_Keydown(sender As Object, e As KeyEventArgs) Handles Fab10MaskedTextBox.KeyDown, Fab9MaskedTextBox.KeyDown, Fab8MaskedTextBox.KeyDown, Fab7MaskedTextBox.KeyDown, Fab6MaskedTextBox.KeyDown, Fab5MaskedTextBox.KeyDown, Fab4MaskedTextBox.KeyDown, Fab3MaskedTextBox.KeyDown, Fab2MaskedTextBox.KeyDown, Fab1MaskedTextBox.KeyDown
        Try
            Dim _iCampo As Integer
            Dim _iposicao As Integer = 3
            If e.KeyValue = Keys.Enter Then
                ' The row number is the text between "Fab" (3 characters) and "MaskedTextBox".
                ' Example: "Fab10MaskedTextBox" gives IndexOf 5 and Substring(3, 2) = "10", which
                ' is converted to 10.
                _iCampo = sender.name.indexof("MaskedTextBox")
                _iCampo = sender.name.substring(_iposicao, _iCampo - _iposicao)
                Me.Controls("Venc" & _iCampo & "MaskedTextBox").select()
                Select Case _iCampo
                    Case 1
                        Venc1MaskedTextBox.SelectAll()
                        Venc1MaskedTextBox.Select()
                    Case 2
                        Venc2MaskedTextBox.SelectAll()
                        Venc2MaskedTextBox.Select()
                    Case 3
                        Venc3MaskedTextBox.SelectAll()
                        Venc3MaskedTextBox.Select()
                    Case 4
                        Venc4MaskedTextBox.SelectAll()
                        Venc4MaskedTextBox.Select()
                    Case 5
                        Venc5MaskedTextBox.SelectAll()
                        Venc5MaskedTextBox.Select()
                    Case 6
                        Venc6MaskedTextBox.SelectAll()
                        Venc6MaskedTextBox.Select()
                    Case 7
                        Venc7MaskedTextBox.SelectAll()
                        Venc7MaskedTextBox.Select()
                    Case 8
                        Venc8MaskedTextBox.SelectAll()
                        Venc8MaskedTextBox.Select()
                    Case 9
                        Venc9MaskedTextBox.SelectAll()
                        Venc9MaskedTextBox.Select()
                    Case 10
                        Venc10MaskedTextBox.SelectAll()
                        Venc10MaskedTextBox.Select()
                End Select
                e.SuppressKeyPress = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro QTD_Keydown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' On Enter in a lot box, moves to the same row's manufacture box with its text selected.
    ''' </summary>
    Private Sub Lote_Keydown(sender As Object, e As KeyEventArgs) Handles Lote1TextBox.KeyDown, Lote10TextBox.KeyDown, Lote2TextBox.KeyDown, Lote3TextBox.KeyDown, Lote4TextBox.KeyDown, Lote5TextBox.KeyDown, Lote6TextBox.KeyDown, Lote7TextBox.KeyDown, Lote8TextBox.KeyDown, Lote9TextBox.KeyDown
        Try
            Dim _iCampo As Integer
            Dim _iposicao As Integer = 4
            If e.KeyValue = Keys.Enter Then
                ' "Lote" is 4 characters long. Example: "Lote3TextBox" gives IndexOf 5 and
                ' Substring(4, 1) = "3".
                _iCampo = sender.name.indexof("TextBox")
                _iCampo = sender.name.substring(_iposicao, _iCampo - _iposicao)
                Me.Controls("Fab" & _iCampo & "MaskedTextBox").select()
                Select Case _iCampo
                    Case 1
                        Fab1MaskedTextBox.SelectAll()
                        Fab1MaskedTextBox.Select()
                    Case 2
                        Fab2MaskedTextBox.SelectAll()
                        Fab2MaskedTextBox.Select()
                    Case 3
                        Fab3MaskedTextBox.SelectAll()
                        Fab3MaskedTextBox.Select()
                    Case 4
                        Fab4MaskedTextBox.SelectAll()
                        Fab4MaskedTextBox.Select()
                    Case 5
                        Fab5MaskedTextBox.SelectAll()
                        Fab5MaskedTextBox.Select()
                    Case 6
                        Fab6MaskedTextBox.SelectAll()
                        Fab6MaskedTextBox.Select()
                    Case 7
                        Fab7MaskedTextBox.SelectAll()
                        Fab7MaskedTextBox.Select()
                    Case 8
                        Fab8MaskedTextBox.SelectAll()
                        Fab8MaskedTextBox.Select()
                    Case 9
                        Fab9MaskedTextBox.SelectAll()
                        Fab9MaskedTextBox.Select()
                    Case 10
                        Fab10MaskedTextBox.SelectAll()
                        Fab10MaskedTextBox.Select()
                End Select
                e.SuppressKeyPress = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Lote_Keydown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' On Enter in a quantity box, moves focus to the same row's lot box. Example: "Qtd10TextBox"
    ''' gives Substring(3, 2) = "10".
    ''' </summary>
    Private Sub QTD_Keydown(sender As Object, e As KeyEventArgs) Handles Qtd9TextBox.KeyDown, Qtd8TextBox.KeyDown, Qtd7TextBox.KeyDown, Qtd6TextBox.KeyDown, Qtd5TextBox.KeyDown, Qtd4TextBox.KeyDown, Qtd3TextBox.KeyDown, Qtd2TextBox.KeyDown, Qtd10TextBox.KeyDown, Qtd1TextBox.KeyDown
        Try
            Dim _iCampo As Integer
            Dim _iposicao As Integer = 3

            If e.KeyValue = Keys.Enter Then
                _iCampo = sender.name.indexof("TextBox")
                _iCampo = sender.name.substring(_iposicao, _iCampo - _iposicao)
                Me.Controls("Lote" & _iCampo & "TextBox").select()
                e.SuppressKeyPress = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro QTD_Keydown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Last field of a row. Enter rebuilds the auxiliary lot table, may open the next row, and
    ''' decides where focus goes next.
    ''' </summary>
    Private Sub Venc_Keydown(sender As Object, e As KeyEventArgs) Handles Venc2MaskedTextBox.KeyDown, Venc8MaskedTextBox.KeyDown, Venc3MaskedTextBox.KeyDown, Venc4MaskedTextBox.KeyDown, Venc5MaskedTextBox.KeyDown, Venc6MaskedTextBox.KeyDown, Venc7MaskedTextBox.KeyDown, Venc10MaskedTextBox.KeyDown, Venc1MaskedTextBox.KeyDown, Venc9MaskedTextBox.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                Dim _iCampo As Integer
                Dim dRow As DataRow()
                Dim _iposicao As Integer = 4
                ' "Venc" is 4 characters long. Example: "Venc7MaskedTextBox" gives IndexOf 5 and
                ' Substring(4, 1) = "7".
                _iCampo = sender.name.indexof("MaskedTextBox")
                _iCampo = sender.name.substring(_iposicao, _iCampo - _iposicao)

                VerificaLoteDigitado()
                'ESTRUTURA PARA CASO DIGITE LOTE NO CAMPO ERRADO, CORRIGIR DIGITAÇÃO
                'TENDO O BLOCO DE VERIFICAÇÃO
                dRow = _dtAuxLote.Select("nro_lote ='" & Me.Controls("Lote" & _iCampo & "TextBox").Text.Replace("'", "''") & "'")
                If dRow.Length = 1 Then
                    If _iCampo <> dRow(0)("IDE_CAMPO") Then
                    End If
                ElseIf dRow.Length <= 1 Then
                    _dtAuxLote.Rows.Add(sender.TEXT, _iCampo)
                End If

                ' More rows are needed only while the typed total is below the expected one.
                ' DigitadoLabel is refreshed by each quantity box's Validated event.
                Dim bHabilita As Boolean = Val(DigitadoLabel.Text) < Val(InformadoLabel.Text)
                ' The next row is changed only when it is still disabled and all four boxes of
                ' this row are filled. It is then enabled, or left disabled, according to
                ' bHabilita.
                If _iCampo < 10 AndAlso Not Me.Controls("Qtd" & _iCampo + 1 & "TextBox").Enabled AndAlso _
                                        Me.Controls("Qtd" & _iCampo & "TextBox").Text.Trim <> String.Empty AndAlso _
                                        Me.Controls("Lote" & _iCampo & "TextBox").Text.Trim <> String.Empty AndAlso _
                                        Me.Controls("Venc" & _iCampo & "MaskedTextBox").Text.Replace("/", "").Trim <> String.Empty AndAlso _
                                        Me.Controls("Fab" & _iCampo & "MaskedTextBox").Text.Replace("/", "").Trim <> String.Empty Then

                    If _iCampo < 10 Then

                        Me.Controls("Qtd" & _iCampo + 1 & "TextBox").Enabled = bHabilita
                        Me.Controls("Lote" & _iCampo + 1 & "TextBox").Enabled = bHabilita
                        Me.Controls("Venc" & _iCampo + 1 & "MaskedTextBox").Enabled = bHabilita
                        Me.Controls("Fab" & _iCampo + 1 & "MaskedTextBox").Enabled = bHabilita
                    End If

                End If

                ' Once the total is reached, focus goes to the next quantity box if that row is
                ' enabled, or else to F12. Example: expected 10 with 10 typed in row 3 and row 4
                ' disabled sends focus to F12.
                If bHabilita = False Then
                    If _iCampo < 10 AndAlso Me.Controls("Qtd" & _iCampo + 1 & "TextBox").Enabled Then
                        Me.Controls("Qtd" & _iCampo + 1 & "TextBox").Select()
                    Else
                        F12Button.Select()
                    End If
                ElseIf _iCampo < 10 Then
                    Me.Controls("Qtd" & _iCampo + 1 & "TextBox").Select()
                End If

                ' In row 10 with the total still short, no focus move is made; only the Enter key
                ' is suppressed.
                e.SuppressKeyPress = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro QTD_Keydown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Val turns an empty box into 0 and reads the leading number of any text. Example: boxes "5"
    ''' and "3" with the rest empty give 8.
    ''' </summary>
    Private Sub Qtd_Validated(sender As Object, e As EventArgs) Handles Qtd2TextBox.Validated, Qtd3TextBox.Validated, Qtd4TextBox.Validated, Qtd5TextBox.Validated, Qtd6TextBox.Validated, Qtd7TextBox.Validated, Qtd8TextBox.Validated, Qtd9TextBox.Validated, Qtd10TextBox.Validated, Qtd1TextBox.Validated
        Try
            DigitadoLabel.Text = Val(Qtd1TextBox.Text) + _
                                 Val(Qtd2TextBox.Text) + Val(Qtd3TextBox.Text) + Val(Qtd4TextBox.Text) + _
                                 Val(Qtd5TextBox.Text) + Val(Qtd6TextBox.Text) + Val(Qtd7TextBox.Text) + _
                                 Val(Qtd8TextBox.Text) + Val(Qtd9TextBox.Text) + Val(Qtd10TextBox.Text)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Qtd_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub


    ''' <summary>
    ''' Validates a date box as it loses focus. A filled date that objAUX.TestData rejects, an
    ''' expiry the user declines because it is earlier than drEmpresa("DTA_FATURAMENTO"), or a
    ''' manufacture date not earlier than the expiry sends focus back to the box. A blank box raises
    ''' nothing.
    ''' </summary>
    Private Sub Datas_Validated(sender As Object, e As EventArgs) Handles Fab1MaskedTextBox.Validated, Venc10MaskedTextBox.Validated, Venc9MaskedTextBox.Validated, Venc8MaskedTextBox.Validated, Venc7MaskedTextBox.Validated, Venc6MaskedTextBox.Validated, Venc5MaskedTextBox.Validated, Venc4MaskedTextBox.Validated, Venc3MaskedTextBox.Validated, Venc2MaskedTextBox.Validated, Venc1MaskedTextBox.Validated, Fab10MaskedTextBox.Validated, Fab9MaskedTextBox.Validated, Fab8MaskedTextBox.Validated, Fab7MaskedTextBox.Validated, Fab6MaskedTextBox.Validated, Fab5MaskedTextBox.Validated, Fab4MaskedTextBox.Validated, Fab3MaskedTextBox.Validated, Fab2MaskedTextBox.Validated
        Try
            Dim _sCampo As String = sender.name
            Dim _iPosi As Integer = 0
            ' Clicking F9 gives it focus before this event runs, so abandoning the form raises no
            ' date prompts.
            If Not F9Button.Focused Then 'NAO PERMITE DISPARAR EVENTO AO CLICAR NO BOTÃO F9- 

                If Not objAUX.TestData(sender.text) Then
                    If sender.text.replace("/", "").trim <> String.Empty Then
                        MessageBox.Show("Data Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        ' Select is deferred with BeginInvoke so that it runs after the current
                        ' focus change has finished, instead of during the Validated event.
                        BeginInvoke(New MethodInvoker(AddressOf sender.Select))
                    End If
                ElseIf _sCampo.Substring(0, 1) = "V" Then
                    If oData.CToD(sender.text) < drEmpresa("DTA_FATURAMENTO") Then
                        If MessageBox.Show("Data Inferior a Data Atual, Continua Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                            BeginInvoke(New MethodInvoker(AddressOf sender.Select))
                            Exit Sub
                        End If
                    End If
                    ' "Venc" is 4 characters long. Example: "Venc2MaskedTextBox" gives
                    ' Substring(4, 1) = "2".
                    _iPosi = CInt(_sCampo.Substring(4, _sCampo.IndexOf("MaskedTextBox") - 4))
                    ' The order check is made from the expiry side only when the row's manufacture
                    ' text is itself a valid date.
                    If objAUX.TestData(Me.Controls("Fab" & _iPosi & "MaskedTextBox").Text) AndAlso Not VerificaFab(_iPosi) Then
                        MessageBox.Show(Me, "Data de Fabricação Maior ou Igual a Data de Vencimento.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        BeginInvoke(New MethodInvoker(AddressOf sender.Select))
                    End If
                ElseIf _sCampo.Substring(0, 1) = "F" Then
                    'FABRICAÇÃO MAIOR QUE VENCIMENTO
                    _iPosi = CInt(_sCampo.Substring(3, _sCampo.IndexOf("MaskedTextBox") - 3))
                    ' From the manufacture side, VerificaFab is called even when this date is the
                    ' only one filled; a blank expiry makes it return True.
                    If Not VerificaFab(_iPosi) Then
                        MessageBox.Show(Me, "Data de Fabricação Maior ou Igual a Data de Vencimento.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        BeginInvoke(New MethodInvoker(AddressOf sender.Select))
                    End If
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Data_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub


    ''' <summary>
    ''' Each time an expiry box gets focus, rows left entirely blank are disabled again, so
    ''' VerificaDados and the total checks skip them.
    ''' </summary>
    Private Sub Vencimento_GotFocus(sender As Object, e As EventArgs) Handles Venc10MaskedTextBox.GotFocus, Venc9MaskedTextBox.GotFocus, Venc8MaskedTextBox.GotFocus, Venc7MaskedTextBox.GotFocus, Venc6MaskedTextBox.GotFocus, Venc5MaskedTextBox.GotFocus, Venc4MaskedTextBox.GotFocus, Venc3MaskedTextBox.GotFocus, Venc2MaskedTextBox.GotFocus, Venc1MaskedTextBox.GotFocus
        Try
            VerificaEnable()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Vencimento_GotFocus", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
