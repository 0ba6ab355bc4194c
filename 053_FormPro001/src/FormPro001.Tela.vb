' Compares the product being edited on the form with the record it was loaded from, and handles
' keyboard events for the product screen. VerTela walks each field of _drPesquisa against its
' control and builds a text log of what changed. The Enter-key handlers on the attribute combos
' open a registration dialog when the "ADICIONAR..." entry is chosen, then refill the combo. Other
' handlers move focus on Enter, reset a field's background when typing starts, and check the
' classification.
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Auxiliares.FormatVal
Imports Almevik
Imports Almevik.ProPublicas

Partial Public Class FormPro001
    Inherits System.Windows.Forms.Form

#Region "Verifica Alterações  e Verifica Tela"
    ''' <summary>
    ''' Returns one line per changed field, in the form "&lt;label&gt; de &lt;old&gt; para
    ''' &lt;new&gt;" ending with vbCrLf, or an empty string when nothing differs. It also returns
    ''' empty after any exception, once the error message has been shown.
    ''' </summary>
    Private Function VerTela() As String
        Dim sRetorno As String = New String(String.Empty)
        ' sData holds the formatted stored discount value; it is the value the discount text box
        ' is compared to further down.
        Dim sData As String = New String(String.Empty)

        Try
            ' The function name itself is the accumulator, so it is cleared first and every change
            ' below appends to it.
            VerTela = String.Empty

            ' Every check reads the loaded row _drPesquisa; if it is Nothing, the first .Item
            ' access throws and the Catch path returns an empty string.
            With _drPesquisa

                ' Text fields are compared trimmed, so extra spaces alone are not a change;
                ' ToString turns a DBNull value into an empty string before the comparison.
                If Trim(CodigoTextBox.Text) <> Trim(.Item("COD_PRODUTO").ToString) Then
                    VerTela = VerTela & " Código de " & .Item("COD_PRODUTO").ToString & " para " & CodigoTextBox.Text & vbCrLf
                End If

                If Trim(DescricaoTextBox.Text) <> Trim(.Item("DSC_PRODUTO").ToString) Then
                    VerTela = VerTela & " Descrição de " & .Item("DSC_PRODUTO").ToString & " para " & DescricaoTextBox.Text & vbCrLf
                End If

                ' Numeric fields are compared as text: the stored value is formatted with
                ' objAUX.FormatDec at the configured decimal count and must match the box text
                ' exactly. A box holding the same number in a different format therefore counts as
                ' a change.
                If PrecocompraTextBox.Text <> objAUX.FormatDec(.Item("VALOR_COMPRA").ToString, ProPublicas.iCasasVlr, True) Then
                    VerTela = VerTela & " Preço de Compra de " & objAUX.FormatDec(.Item("VALOR_COMPRA").ToString, ProPublicas.iCasasVlr, True) & " para " & PrecocompraTextBox.Text & vbCrLf
                End If

                If EmbalagemTextBox.Text <> objAUX.FormatDec(.Item("QTA_EMBALAGEM").ToString, ProPublicas.iCasasQtd, True) Then
                    VerTela = VerTela & " Embalagem de " & objAUX.FormatDec(.Item("QTA_EMBALAGEM").ToString, ProPublicas.iCasasQtd, True) & " para " & EmbalagemTextBox.Text & vbCrLf
                End If

                ' Margin uses a fixed 4 decimals rather than the shared iCasasVlr or iCasasQtd
                ' setting.
                If MargemTextBox.Text <> objAUX.FormatDec(.Item("PER_MARGEM").ToString, 4, True) Then
                    VerTela = VerTela & " Margem de " & objAUX.FormatDec(.Item("PER_MARGEM").ToString, 4, True) & " para " & MargemTextBox.Text & vbCrLf
                End If

                If PrecoVendaTextBox.Text <> objAUX.FormatDec(.Item("VALOR_VENDA").ToString, ProPublicas.iCasasVlr, True) Then
                    VerTela = VerTela & " Preço de Venda de " & objAUX.FormatDec(.Item("VALOR_VENDA").ToString, ProPublicas.iCasasVlr, True) & " para " & PrecoVendaTextBox.Text & vbCrLf
                End If

                ' A positive stored percentage is compared at 2 decimals. A DBNull value is
                ' reported only when the box is not "0,00". A stored value of exactly zero matches
                ' neither branch, so nothing is reported for it.
                If .Item("PORCENTO_DESCONTO") > 0 Then
                    If DescontoTextBox.Text <> objAUX.FormatDec(.Item("PORCENTO_DESCONTO").ToString, 2, True) Then
                        VerTela = VerTela & " Percentagem de Desconto de  " & objAUX.FormatDec(.Item("PORCENTO_DESCONTO").ToString, 2, True) & " para " & DescontoTextBox.Text & vbCrLf
                    End If
                ElseIf .Item("PORCENTO_DESCONTO") Is DBNull.Value AndAlso Trim(DescontoTextBox.Text) <> "0,00" Then
                    VerTela = VerTela & " Percentagem de Desconto de  0,00 para " & DescontoTextBox.Text & vbCrLf
                End If

                sData = objAUX.FormatDec(.Item("VALOR_DESCONTO_1").ToString, ProPublicas.iCasasVlr, True)

                ' Whatever value sData holds after this Valor call is what the discount text box
                ' is compared to at the check below.
                Valor(Nothing, sData, 5, ProPublicas.iCasasVlr)

                ' The DBNull test comes before the "> 0" test, so a null value never reaches the
                ' numeric comparison. For a null, any box text other than "0,00" is logged as a
                ' change from zero.
                If .Item("VALOR_DESCONTO_1") Is DBNull.Value AndAlso Trim(ValorDescontoTextBox.Text) <> "0,00" Then
                    VerTela = VerTela & " Valor de desconto de 0,00 para " & ValorDescontoTextBox.Text & vbCrLf
                ElseIf .Item("VALOR_DESCONTO_1") > 0 Then
                    If ValorDescontoTextBox.Text <> sData Then
                        ' The old value written to the log is the raw field, not the formatted
                        ' sData used in the comparison.
                        VerTela = VerTela & " Valor de desconto de " & .Item("VALOR_DESCONTO_1") & " para " & ValorDescontoTextBox.Text & vbCrLf
                    End If
                End If

                ' Stored dates are turned into text with _oData.DToC for comparison with the
                ' masked control.
                If .Item("DTA_VALIDADE") IsNot DBNull.Value AndAlso ValidoTEditData.Text <> _oData.DToC(.Item("DTA_VALIDADE")) Then
                    VerTela = VerTela & " Data de Validade de " & _oData.DToC(.Item("DTA_VALIDADE")) & " para " & ValidoTEditData.Text & vbCrLf
                ' For a null stored date, slashes are stripped before the blank test, so an empty
                ' mask such as "  /  /    " becomes "        ", trims to "", and is not reported.
                ElseIf .Item("DTA_VALIDADE") Is DBNull.Value AndAlso Trim(ValidoTEditData.Text.Replace("/", "")) <> "" Then
                    VerTela = VerTela & " Data de Validade para " & ValidoTEditData.Text & vbCrLf
                End If

                ' The maximum discount is compared at 2 decimals.
                If MaximoTextBox.Text <> objAUX.FormatDec(.Item("DESCONTO_MAXIMO").ToString, 2, True) Then
                    VerTela = VerTela & " Desconto Maximo de " & objAUX.FormatDec(.Item("DESCONTO_MAXIMO").ToString, 2, True) & " para " & MaximoTextBox.Text & vbCrLf
                End If

                ' The Sim/Não labels are compared untrimmed against the stored flag text.
                If MaxSimNaoLabel.Text <> .Item("FLAG_MAXIMO").ToString Then
                    VerTela = VerTela & " Permite Desconto Maximo de " & .Item("FLAG_MAXIMO").ToString & " para " & MaxSimNaoLabel.Text & vbCrLf
                End If


                ' Lookup fields store codes, but the combos show names. Each code is turned into
                ' its name with GetNomeTab using the matching table key, then compared trimmed
                ' with the combo text. On a mismatch the lookup runs a second time to build the
                ' message.
                If Trim(LinhaComboBox.Text) <> Trim(GetNomeTab(.Item("COD_linha_produto").ToString, "LINHA", "").ToString) Then
                    VerTela = VerTela & " Linha de Produto de " & GetNomeTab(.Item("COD_linha_produto").ToString, "LINHA", "") & " para " & LinhaComboBox.Text & vbCrLf
                End If

                If Trim(Atributo1ComboBox.Text) <> Trim(GetNomeTab(.Item("COD_ATRIBUTO_1").ToString, "ATRIBUTO1", "").ToString) Then
                    VerTela = VerTela & " Atributo1 de  " & GetNomeTab(.Item("COD_ATRIBUTO_1").ToString, "ATRIBUTO1", "") & " para " & Atributo1ComboBox.Text & vbCrLf
                End If

                If Trim(Atributo2ComboBox.Text) <> Trim(GetNomeTab(.Item("COD_ATRIBUTO_2").ToString, "ATRIBUTO2", "").ToString) Then
                    VerTela = VerTela & " Atributo2 de " & GetNomeTab(.Item("COD_ATRIBUTO_2").ToString, "ATRIBUTO2", "") & " para " & Atributo2ComboBox.Text & vbCrLf
                End If

                If Trim(TipoComboBox.Text) <> Trim(GetNomeTab(.Item("COD_TIPO_PRODUTO").ToString, "TIPO", "").ToString) Then
                    VerTela = VerTela & " Tipo de Produto de " & GetNomeTab(.Item("COD_TIPO_PRODUTO").ToString, "TIPO", "") & " para " & TipoComboBox.Text & vbCrLf
                End If

                If Trim(EnderecoComboBox.Text) <> Trim(GetNomeTab(.Item("COD_ENDERECO_PRODUTO").ToString, "ENDERECO", "").ToString) Then
                    VerTela = VerTela & " Endereço de " & GetNomeTab(.Item("COD_ENDERECO_PRODUTO").ToString, "ENDERECO", "") & " para " & EnderecoComboBox.Text & vbCrLf
                End If

                If EndSimNaoLabel.Text <> .Item("FLAG_ENDERECO").ToString Then
                    VerTela = VerTela & " Imprime Endereço de " & .Item("FLAG_ENDERECO").ToString & " para " & EndSimNaoLabel.Text & vbCrLf
                End If

                If Trim(UnidadeComboBox.Text) <> Trim(GetNomeTab(.Item("COD_UNIDADE").ToString, "UNIDADE", "").ToString) Then
                    VerTela = VerTela & " Unidade de " & GetNomeTab(.Item("COD_UNIDADE").ToString, "UNIDADE", "") & " para " & UnidadeComboBox.Text & vbCrLf
                End If

                If Trim(GrupoComboBox.Text) <> Trim(GetNomeTab(.Item("COD_GRUPO_PRODUTO").ToString, "GRUPO", "").ToString) Then
                    VerTela = VerTela & " Grupo de " & GetNomeTab(.Item("COD_GRUPO_PRODUTO").ToString, "GRUPO", "") & " para " & GrupoComboBox.Text & vbCrLf
                End If

                ' Classification is stored as text, so no lookup is needed here.
                If Trim(ClassificacaoTextBox.Text) <> Trim(.Item("DSC_CLASSIFICACAO").ToString) Then
                    VerTela = VerTela & " Classificação de " & .Item("DSC_CLASSIFICACAO").ToString & " para " & ClassificacaoTextBox.Text & vbCrLf
                End If

                ' The manufacturer is a text box but still holds the looked-up name, not the code.
                If Trim(FabricanteTextBox.Text) <> Trim(GetNomeTab(.Item("COD_FABRICANTE").ToString, "FABRICANTE", "").ToString) Then
                    VerTela = VerTela & " Fabricante de " & GetNomeTab(.Item("COD_FABRICANTE").ToString, "FABRICANTE", "") & " para " & FabricanteTextBox.Text & vbCrLf
                End If

                ' The checkbox is turned into "S" or "N" so it can be compared with the stored
                ' flag character.
                Dim sControle As Char
                If ControleCheckBox.Checked Then
                    sControle = "S"
                Else
                    sControle = "N"
                End If
                If .Item("flag_controle").ToString <> sControle Then
                    VerTela = VerTela & " Controle de Produto de " & .Item("flag_controle").ToString & " para " & sControle & vbCrLf
                End If

                If TecnicaTextBox.Text <> .Item("DSC_TECNICO").ToString Then
                    VerTela = VerTela & " Descrição Tecnica de " & .Item("DSC_TECNICO").ToString & " para " & TecnicaTextBox.Text & vbCrLf
                End If

                Dim sKit As Char
                If KitCheckBox.Checked Then
                    sKit = "S"
                Else
                    sKit = "N"
                End If
                ' The loaded table may name the kit flag FLAG_KIT or FLG_KIT; Columns.Contains
                ' chooses whichever column exists, so the check works with either layout.
                If .Table.Columns.Contains("FLAG_KIT") Then
                    If .Item("FLAG_KIT").ToString <> sKit Then
                        VerTela = VerTela & " Kit de " & .Item("FLAG_KIT").ToString & " para " & sKit & vbCrLf
                    End If
                Else
                    If .Item("FLG_KIT").ToString <> sKit Then
                        VerTela = VerTela & " Kit de " & .Item("FLG_KIT").ToString & " para " & sKit & vbCrLf
                    End If
                End If

                If EstoqueTextBox.Text <> objAUX.FormatDec(.Item("QTA_ESTOQUE").ToString, ProPublicas.iCasasQtd, True) Then
                    VerTela = VerTela & " Estoque de " & objAUX.FormatDec(.Item("QTA_ESTOQUE").ToString, ProPublicas.iCasasQtd, True) & " para " & EstoqueTextBox.Text & vbCrLf
                End If

                ' As with the discount value, the old value in this message is the raw field
                ' rather than the 4-decimal form used in the comparison.
                If MinimoTextBox.Text <> objAUX.FormatDec(.Item("QTA_ESTOQUE_MINIMO").ToString, 4, True) Then
                    VerTela = VerTela & " Estoque Minimo de " & .Item("QTA_ESTOQUE_MINIMO").ToString & " para " & MinimoTextBox.Text & vbCrLf
                End If

                If DinformadaTextBox.Text <> objAUX.FormatDec(.Item("QTA_DEMANDA_INFORMADA").ToString, 4, True) Then
                    VerTela = VerTela & " Demanda Informada de " & objAUX.FormatDec(.Item("QTA_DEMANDA_INFORMADA").ToString, 4, True) & " para " & DinformadaTextBox.Text & vbCrLf
                End If

                If DcalculadaTextBox.Text <> objAUX.FormatDec(.Item("QTA_DEMANDA_CALCULADA").ToString, 4, True) Then
                    VerTela = VerTela & " Demanda Calculada de " & objAUX.FormatDec(.Item("QTA_DEMANDA_CALCULADA").ToString, 4, True) & " para " & DcalculadaTextBox.Text & vbCrLf
                End If

                ' The status is compared by the first character of the label text. A blank label
                ' skips the check, which also keeps Substring(0, 1) from running on an empty
                ' string, where it would throw.
                If Trim(SituacaoLabel.Text) <> String.Empty AndAlso .Item("STATUS_PRODUTO").ToString <> Trim(SituacaoLabel.Text).Substring(0, 1) Then
                    VerTela = VerTela & " Status do Produto de " & .Item("STATUS_PRODUTO").ToString & " para " & Trim(SituacaoLabel.Text).Substring(0, 1) & vbCrLf
                End If

                Dim sEtiqueta As Char
                ' Only index 1 means "N"; every other index, including -1 for no selection, counts
                ' as "S".
                If EtiquetaComboBox.SelectedIndex = 1 Then
                    sEtiqueta = "N"
                Else
                    sEtiqueta = "S"
                End If
                If .Item("FLAG_ETIQUETA") IsNot DBNull.Value AndAlso .Item("FLAG_ETIQUETA").ToString <> sEtiqueta Then
                    VerTela = VerTela & " Imprime Etiqueta de " & .Item("FLAG_ETIQUETA").ToString & " para " & sEtiqueta & vbCrLf
                ' A null stored label flag is logged only when the screen says "S", so null and
                ' "N" are treated as equal.
                ElseIf .Item("FLAG_ETIQUETA") Is DBNull.Value AndAlso sEtiqueta <> "N" Then
                    VerTela = VerTela & " Imprime Etiqueta para S " & vbCrLf
                End If


                ' sEtiqueta is reused here for the fixed-margin flag, which follows the same
                ' null-versus-"N" rule as the label flag.
                If MargemCheckBox.Checked Then
                    sEtiqueta = "S"
                Else
                    sEtiqueta = "N"
                End If
                If .Item("FLG_MARGEM") IsNot DBNull.Value AndAlso .Item("FLG_MARGEM").ToString <> sEtiqueta Then
                    VerTela = VerTela & " Fixa Margem de " & .Item("FLG_MARGEM").ToString & " para " & sEtiqueta & vbCrLf
                ElseIf .Item("FLG_MARGEM") Is DBNull.Value AndAlso sEtiqueta <> "N" Then
                    VerTela = VerTela & " Fixa Margem para S " & vbCrLf
                End If
            End With

        Catch ex As Exception
            ' The message title names the routine. The result is reset to empty so no partial
            ' change list is returned.
            MessageBox.Show(Me, ex.Message, "Erro VerificaTela", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            VerTela = String.Empty
        End Try

    End Function

#End Region


#Region "Leaves Combo"
    ''' <summary>
    ''' On Enter (key value 13), if the "ADICIONAR..." entry is selected, a modal
    ''' FormTab001.AlterForm opens for attribute 1. After it closes, the combo is reloaded and the
    ''' description returned by the dialog is selected. Every Enter press is swallowed, whether or
    ''' not the dialog opens.
    ''' </summary>
    Private Sub Atributo1ComboBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Atributo1ComboBox.KeyDown
        Try

            Select Case e.KeyValue
                Case 13
                    If Atributo1ComboBox.Text = "ADICIONAR..." Then
                        _frmCadtab = New FormTab001.AlterForm
                        _frmCadtab.bProduto = True
                        _frmCadtab.sCad = "ATRIBUTO_1"
                        _frmCadtab.ShowDialog()
                        ' The reload runs after the dialog closes, so an entry added in the dialog
                        ' shows up in the list.
                        ProPublicas.FillCombo(Atributo1ComboBox, "ATRIBUTO1", False, "", Nothing)
                        ' The add option is appended after the reload, so it stays the last item.
                        Atributo1ComboBox.Items.Add("ADICIONAR...")
                        ' An empty sDescricao leaves the combo text unchanged.
                        If _frmCadtab.sDescricao <> String.Empty Then
                            Atributo1ComboBox.Text = _frmCadtab.sDescricao
                        End If
                        ' Disposed only after sDescricao has been read. A form shown with
                        ' ShowDialog is not disposed when it closes.
                        _frmCadtab.Dispose()
                    End If
                    e.SuppressKeyPress = True
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Atributo1ComboBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as attribute 1, with the dialog key "ATRIBUTO_2" and the fill key "ATRIBUTO2"; the
    ''' two keys differ only by the underscore.
    ''' </summary>
    Private Sub Atributo2ComboBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Atributo2ComboBox.KeyDown
        Try

            Select Case e.KeyValue
                Case 13
                    If Atributo2ComboBox.Text = "ADICIONAR..." Then
                        _frmCadtab = New FormTab001.AlterForm
                        _frmCadtab.bProduto = True
                        _frmCadtab.sCad = "ATRIBUTO_2"
                        _frmCadtab.ShowDialog()
                        ProPublicas.FillCombo(Atributo2ComboBox, "ATRIBUTO2", False, "", Nothing)
                        Atributo2ComboBox.Items.Add("ADICIONAR...")
                        If _frmCadtab.sDescricao <> String.Empty Then
                            Atributo2ComboBox.Text = _frmCadtab.sDescricao
                        End If
                        _frmCadtab.Dispose()
                    End If
                    e.SuppressKeyPress = True
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Atributo2ComboBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Enter moves focus to ReducaoCheckBox if it is enabled, otherwise to ReducaoButton if that is
    ''' enabled; if neither is enabled, focus stays put.
    ''' </summary>
    Private Sub ArredCheckBox_KeyDown(sender As Object, e As KeyEventArgs) Handles ArredCheckBox.KeyDown
        Try
            Select Case e.KeyValue
                Case 13
                    If ReducaoCheckBox.Enabled Then
                        ReducaoCheckBox.Select()
                    ElseIf ReducaoButton.Enabled Then
                        ReducaoButton.Select()
                    End If
                    e.SuppressKeyPress = True
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ArredCheckBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves every listed input. sender is an Object, so BackColor is read and set
    ''' through late binding.
    ''' </summary>
    Private Sub Campos_KeyPress(sender As Object, e As KeyPressEventArgs) Handles CodigoTextBox.KeyPress,
                                                                                  DescricaoTextBox.KeyPress,
                                                                                  PrecocompraTextBox.KeyPress,
                                                                                  EmbalagemTextBox.KeyPress,
                                                                                  MargemTextBox.KeyPress,
                                                                                  PrecoVendaTextBox.KeyPress,
                                                                                  DescontoTextBox.KeyPress,
                                                                                  ValorDescontoTextBox.KeyPress,
                                                                                  ValidoTEditData.KeyPress,
                                                                                  MaximoTextBox.KeyPress,
                                                                                  ClassificacaoTextBox.KeyPress,
                                                                                  FabricanteTextBox.KeyPress,
                                                                                  TecnicaTextBox.KeyPress,
                                                                                  EstoqueTextBox.KeyPress,
                                                                                  MinimoTextBox.KeyPress,
                                                                                  DinformadaTextBox.KeyPress,
                                                                                  DcalculadaTextBox.KeyPress,
                                                                                  IpiTextBox.KeyPress,
                                                                                  PerPisTextBox.KeyPress,
                                                                                  PerCofinsTextBox.KeyPress,
                                                                                  PisTextBox.KeyPress,
                                                                                  CofinsTextBox.KeyPress,
                                                                                  MvaTextBox.KeyPress,
                                                                                  CfopTextBox.KeyPress,
                                                                                  OrigemTextBox.KeyPress,
                                                                                  InterTextBox.KeyPress,
                                                                                  TributacaoTextBox.KeyPress,
                                                                                  SituacaoTextBox.KeyPress,
                                                                                  SitTextBox.KeyPress,
                                                                                  TribTextBox.KeyPress,
                                                                                  EstadualTextBox.KeyPress,
                                                                                  ComplTextBox.KeyPress,
                                                                                  ObservacaoTextBox.KeyPress
        Try
            ' Any non-white background is cleared on the first key typed into the field; checking
            ' first means the property is only set when the color actually differs.
            If CType(sender.BackColor, Color) <> Color.White Then sender.BackColor = Color.White
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Enter checks the classification only when a record is loaded and the text is not blank.
    ''' </summary>
    Private Sub ClassificacaoTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles ClassificacaoTextBox.KeyDown
        Try
            Select Case e.KeyValue
                Case 13 'Enter
                    If Not _drPesquisa Is Nothing AndAlso Trim(ClassificacaoTextBox.Text) <> String.Empty Then
                        ' VerificaClassificacao is called with True.
                        VerificaClassificacao(True)
                    End If
                    e.SuppressKeyPress = True
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ClassificacaoTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            ' The Finally block runs on every KeyDown in this box, not only on Enter, so
            ' FechaShow(_oMsg) is called for each key press.
            FechaShow(_oMsg)
        End Try
    End Sub

End Class
