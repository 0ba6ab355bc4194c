' Keyboard handling for the product form. KeyDown handlers turn Enter, and for many fields the
' Right and Left arrows, into a move to a fixed next field, skipping to a fallback when that field
' is disabled. KeyPress handlers send every typed character of the numeric fields through
' FormatVal.Valor. The Delete key raises no KeyPress, so the numeric KeyDown handlers call their
' own KeyPress handler with character 127, and FormatVal.Valor sees deletions too. Several
' controls are wired both to a specific handler and to Enter_KeyDown, so one key press can run two
' handlers that each move focus. Combo boxes holding an ADICIONAR... entry open
' FormTab001.AlterForm on Enter and then reload their items.
Imports Almevik.ProPublicas
Imports Conexao.AcessoDados
Imports ZenreRa.WCL
Imports Auxiliares
Partial Public Class FormPro001
    Inherits System.Windows.Forms.Form

#Region "KeyDown"
    ''' <summary>
    ''' Enter only has its key press suppressed here. Moving on from this field is done by
    ''' Enter_KeyDown, which is also wired to ComplTextBox.KeyDown.
    ''' </summary>
    Private Sub ComplTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles ComplTextBox.KeyDown
        Try

            Select Case e.KeyValue
                Case Keys.Enter

                    ' Setting SuppressKeyPress also marks the event handled, so the Enter
                    ' character never reaches DimensaoTextBox_KeyPress and FormatVal.Valor.
                    e.SuppressKeyPress = True

            End Select
        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro ComplTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by the margin and control check boxes. Enter moves to the next tab stop, wrapping
    ''' from the last control back to the first.
    ''' </summary>
    Private Sub ControleCheckBox_KeyDown(sender As Object, e As KeyEventArgs) Handles MargemCheckBox.KeyDown, ControleCheckBox.KeyDown
        Try

            Select Case e.KeyValue
                Case Keys.Enter
                    sender.name
                    ' The arguments mean forward, tab-stop controls only, nested containers
                    ' included, and wrap at the end. The search starts from whichever control is
                    ' active at this moment.
                    SelectNextControl(ActiveControl, True, True, True, True)
                    e.SuppressKeyPress = True
            End Select
        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro ControleCheckBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' For a non-empty code, Enter runs VerificaRemoto(True) unless _bAlteraCodigo is set. Focus
    ''' then moves to the description, or to the manufacturer when the description is disabled. If
    ''' both are disabled, focus stays where it is.
    ''' </summary>
    Private Sub CodigoTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles CodigoTextBox.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    If CodigoTextBox.Text <> String.Empty Then
                        If Not _bAlteraCodigo Then
                            ' This inner Try keeps a VerificaRemoto failure from skipping the
                            ' focus move below. The error is shown, and the handler still goes on
                            ' to select the next field.
                            Try
                                VerificaRemoto(True)
                            Catch ex As Exception

                                MessageBox.Show(Me, ex.Message, "Erro CodigoTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End Try

                        End If

                    End If
                    If DescricaoTextBox.Enabled Then
                        DescricaoTextBox.Select()
                    ElseIf FabricanteTextBox.Enabled Then
                        FabricanteTextBox.Select()

                    End If
                    e.SuppressKeyPress = True
            End Select
        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro CodigoTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Every typed character of this field goes through FormatVal.Valor. The fourth argument is 4
    ''' here, 2 for the discount, 3 for the dimensions and iCasasQtd for the quantity fields.
    ''' </summary>
    Private Sub DcalculadaTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles DcalculadaTextBox.KeyPress
        Try
            FormatVal.Valor(e, DcalculadaTextBox, False, 4)

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro DcalculadaTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' While CodigoTextBox is enabled, Enter only returns focus to it. Otherwise the value is
    ''' written by GravaDemanda, and AlteraDemandaC runs only when that call returns True.
    ''' </summary>
    Private Sub DcalculadaTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles DcalculadaTextBox.KeyDown
        Try

            Select Case e.KeyValue
                Case Keys.Enter
                    If CodigoTextBox.Enabled Then
                        CodigoTextBox.Select()
                    Else
                        If GravaDemanda() Then AlteraDemandaC()
                        ' The field is disabled even when GravaDemanda returns False, so it can no
                        ' longer be edited either way.
                        DcalculadaTextBox.Enabled = False
                        If DescricaoTextBox.Enabled Then
                            DescricaoTextBox.Select()
                        End If
                    End If
                    e.SuppressKeyPress = True

                Case Keys.Delete
                    ' A KeyPress carrying character 127 (ASCII DEL) is built by hand, because
                    ' Delete does not produce a KeyPress event on its own.
                    DcalculadaTextBox_KeyPress(sender, New KeyPressEventArgs(ChrW(127)))

            End Select
        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro DcalculadaTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub DescontoTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles DescontoTextBox.KeyPress
        Try

            FormatVal.Valor(e, DescontoTextBox, False, 2)
        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro DescontoTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Only Delete is handled here. Enter navigation for this field comes from Enter_KeyDown, which
    ''' is also attached to DescontoTextBox.KeyDown.
    ''' </summary>
    Private Sub DescontoTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles DescontoTextBox.KeyDown
        Try

            Select Case e.KeyValue

                Case Keys.Delete
                    ' Forwards Delete to the KeyPress handler as character 127, so FormatVal.Valor
                    ' applies the same rule it uses for typed characters.
                    DescontoTextBox_KeyPress(sender, New KeyPressEventArgs(ChrW(127)))

            End Select
        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro DescontoTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enter goes to the manufacturer field, or to the own-product check box when the manufacturer
    ''' field is disabled.
    ''' </summary>
    Private Sub DescricaoTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles DescricaoTextBox.KeyDown
        Try

            Select Case e.KeyValue
                Case Keys.Enter
                    If FabricanteTextBox.Enabled Then
                        FabricanteTextBox.Select()
                    ElseIf ProprioCheckBox.Enabled Then
                        ProprioCheckBox.Select()
                    End If
                    e.SuppressKeyPress = True
            End Select
        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro DescricaoTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub DimensaoTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComprimentoTextBox.KeyPress, LarguraTextBox.KeyPress, ComplTextBox.KeyPress, AlturaTextBox.KeyPress
        Try

            ' All four text boxes share the value 3. DirectCast throws if this handler is ever
            ' wired to a control that is not a TextBox, and the Catch then shows that error.
            FormatVal.Valor(e, DirectCast(sender, TextBox), False, 3)
        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro DimensaoTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Wired to the dimension combos and to three dimension text boxes alike. A text box never
    ''' matches any of the combo names below, so for a text box Enter only moves focus.
    ''' </summary>
    Private Sub DimensaoComboBox_KeyDown(sender As Object, e As KeyEventArgs) Handles ComprimentoComboBox.KeyDown, ComplComboBox.KeyDown, AlturaTextBox.KeyDown, AlturaComboBox.KeyDown, LarguraComboBox.KeyDown, LarguraTextBox.KeyDown, ComprimentoTextBox.KeyDown
        Try


            Select Case e.KeyValue

                Case Keys.Enter
                    Dim xAltera = False
                    ' sender is typed Object, so .name is resolved late-bound at run time and
                    ' compared against each combo's Name.
                    Select Case sender.name
                        Case AlturaComboBox.Name
                            ' Picking the ADICIONAR... item opens the unit-of-measure table editor
                            ' with sCad UNIDADE_MEDIDA. ShowDialog blocks until the editor is
                            ' closed.
                            If AlturaComboBox.Text = "ADICIONAR..." AndAlso Trim(AlturaComboBox.Text) <> "" Then
                                _frmCadtab = New FormTab001.AlterForm() With {.bProduto = True, .sCad = "UNIDADE_MEDIDA"}
                                _frmCadtab.ShowDialog()

                                xAltera = True
                            End If
                        Case ComplComboBox.Name
                            If ComplComboBox.Text = "ADICIONAR..." AndAlso Trim(ComplComboBox.Text) <> "" Then
                                _frmCadtab = New FormTab001.AlterForm() With {.bProduto = True, .sCad = "UNIDADE_MEDIDA"}
                                _frmCadtab.ShowDialog()

                                xAltera = True

                            End If
                        Case ComprimentoComboBox.Name
                            If ComprimentoComboBox.Text = "ADICIONAR..." AndAlso Trim(ComprimentoComboBox.Text) <> "" Then
                                _frmCadtab = New FormTab001.AlterForm() With {.bProduto = True, .sCad = "UNIDADE_MEDIDA"}
                                _frmCadtab.ShowDialog()
                                xAltera = True

                            End If


                        Case LarguraComboBox.Name
                            If LarguraComboBox.Text = "ADICIONAR..." AndAlso Trim(LarguraComboBox.Text) <> "" Then
                                _frmCadtab = New FormTab001.AlterForm() With {.bProduto = True, .sCad = "UNIDADE_MEDIDA"}
                                _frmCadtab.ShowDialog()
                                xAltera = True

                            End If

                    End Select
                    ' A unit added from any one combo is reloaded into all four, because all four
                    ' list the same MEDIDA table. The reload happens whenever the editor was
                    ' opened, whatever the user did in it.
                    If xAltera Then
                        Almevik.ProPublicas.FillCombo(AlturaComboBox, "MEDIDA", False, "", Nothing)
                        ' ADICIONAR... is added again after each FillCombo call so that it stays
                        ' the last choice and can open the editor again.
                        AlturaComboBox.Items.Add("ADICIONAR...")
                        Almevik.ProPublicas.FillCombo(LarguraComboBox, "MEDIDA", False, "", Nothing)
                        LarguraComboBox.Items.Add("ADICIONAR...")
                        Almevik.ProPublicas.FillCombo(ComplComboBox, "MEDIDA", False, "", Nothing)
                        ComplComboBox.Items.Add("ADICIONAR...")
                        Almevik.ProPublicas.FillCombo(ComprimentoComboBox, "MEDIDA", False, "", Nothing)
                        ComprimentoComboBox.Items.Add("ADICIONAR...")

                    End If


                    ' For the combos, focus moves on only after any editor dialog has closed and
                    ' the lists have been reloaded.
                    SelectNextControl(ActiveControl, True, True, True, True)
                    e.SuppressKeyPress = True
            End Select
        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro DimencaoComboBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub DinformadaTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles DinformadaTextBox.KeyPress
        Try

            ' Same filter as DcalculadaTextBox, with the same fourth argument of 4.
            FormatVal.Valor(e, DinformadaTextBox, False, 4)
        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro DinformadaTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Enter is only suppressed here. The focus move comes from Enter_KeyDown, which is also wired
    ''' to DinformadaTextBox.KeyDown.
    ''' </summary>
    Private Sub DinformadaTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles DinformadaTextBox.KeyDown
        Try

            Select Case e.KeyValue

                Case Keys.Delete
                    DinformadaTextBox_KeyPress(sender, New KeyPressEventArgs(ChrW(127)))
                Case Keys.Enter
                    e.SuppressKeyPress = True
            End Select
        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro DinformadaTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Sub EnderecoComboBox_KeyDown(sender As Object, e As KeyEventArgs) Handles EnderecoComboBox.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter

                    ' The ADICIONAR... entry opens the address table editor with sCad
                    ' ENDERECO_PRODUTO. The list is then rebuilt with that entry placed last
                    ' again.
                    If EnderecoComboBox.Text = "ADICIONAR..." Then
                        _frmCadtab = New FormTab001.AlterForm() With {.bProduto = True, .sCad = "ENDERECO_PRODUTO"}
                        _frmCadtab.ShowDialog()
                        Almevik.ProPublicas.FillCombo(EnderecoComboBox, "ENDERECO", False, "", Nothing)
                        EnderecoComboBox.Items.Add("ADICIONAR...")
                        ' After the reload, the text is set back to the address of the record in
                        ' _drPesquisa, looked up from its COD_ENDERECO_PRODUTO code through
                        ' GetNomeTab. It is cleared when no record is loaded.
                        If _drPesquisa IsNot Nothing Then
                            EnderecoComboBox.Text = GetNomeTab(_drPesquisa("COD_ENDERECO_PRODUTO").ToString, "ENDERECO", "")
                        Else
                            EnderecoComboBox.Text = String.Empty
                        End If
                    Else
                        ' Any other value asks whether the address is shown on a sale, with Yes as
                        ' the default button. The answer is kept in EndSimNaoLabel as "S" in red
                        ' or "N" in black.
                        If MessageBox.Show(Me, "Apresenta Endereço na Venda ?", "Atenção", MessageBoxButtons.YesNo,
                                                      MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                            EndSimNaoLabel.Text = "S"
                            EndSimNaoLabel.ForeColor = Color.Red
                        Else
                            EndSimNaoLabel.Text = "N"
                            EndSimNaoLabel.ForeColor = Color.Black
                        End If
                    End If
                    e.SuppressKeyPress = True
            End Select
        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro EnderecoComboBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Generic navigation for many fields. Several of them, such as FabricanteTextBox,
    ''' EmbalagemTextBox and EtiquetaComboBox, also have their own Enter handler. Because
    ''' ActiveControl is read when each handler runs, the final focus depends on which handler runs
    ''' first.
    ''' </summary>
    Private Sub Enter_KeyDown(sender As Object, e As KeyEventArgs) Handles ProprioCheckBox.KeyDown, PrecocompraTextBox.KeyDown, ValorDescontoTextBox.KeyDown, MaximoTextBox.KeyDown, LinhaComboBox.KeyDown, EntradaTextBox.KeyDown, DinformadaTextBox.KeyDown, FabricanteTextBox.KeyDown, EnderecoComboBox.KeyDown, EmbalagemTextBox.KeyDown, DescontoTextBox.KeyDown, EtiquetaComboBox.KeyDown, GrupoComboBox.KeyDown, UnidadeComboBox.KeyDown,
        TussTextBox.KeyDown, MargemTextBox.KeyDown, Atributo1ComboBox.KeyDown, Atributo2ComboBox.KeyDown, TipoComboBox.KeyDown, ReducaoCheckBox.KeyDown, FidelidadeCheckBox.KeyDown, ValidoTEditData.KeyDown, ComplTextBox.KeyDown

        Try
            ' Enter or Right moves to the next tab stop and Left to the previous one, both
            ' wrapping around. Any other key is left untouched.
            If e.KeyValue = Keys.Enter OrElse e.KeyValue = Keys.Right Then
                SelectNextControl(ActiveControl, True, True, True, True)
                e.SuppressKeyPress = True
            ElseIf (e.KeyValue = Keys.Left) = True Then
                SelectNextControl(ActiveControl, False, True, True, True)
                e.SuppressKeyPress = True

            End If

        Catch ex As Exception

            ' Unlike the other handlers, this one rethrows the error with its name prefixed
            ' instead of showing a message box, so the exception leaves this event handler.
            Throw New Exception("Enter_KeyDown -" & vbCrLf & ex.Message)

        End Try
    End Sub

    Private Sub EmbalagemTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles EmbalagemTextBox.KeyPress
        Try

            ' EstoqueTextBox passes the same iCasasQtd value, so both quantity fields are filtered
            ' alike.
            FormatVal.Valor(e, EmbalagemTextBox, False, iCasasQtd)
        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro EmbalagemTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Enter goes to the margin field, or to the sale price when the margin field is disabled.
    ''' Enter_KeyDown is also attached to this text box.
    ''' </summary>
    Private Sub EmbalagemTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles EmbalagemTextBox.KeyDown
        Try

            Select Case e.KeyValue

                Case Keys.Enter
                    If MargemTextBox.Enabled Then
                        MargemTextBox.Select()
                    ElseIf PrecoVendaTextBox.Enabled Then
                        PrecoVendaTextBox.Select()
                    End If
                    e.SuppressKeyPress = True
                Case Keys.Delete
                    EmbalagemTextBox_KeyPress(sender, New KeyPressEventArgs(ChrW(127)))

            End Select
        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro EmbalagemTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Sub EstoqueTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles EstoqueTextBox.KeyPress
        Try


            ' The stock field uses the same iCasasQtd argument as the package field.
            FormatVal.Valor(e, EstoqueTextBox, False, iCasasQtd)
        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro EstoqueTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Enter goes to the minimum-stock field, or to DinformadaTextBox when the minimum is disabled.
    ''' </summary>
    Private Sub EstoqueTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles EstoqueTextBox.KeyDown
        Try

            Select Case e.KeyValue

                Case Keys.Enter

                    If MinimoTextBox.Enabled Then
                        MinimoTextBox.Select()
                    ElseIf DinformadaTextBox.Enabled Then
                        DinformadaTextBox.Select()
                    End If
                    e.SuppressKeyPress = True


                Case Keys.Delete
                    EstoqueTextBox_KeyPress(sender, New KeyPressEventArgs(ChrW(127)))
                Case Else
                    ' For any other key, Handled is set back to False unless _bf4 is set, which
                    ' leaves the key to normal processing. When _bf4 is True, Handled keeps
                    ' whatever value it already had.
                    If Not _bf4 Then e.Handled = False


            End Select
        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro EstoqueTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Enter goes to the address combo, or to F8Button when that combo is disabled.
    ''' </summary>
    Private Sub EtiquetaComboBox_KeyDown(sender As Object, e As KeyEventArgs) Handles EtiquetaComboBox.KeyDown
        Try

            Select Case e.KeyValue
                Case Keys.Enter
                    If EnderecoComboBox.Enabled Then
                        EnderecoComboBox.Select()
                    ElseIf F8Button.Enabled Then
                        F8Button.Select()
                    End If
                    e.SuppressKeyPress = True
            End Select
        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro EtiquetaComboBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enter goes to F5Button, or to F6Button when F5 is disabled. No Handles clause is attached to
    ''' this method here.
    ''' </summary>
    Private Sub f2Button_KeyDown(sender As Object, e As KeyEventArgs)
        Try

            Select Case e.KeyValue
                Case Keys.Enter
                    If F5Button.Enabled Then
                        F5Button.Select()
                    ElseIf F6Button.Enabled Then
                        F6Button.Select()
                    End If
                    e.SuppressKeyPress = True
            End Select
        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro f2Button_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The button chain continues from F5 to F6, then to the purchase price.
    ''' </summary>
    Private Sub f5Button_KeyDown(sender As Object, e As KeyEventArgs) Handles F5Button.KeyDown
        Try

            Select Case e.KeyValue
                Case Keys.Enter
                    If F6Button.Enabled Then
                        F6Button.Select()
                    ElseIf PrecocompraTextBox.Enabled Then
                        PrecocompraTextBox.Select()
                    End If
                    e.SuppressKeyPress = True
            End Select

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro f5Button_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enter goes to the purchase price, or to the package quantity when the purchase price is
    ''' disabled.
    ''' </summary>
    Private Sub f6Button_KeyDown(sender As Object, e As KeyEventArgs) Handles F6Button.KeyDown
        Try

            Select Case e.KeyValue
                Case Keys.Enter
                    If PrecocompraTextBox.Enabled Then
                        PrecocompraTextBox.Select()
                    ElseIf EmbalagemTextBox.Enabled Then
                        EmbalagemTextBox.Select()
                    End If
                    e.SuppressKeyPress = True
            End Select

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro f6Button_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FabricanteTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles FabricanteTextBox.KeyDown
        Try

            Select Case e.KeyValue
                Case Keys.Enter
                    ' VerificaFabricante receives the same KeyEventArgs before focus moves.
                    ' SuppressKeyPress is then set below no matter what it did with e.
                    VerificaFabricante(e)
                    If ProprioCheckBox.Enabled Then
                        ProprioCheckBox.Select()
                    ElseIf LinhaComboBox.Enabled Then
                        LinhaComboBox.Select()
                    End If

                    e.SuppressKeyPress = True
            End Select
        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro FabricanteTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region
End Class
