' Keyboard handling for the selection form. Function keys pressed on the form run the matching
' button Click handlers. Enter in most filter fields moves focus to the first enabled field in a
' fixed chain, so disabled filters are skipped. Two fields run lookups on Enter: FabricanteTextBox
' resolves its text through a query and a browse list, and TipoTextBox loads a saved pattern whose
' rows fill the filter fields, calling F8Button_Click between rows. KeyPress handlers pass numeric
' boxes to Valor with a decimal count and turn letters reaching the form into upper case.
Imports Conexao.ADOSeven
Imports Conexao.GenericCommand
Imports Conexao.SQLCommand
Imports Auxiliares.FormatVal
Imports Auxiliares.Publicas
Imports Auxiliares.Mask
Imports Almevik
Imports Almevik.StringConexao
Imports Almevik.ProPublicas

Partial Public Class FrmSel001
    Inherits Form

    ''' <summary>
    ''' F5 to F9 and F12 call the matching button's Click handler with the form as sender and a new
    ''' empty EventArgs, so the key and a mouse click take the same path. F10, F11 and every other
    ''' key are matched but do nothing.
    ''' </summary>
    Private Sub FormSel001_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyValue
            Case Keys.F5
                F5Button_Click(sender, New EventArgs)
            Case Keys.F6
                F6Button_Click(sender, New EventArgs)
            Case Keys.F7
                F7Button_Click(sender, New EventArgs)
            Case Keys.F8
                F8Button_Click(sender, New EventArgs)
            Case Keys.F9
                F9Button_Click(sender, New EventArgs)
            Case Keys.F10
            Case Keys.F11
            Case Keys.F12
                F12Button_Click(sender, New EventArgs)
            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' On Enter this works on FabricanteTextBox's text, not on a field of its own. It swaps the
    ''' text for the dsc_fantasia of a row picked from a browse list, then moves focus along the
    ''' same chain LinhaComboBox_KeyDown uses, starting at LinhaComboBox itself.
    ''' </summary>
    Private Sub FornecedorTextBox_KeyDown(sender As Object, e As KeyEventArgs)
        Select Case e.KeyValue
            Case Keys.Enter
                'Ao entrar OBJETO (TEXTBOX) 
                Dim oDataTable As New DataTable
                Dim oFormBrwPrd As New Almevik.FormbrowsePrd
                ' Blank text skips the query and the browse list, and leaves the box untouched.
                ' Only the focus move below runs.
                If FabricanteTextBox.Text.Trim <> String.Empty Then
                    ' GC is given GenericConnection here, and its command text comes from
                    ' StringConexao.Fabricante built from the typed text.
                    GC.Connection = GenericConnection
                    GC.CommandText = StringConexao.Fabricante(FabricanteTextBox.Text, "S", "", True, False, False)
                    ' When GenericReadSql returns False, the else branch clears the box, so no
                    ' unresolved text is left behind.
                    If oADOSeven.GenericReadSql(oDataTable, GC, "Fabricante", Nothing, True) Then
                        ' drPesquisa isn't declared in this method, so the row returned from the
                        ' browse list stays available to other code after this handler ends.
                        drPesquisa = oFormBrwPrd.BrowseTable(oDataTable,
                                                                 "Fabricante",
                                                                 "F", False, False, False,
                                                                 True, True, False, False)
                        ' After a lookup runs, the box holds either a dsc_fantasia taken from a
                        ' returned row or an empty string. A Nothing result gives the empty
                        ' string.
                        If drPesquisa IsNot Nothing Then
                            FabricanteTextBox.Text = drPesquisa("dsc_fantasia")
                        Else
                            FabricanteTextBox.Text = String.Empty
                        End If
                    Else
                        FabricanteTextBox.Text = String.Empty
                    End If
                End If
                ' The first enabled control in this order gets focus. If all seven are disabled,
                ' focus stays where it was.
                If LinhaComboBox.Enabled Then
                    LinhaComboBox.Select()
                ElseIf Atributo1ComboBox.Enabled Then
                    Atributo1ComboBox.Select()
                ElseIf Atributo2ComboBox.Enabled Then
                    Atributo2ComboBox.Select()
                ElseIf CurvaqtdeComboBox.Enabled Then
                    CurvaqtdeComboBox.Select()
                ElseIf CurvaValorComboBox.Enabled Then
                    CurvaValorComboBox.Select()
                ElseIf TipoComboBox.Enabled Then
                    TipoComboBox.Select()
                ElseIf EnderecoComboBox.Enabled Then
                    EnderecoComboBox.Select()
                End If
                ' SuppressKeyPress keeps the Enter from going on to raise KeyPress, so the form's
                ' upper-casing KeyPress handler never sees it.
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' Enter moves on through the classification, tax and status fields. For example, with
    ''' ClassificacaoComboBox and TributacaoComboBox disabled, focus lands on TributacaoTextBox.
    ''' </summary>
    Private Sub GrupoComboBox_KeyDown(sender As Object, e As KeyEventArgs) Handles GrupoComboBox.KeyDown
        Select Case e.KeyValue
            Case Keys.Enter
                'Ao entrar OBJETO (TEXTBOX) 
                If ClassificacaoComboBox.Enabled Then
                    ClassificacaoComboBox.Select()
                ElseIf TributacaoComboBox.Enabled Then
                    TributacaoComboBox.Select()
                ElseIf TributacaoTextBox.Enabled Then
                    TributacaoTextBox.Select()
                ElseIf ValorIpiTextBox.Enabled Then
                    ValorIpiTextBox.Select()
                ElseIf SituacaoComboBox.Enabled Then
                    SituacaoComboBox.Select()
                ElseIf StatusComboBox.Enabled Then
                    StatusComboBox.Select()
                ElseIf VencimentoMaskedTextBox.Enabled Then
                    VencimentoMaskedTextBox.Select()
                End If
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' The chain starts at TipoComboBox and then follows TipoComboBox_KeyDown's own order. It stops
    ''' at ValorIpiTextBox, so unlike that handler it never reaches SituacaoComboBox.
    ''' </summary>
    Private Sub KitComboBox_KeyDown(sender As Object, e As KeyEventArgs) Handles KitComboBox.KeyDown
        Select Case e.KeyValue
            Case Keys.Enter
                'Ao entrar OBJETO (TEXTBOX) 
                If TipoComboBox.Enabled Then
                    TipoComboBox.Select()
                ElseIf EnderecoComboBox.Enabled Then
                    EnderecoComboBox.Select()
                ElseIf GrupoComboBox.Enabled Then
                    GrupoComboBox.Select()
                ElseIf ClassificacaoComboBox.Enabled Then
                    ClassificacaoComboBox.Select()
                ElseIf TributacaoComboBox.Enabled Then
                    TributacaoComboBox.Select()
                ElseIf TributacaoTextBox.Enabled Then
                    TributacaoTextBox.Select()
                ElseIf ValorIpiTextBox.Enabled Then
                    ValorIpiTextBox.Select()
                End If
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' This is the same order FabricanteTextBox's Enter handler uses after LinhaComboBox. With both
    ''' attribute boxes disabled, focus goes to CurvaqtdeComboBox.
    ''' </summary>
    Private Sub LinhaComboBox_KeyDown(sender As Object, e As KeyEventArgs) Handles LinhaComboBox.KeyDown
        Select Case e.KeyValue
            Case Keys.Enter
                'Ao entrar OBJETO (TEXTBOX) 
                If Atributo1ComboBox.Enabled Then
                    Atributo1ComboBox.Select()
                ElseIf Atributo2ComboBox.Enabled Then
                    Atributo2ComboBox.Select()
                ElseIf CurvaqtdeComboBox.Enabled Then
                    CurvaqtdeComboBox.Select()
                ElseIf CurvaValorComboBox.Enabled Then
                    CurvaValorComboBox.Select()
                ElseIf TipoComboBox.Enabled Then
                    TipoComboBox.Select()
                ElseIf EnderecoComboBox.Enabled Then
                    EnderecoComboBox.Select()
                End If
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' The chain covers the two date boxes, then TipoTextBox and DescricaodeTextBox. If all four
    ''' are disabled, focus stays in MaiorTextBox.
    ''' </summary>
    Private Sub MaiortextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles MaiorTextBox.KeyDown
        Select Case e.KeyValue
            Case Keys.Enter
                'Ao entrar OBJETO (TEXTBOX) 
                If DatadeMaskedTextBox.Enabled Then
                    DatadeMaskedTextBox.Select()
                ElseIf DataAteMaskedTextBox.Enabled Then
                    DataAteMaskedTextBox.Select()
                ElseIf TipoTextBox.Enabled Then
                    TipoTextBox.Select()
                ElseIf DescricaodeTextBox.Enabled Then
                    DescricaodeTextBox.Select()
                End If
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' MaiorTextBox comes first. After that the order matches MaiortextBox_KeyDown, so the two
    ''' handlers agree once MaiorTextBox is passed.
    ''' </summary>
    Private Sub MenortextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles MenorTextBox.KeyDown
        Select Case e.KeyValue
            Case Keys.Enter
                'Ao entrar OBJETO (TEXTBOX) 
                If MaiorTextBox.Enabled Then
                    MaiorTextBox.Select()
                ElseIf DatadeMaskedTextBox.Enabled Then
                    DatadeMaskedTextBox.Select()
                ElseIf DataAteMaskedTextBox.Enabled Then
                    DataAteMaskedTextBox.Select()
                ElseIf TipoTextBox.Enabled Then
                    TipoTextBox.Select()
                ElseIf DescricaodeTextBox.Enabled Then
                    DescricaodeTextBox.Select()
                End If
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' Only TipoTextBox and DescricaodeTextBox are tried. SuppressKeyPress isn't set here, so the
    ''' Enter isn't suppressed the way it is in the combo and text box handlers. The empty Catch
    ''' drops any exception, and focus stays put.
    ''' </summary>
    Private Sub NovoCheckBox_KeyDown(sender As Object, e As KeyEventArgs) Handles NovoCheckBox.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    'Ao entrar OBJETO (TEXTBOX) 
                    If TipoTextBox.Enabled Then
                        TipoTextBox.Select()
                    ElseIf DescricaodeTextBox.Enabled Then
                        DescricaodeTextBox.Select()
                    End If
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Enter goes to EmbalagemTextBox, then VendasMaskedTextBox, then DescricaodeTextBox, whichever
    ''' is enabled first. As in the NovoCheckBox handler, the key isn't suppressed and exceptions
    ''' are discarded.
    ''' </summary>
    Private Sub MinimoTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles MinimoTextBox.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    'Ao entrar OBJETO (TEXTBOX) 
                    If EmbalagemTextBox.Enabled Then
                        EmbalagemTextBox.Select()
                    ElseIf VendasMaskedTextBox.Enabled Then
                        VendasMaskedTextBox.Select()
                    ElseIf DescricaodeTextBox.Enabled Then
                        DescricaodeTextBox.Select()
                    End If
            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The chain begins with the stock range and ends at DataAteMaskedTextBox. With both stock
    ''' boxes disabled, focus goes to MenorTextBox.
    ''' </summary>
    Private Sub PrecoAtetextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles PrecoateTextBox.KeyDown
        Select Case e.KeyValue
            Case Keys.Enter
                'Ao entrar OBJETO (TEXTBOX) 
                If EstoquedeTextBox.Enabled Then
                    EstoquedeTextBox.Select()
                ElseIf EstoqueateTextBox.Enabled Then
                    EstoqueateTextBox.Select()
                ElseIf MenorTextBox.Enabled Then
                    MenorTextBox.Select()
                ElseIf MaiorTextBox.Enabled Then
                    MaiorTextBox.Select()
                ElseIf DatadeMaskedTextBox.Enabled Then
                    DatadeMaskedTextBox.Select()
                ElseIf DataAteMaskedTextBox.Enabled Then
                    DataAteMaskedTextBox.Select()
                End If
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' PrecoateTextBox is tried first. The rest of the order is PrecoAtetextBox_KeyDown's, so the
    ''' price pair is normally filled "de" then "ate".
    ''' </summary>
    Private Sub PrecodetextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles PrecodeTextBox.KeyDown
        Select Case e.KeyValue
            Case Keys.Enter
                'Ao entrar OBJETO (TEXTBOX) 
                If PrecoateTextBox.Enabled Then
                    PrecoateTextBox.Select()
                ElseIf EstoquedeTextBox.Enabled Then
                    EstoquedeTextBox.Select()
                ElseIf EstoqueateTextBox.Enabled Then
                    EstoqueateTextBox.Select()
                ElseIf MenorTextBox.Enabled Then
                    MenorTextBox.Select()
                ElseIf MaiorTextBox.Enabled Then
                    MaiorTextBox.Select()
                ElseIf DatadeMaskedTextBox.Enabled Then
                    DatadeMaskedTextBox.Select()
                ElseIf DataAteMaskedTextBox.Enabled Then
                    DataAteMaskedTextBox.Select()
                End If
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' After RankingAteTextBox the value range comes first, then prices, stock, Menor/Maior and
    ''' dates. This is the longest chain in the form, with ten targets.
    ''' </summary>
    Private Sub RankingatetextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles RankingAteTextBox.KeyDown
        Select Case e.KeyValue
            Case Keys.Enter
                'Ao entrar OBJETO (TEXTBOX) 
                If ValordeTextBox.Enabled Then
                    ValordeTextBox.Select()
                ElseIf ValorateTextBox.Enabled Then
                    ValorateTextBox.Select()
                ElseIf PrecodeTextBox.Enabled Then
                    PrecodeTextBox.Select()
                ElseIf PrecoateTextBox.Enabled Then
                    PrecoateTextBox.Select()
                ElseIf EstoquedeTextBox.Enabled Then
                    EstoquedeTextBox.Select()
                ElseIf EstoqueateTextBox.Enabled Then
                    EstoqueateTextBox.Select()
                ElseIf MenorTextBox.Enabled Then
                    MenorTextBox.Select()
                ElseIf MaiorTextBox.Enabled Then
                    MaiorTextBox.Select()
                ElseIf DatadeMaskedTextBox.Enabled Then
                    DatadeMaskedTextBox.Select()
                ElseIf DataAteMaskedTextBox.Enabled Then
                    DataAteMaskedTextBox.Select()
                End If
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' This chain skips the value range. If RankingAteTextBox is disabled, focus jumps straight to
    ''' PrecodeTextBox, never to ValordeTextBox. It ends at MaiorTextBox, so the date boxes are
    ''' never reached from here.
    ''' </summary>
    Private Sub RankingtextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles RankingdeTextBox.KeyDown
        Select Case e.KeyValue
            Case Keys.Enter
                'Ao entrar OBJETO (TEXTBOX) 
                If RankingAteTextBox.Enabled Then
                    RankingAteTextBox.Select()
                ElseIf PrecodeTextBox.Enabled Then
                    PrecodeTextBox.Select()
                ElseIf PrecoateTextBox.Enabled Then
                    PrecoateTextBox.Select()
                ElseIf EstoquedeTextBox.Enabled Then
                    EstoquedeTextBox.Select()
                ElseIf EstoqueateTextBox.Enabled Then
                    EstoqueateTextBox.Select()
                ElseIf MenorTextBox.Enabled Then
                    MenorTextBox.Select()
                ElseIf MaiorTextBox.Enabled Then
                    MaiorTextBox.Select()
                End If
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' On Enter, non-blank text is replaced by what selecionarSubstancia returns. A returned
    ''' "{SUB_NE_OU_ESC}" is treated as no result: the typed text is restored and focus stays.
    ''' </summary>
    Private Sub SubstanciaTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles SubstanciaTextBox.KeyDown
        Select Case e.KeyValue
            Case Keys.Enter
                'Ao entrar OBJETO (TEXTBOX) 
                Dim SubActual = SubstanciaTextBox.Text.Trim
                ' A blank box skips selecionarSubstancia. It can't then equal the marker string,
                ' so focus simply advances.
                If SubstanciaTextBox.Text.Trim <> String.Empty Then
                    SubstanciaTextBox.Text = selecionarSubstancia(Trim(SubstanciaTextBox.Text))
                End If
                ' The match is an exact string compare. Typing " abc " with a marker result puts
                ' back "abc", because SubActual was trimmed. SelectAll then lets the next
                ' keystrokes replace it.
                If SubstanciaTextBox.Text = "{SUB_NE_OU_ESC}" Then
                    SubstanciaTextBox.Text = SubActual
                    SubstanciaTextBox.Select()
                    SubstanciaTextBox.SelectAll()
                ElseIf FabricanteTextBox.Enabled Then
                    FabricanteTextBox.Select()
                ElseIf LinhaComboBox.Enabled Then
                    LinhaComboBox.Select()
                ElseIf Atributo1ComboBox.Enabled Then
                    Atributo1ComboBox.Select()
                ElseIf Atributo2ComboBox.Enabled Then
                    Atributo2ComboBox.Select()
                End If
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' The chain runs from the status field through the ranking and price ranges. It stops at
    ''' PrecoateTextBox, so stock, Menor/Maior and dates can't be reached from here.
    ''' </summary>
    Private Sub SituacaoComboBox_KeyDown(sender As Object, e As KeyEventArgs) Handles SituacaoComboBox.KeyDown
        Select Case e.KeyValue
            Case Keys.Enter
                'Ao entrar OBJETO (TEXTBOX) 
                If StatusComboBox.Enabled Then
                    StatusComboBox.Select()
                ElseIf VencimentoMaskedTextBox.Enabled Then
                    VencimentoMaskedTextBox.Select()
                ElseIf RankingdeTextBox.Enabled Then
                    RankingdeTextBox.Select()
                ElseIf RankingAteTextBox.Enabled Then
                    RankingAteTextBox.Select()
                ElseIf PrecodeTextBox.Enabled Then
                    PrecodeTextBox.Select()
                ElseIf PrecoateTextBox.Enabled Then
                    PrecoateTextBox.Select()
                End If
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' VencimentoMaskedTextBox comes first, then ranking, price and stock ranges, ending at
    ''' MenorTextBox.
    ''' </summary>
    Private Sub StatusComboBox_KeyDown(sender As Object, e As KeyEventArgs) Handles StatusComboBox.KeyDown
        Select Case e.KeyValue
            Case Keys.Enter
                'Ao entrar OBJETO (TEXTBOX) 
                If VencimentoMaskedTextBox.Enabled Then
                    VencimentoMaskedTextBox.Select()
                ElseIf RankingdeTextBox.Enabled Then
                    RankingdeTextBox.Select()
                ElseIf RankingAteTextBox.Enabled Then
                    RankingAteTextBox.Select()
                ElseIf PrecodeTextBox.Enabled Then
                    PrecodeTextBox.Select()
                ElseIf PrecoateTextBox.Enabled Then
                    PrecoateTextBox.Select()
                ElseIf EstoquedeTextBox.Enabled Then
                    EstoquedeTextBox.Select()
                ElseIf EstoqueateTextBox.Enabled Then
                    EstoqueateTextBox.Select()
                ElseIf MenorTextBox.Enabled Then
                    MenorTextBox.Select()
                End If
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' EnderecoComboBox is tried first, then grouping and tax fields, ending at SituacaoComboBox.
    ''' KitComboBox_KeyDown follows this same order from EnderecoComboBox on.
    ''' </summary>
    Private Sub TipoComboBox_KeyDown(sender As Object, e As KeyEventArgs) Handles TipoComboBox.KeyDown
        Select Case e.KeyValue
            Case Keys.Enter
                'Ao entrar OBJETO (TEXTBOX) 
                If EnderecoComboBox.Enabled Then
                    EnderecoComboBox.Select()
                ElseIf GrupoComboBox.Enabled Then
                    GrupoComboBox.Select()
                ElseIf ClassificacaoComboBox.Enabled Then
                    ClassificacaoComboBox.Select()
                ElseIf TributacaoComboBox.Enabled Then
                    TributacaoComboBox.Select()
                ElseIf TributacaoTextBox.Enabled Then
                    TributacaoTextBox.Select()
                ElseIf ValorIpiTextBox.Enabled Then
                    ValorIpiTextBox.Select()
                ElseIf SituacaoComboBox.Enabled Then
                    SituacaoComboBox.Select()
                End If
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' Enter with a code in TipoTextBox loads the matching saved pattern for the current sCodLoja
    ''' and copies its columns into the filter fields. A blank box skips the lookup. An unknown code
    ''' shows a message and keeps focus here.
    ''' </summary>
    Private Sub TipoTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles TipoTextBox.KeyDown
        Dim oDtRead As New DataTable
        ' bOk controls the final focus move. It turns True for a blank box or for a lookup that
        ' returned rows, and stays False after the error message or an exception.
        Dim bOk As Boolean = False
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    If TipoTextBox.Text <> String.Empty Then
                        ' The parameters are cleared before adding, so values left on GC by an
                        ' earlier query aren't sent with this one. @CODSELECAO gets the trimmed
                        ' text and @CODLOJA gets sCodLoja.
                        GC.CommandText = StringConexao.StringPadraoSelecao()
                        With GC.Parameters
                            .Clear()
                            .AddWithValue("@CODSELECAO", Trim(TipoTextBox.Text))
                            .AddWithValue("@CODLOJA", sCodLoja)
                        End With
                        ' A False from GenericReadSql and a read with zero rows both take the
                        ' message branch. AndAlso stops Rows.Count from being checked when the
                        ' read itself fails.
                        If oADOSeven.GenericReadSql(oDtRead, GC, "Padrao", Nothing, True) AndAlso oDtRead.Rows.Count > 0 Then
                            ' Each row overwrites the same set of fields, so after the loop they
                            ' show the last row's values.
                            For x = 0 To oDtRead.Rows.Count - 1
                                SelecaoLabel.Text = oDtRead.Rows(x).Item("DSC_SELECAO").ToString
                                ' Convert.ToInt32 and CStr throw on a DBNull column value. That
                                ' ends the loop early and the Catch below reports it, while fields
                                ' already written keep their new values.
                                DiaTextBox.Text = Convert.ToInt32(oDtRead.Rows(x).Item("NRO_DIAS"))
                                LinhaComboBox.Text = Trim(oDtRead.Rows(x).Item("DSC_LINHA_PRODUTO").ToString)
                                ' Both stock bounds are formatted with iCasasQtd decimals. That is
                                ' the same count the stock boxes pass to Valor in their KeyPress
                                ' handlers.
                                EstoquedeTextBox.Text = objAUX.FormatDec(CStr(oDtRead.Rows(x).Item("QTA_ESTOQUE_DE")), iCasasQtd, True)
                                EstoqueateTextBox.Text = objAUX.FormatDec(CStr(oDtRead.Rows(x).Item("QTA_ESTOQUE_ATE")), iCasasQtd, True)
                                CurvaqtdeComboBox.Text = Trim(oDtRead.Rows(x).Item("CURVA_ABCQ").ToString)
                                FabricanteTextBox.Text = Trim(oDtRead.Rows(x).Item("DSC_FANTASIA").ToString)
                                ' F8Button_Click runs after every row except the last. With three
                                ' rows it fires after row 0 and after row 1, and row 2 stays in
                                ' the fields. With one row it never fires.
                                If x < oDtRead.Rows.Count - 1 Then F8Button_Click(sender, New EventArgs)
                            Next
                            bOk = True
                        Else
                            ' bOk stays False, so the focus move below is skipped and TipoTextBox
                            ' is selected again so the code can be retyped.
                            MessageBox.Show(Me, "Padrão de Seleção Inválido !", "Atenção",
                                       MessageBoxButtons.OK, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                            TipoTextBox.Select()
                        End If
                    Else
                        bOk = True
                    End If
                    ' This handler never sets SuppressKeyPress, unlike the Enter handlers that
                    ' only move focus.
                    If bOk Then
                        If DiaTextBox.Enabled Then
                            DiaTextBox.Select()
                        ElseIf MinimoTextBox.Enabled Then
                            MinimoTextBox.Select()
                        End If
                    End If
            End Select
        Catch ex As Exception
            ' The error message box is captioned with the handler name, and focus is left wherever
            ' the failure happened.
            MessageBox.Show(Me, ex.Message, "Erro TipoTextbox_KeyDown",
                             MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' The tax text field comes first, then ValorIpiTextBox, status and due-date fields, ending at
    ''' RankingAteTextBox.
    ''' </summary>
    Private Sub TributacaoComboBox_KeyDown(sender As Object, e As KeyEventArgs) Handles TributacaoComboBox.KeyDown
        Select Case e.KeyValue
            Case Keys.Enter
                'Ao entrar OBJETO (TEXTBOX) 
                If TributacaoTextBox.Enabled Then
                    TributacaoTextBox.Select()
                ElseIf ValorIpiTextBox.Enabled Then
                    ValorIpiTextBox.Select()
                ElseIf SituacaoComboBox.Enabled Then
                    SituacaoComboBox.Select()
                ElseIf StatusComboBox.Enabled Then
                    StatusComboBox.Select()
                ElseIf VencimentoMaskedTextBox.Enabled Then
                    VencimentoMaskedTextBox.Select()
                ElseIf RankingdeTextBox.Enabled Then
                    RankingdeTextBox.Select()
                ElseIf RankingAteTextBox.Enabled Then
                    RankingAteTextBox.Select()
                End If
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' This is TributacaoComboBox_KeyDown's order with its first entry dropped, so the two tax
    ''' fields move on to the same places.
    ''' </summary>
    Private Sub TributacaotextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles TributacaoTextBox.KeyDown
        Select Case e.KeyValue
            Case Keys.Enter
                'Ao entrar OBJETO (TEXTBOX) 
                If ValorIpiTextBox.Enabled Then
                    ValorIpiTextBox.Select()
                ElseIf SituacaoComboBox.Enabled Then
                    SituacaoComboBox.Select()
                ElseIf StatusComboBox.Enabled Then
                    StatusComboBox.Select()
                ElseIf VencimentoMaskedTextBox.Enabled Then
                    VencimentoMaskedTextBox.Select()
                ElseIf RankingdeTextBox.Enabled Then
                    RankingdeTextBox.Select()
                ElseIf RankingAteTextBox.Enabled Then
                    RankingAteTextBox.Select()
                End If
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' The chain runs from SituacaoComboBox through status, due date and ranking to the price
    ''' range, ending at PrecoateTextBox.
    ''' </summary>
    Private Sub ValorIpitextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles ValorIpiTextBox.KeyDown
        Select Case e.KeyValue
            Case Keys.Enter
                'Ao entrar OBJETO (TEXTBOX) 
                If SituacaoComboBox.Enabled Then
                    SituacaoComboBox.Select()
                ElseIf StatusComboBox.Enabled Then
                    StatusComboBox.Select()
                ElseIf VencimentoMaskedTextBox.Enabled Then
                    VencimentoMaskedTextBox.Select()
                ElseIf RankingdeTextBox.Enabled Then
                    RankingdeTextBox.Select()
                ElseIf RankingAteTextBox.Enabled Then
                    RankingAteTextBox.Select()
                ElseIf PrecodeTextBox.Enabled Then
                    PrecodeTextBox.Select()
                ElseIf PrecoateTextBox.Enabled Then
                    PrecoateTextBox.Select()
                End If
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' Ranking, price and stock ranges follow in turn, ending at MenorTextBox. This is the same
    ''' tail as StatusComboBox_KeyDown.
    ''' </summary>
    Private Sub VencimentoMaskedtextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles VencimentoMaskedTextBox.KeyDown
        Select Case e.KeyValue
            Case Keys.Enter
                'Ao entrar OBJETO (TEXTBOX) 
                If RankingdeTextBox.Enabled Then
                    RankingdeTextBox.Select()
                ElseIf RankingAteTextBox.Enabled Then
                    RankingAteTextBox.Select()
                ElseIf PrecodeTextBox.Enabled Then
                    PrecodeTextBox.Select()
                ElseIf PrecoateTextBox.Enabled Then
                    PrecoateTextBox.Select()
                ElseIf EstoquedeTextBox.Enabled Then
                    EstoquedeTextBox.Select()
                ElseIf EstoqueateTextBox.Enabled Then
                    EstoqueateTextBox.Select()
                ElseIf MenorTextBox.Enabled Then
                    MenorTextBox.Select()
                End If
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' AteMaskedTextBox is the only target. If it is disabled, Enter does nothing. The key isn't
    ''' suppressed, and exceptions are discarded.
    ''' </summary>
    Private Sub VendasMaskedTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles VendasMaskedTextBox.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    'Ao entrar OBJETO (TEXTBOX) 
                    If AteMaskedTextBox.Enabled Then AteMaskedTextBox.Select()
            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Valor gets the key event, the box, False and 0 as its decimal count. The Minimo box uses 0
    ''' as well, while stock and price boxes pass iCasasQtd or iCasasVlr.
    ''' </summary>
    Private Sub EmbalagemTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles EmbalagemTextBox.KeyPress
        Try
            Valor(e, EmbalagemTextBox, False, 0)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro EmbalagemTextBox_KeyPress",
                             MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Both stock bounds pass iCasasQtd, which matches the decimals FormatDec gives them when a
    ''' pattern is loaded in TipoTextBox_KeyDown.
    ''' </summary>
    Private Sub EstoqueateTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles EstoqueateTextBox.KeyPress
        Try
            Valor(e, EstoqueateTextBox, False, iCasasQtd)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro EstoqueateTextBox_KeyPress",
                             MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub EstoquedeTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles EstoquedeTextBox.KeyPress
        Try
            Valor(e, EstoquedeTextBox, False, iCasasQtd)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro EstoquedeTextBox_KeyPress",
                             MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Writing back e.KeyChar changes the character that is typed. For example, 'a' arrives as 'A',
    ''' while digits and punctuation pass through unchanged. Char.ToUpper follows the current
    ''' culture's casing rules.
    ''' </summary>
    Private Sub FrmSel001_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            If Char.IsLetter(e.KeyChar) = True Then
                e.KeyChar = Char.ToUpper(e.KeyChar)
            End If
        Catch ex As Exception
            ' The rethrown Exception carries the handler name and the original message as its
            ' text. The original exception isn't attached as InnerException.
            Throw New Exception("Erro FrmSel001_KeyPress" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' MinimoTextBox passes 0, the same as EmbalagemTextBox, and never iCasasQtd like the stock
    ''' boxes.
    ''' </summary>
    Private Sub MinimoTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MinimoTextBox.KeyPress
        Try
            Valor(e, MinimoTextBox, False, 0)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MinimoTextBox_KeyPress",
                             MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Both price bounds pass iCasasVlr, the count shared with TributacaoTextBox.
    ''' </summary>
    Private Sub PrecoAtetextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles PrecoateTextBox.KeyPress
        Try
            Valor(e, PrecoateTextBox, False, iCasasVlr)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PrecoAtetextBox_KeyPress",
                             MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub PrecodetextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles PrecodeTextBox.KeyPress
        Try
            Valor(e, PrecodeTextBox, False, iCasasVlr)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PrecodetextBox_KeyPress",
                             MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' TributacaoTextBox uses iCasasVlr, the same decimal count as the price boxes, not iCasasQtd.
    ''' </summary>
    Private Sub TributacaoTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TributacaoTextBox.KeyPress
        Try
            Valor(e, TributacaoTextBox, False, iCasasVlr)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TributacaoTextBox_KeyPress",
                             MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' ValorateTextBox comes first. The rest is the order RankingatetextBox_KeyDown uses after its
    ''' value range, ending at DataAteMaskedTextBox.
    ''' </summary>
    Private Sub ValordeTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles ValordeTextBox.KeyDown
        Select Case e.KeyValue
            Case Keys.Enter
                'Ao entrar OBJETO (TEXTBOX) 
                If ValorateTextBox.Enabled Then
                    ValorateTextBox.Select()
                ElseIf PrecodeTextBox.Enabled Then
                    PrecodeTextBox.Select()
                ElseIf PrecoateTextBox.Enabled Then
                    PrecoateTextBox.Select()
                ElseIf EstoquedeTextBox.Enabled Then
                    EstoquedeTextBox.Select()
                ElseIf EstoqueateTextBox.Enabled Then
                    EstoqueateTextBox.Select()
                ElseIf MenorTextBox.Enabled Then
                    MenorTextBox.Select()
                ElseIf MaiorTextBox.Enabled Then
                    MaiorTextBox.Select()
                ElseIf DatadeMaskedTextBox.Enabled Then
                    DatadeMaskedTextBox.Select()
                ElseIf DataAteMaskedTextBox.Enabled Then
                    DataAteMaskedTextBox.Select()
                End If
                e.SuppressKeyPress = True
        End Select
    End Sub

End Class
