' Part of the FrmSel001 form that clears the filter fields, looks up products, manufacturers and
' substances, checks the minimum percentage and whether any filter was filled, and moves focus
' when Enter is pressed. The lookup functions return either the chosen description or a
' brace-wrapped marker such as {PRD_NE_OU_ESC}. The KeyDown handlers check for that marker and put
' the user's previous text back. The manufacturer and substance lookups share the form-level
' dtFabricante table and the oMsg alert window. Each shows the alert before its query and passes
' it to FechaShow before the browse opens and again in Finally. The defaults LimpaTela writes for
' days, packaging, minimum and prices are the same values VerificaTela treats as unselected.
Imports Almevik
Imports Almevik.ProPublicas
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas

Partial Public Class FrmSel001
    Inherits Form

#Region "METODOS"
    ''' <summary>
    ''' Sets every filter control back to its neutral value, then moves focus to the first field for
    ''' the current sTipo mode. Errors are shown in a message box and not rethrown, so a failure
    ''' partway leaves some fields cleared and others not.
    ''' </summary>
    Private Sub LimpaTela()
        Try
            ' limpar tela
            Me.SelecaoLabel.Text = "Seleção Manual"
            Me.DescricaodeTextBox.Text = String.Empty
            Me.descricaoateTextBox.Text = String.Empty
            ' Days start at 0. With 0 days, VerificaMinimo skips the percentage prompt and returns
            ' dDias 0 with True.
            Me.DiaTextBox.Text = "0"
            ' Embalagem and Minimo start at 100. VerificaTela counts dEmb and dMin of 100 as
            ' unselected, and VerificaMinimo only prompts when Minimo is not 100.
            Me.EmbalagemTextBox.Text = "100"
            Me.EstoquedeTextBox.Text = String.Empty
            Me.EstoqueateTextBox.Text = String.Empty
            Me.FabricanteTextBox.Text = String.Empty
            Me.MaiorTextBox.Text = String.Empty
            Me.MenorTextBox.Text = String.Empty
            Me.MinimoTextBox.Text = "100"
            ' Price and value fields are reset to the comma-decimal text 0,000. This is the zero
            ' that VerificaTela's greater-than-zero checks treat as unselected.
            Me.PrecodeTextBox.Text = "0,000"
            Me.PrecoateTextBox.Text = "0,000"
            Me.RankingdeTextBox.Text = String.Empty
            Me.RankingAteTextBox.Text = String.Empty
            Me.TipoTextBox.Text = String.Empty
            Me.TributacaoTextBox.Text = String.Empty
            Me.ValorIpiTextBox.Text = "0,000"
            Me.ValordeTextBox.Text = "0,000"
            Me.ValorateTextBox.Text = "0,000"
            Me.VendasMaskedTextBox.Text = String.Empty
            Me.DatadeMaskedTextBox.Text = String.Empty
            Me.DataAteMaskedTextBox.Text = String.Empty
            Me.VencimentoMaskedTextBox.Text = String.Empty
            Me.AteMaskedTextBox.Text = String.Empty

            ' combo
            Me.Atributo1ComboBox.Text = String.Empty
            Me.Atributo2ComboBox.Text = String.Empty
            Me.ClassificacaoComboBox.Text = String.Empty
            Me.CurvaqtdeComboBox.Text = String.Empty
            Me.CurvaValorComboBox.Text = String.Empty
            Me.EnderecoComboBox.Text = String.Empty
            Me.GrupoComboBox.Text = String.Empty
            Me.KitComboBox.Text = String.Empty
            Me.LinhaComboBox.Text = String.Empty
            Me.SituacaoComboBox.Text = String.Empty
            Me.StatusComboBox.Text = String.Empty
            Me.TipoComboBox.Text = String.Empty
            Me.TributacaoComboBox.Text = String.Empty
            Me.DiasNVdaTextBox.Text = "0"

            ' sTipo is read from outside this method: "A" focuses TipoTextBox and "P" focuses
            ' DescricaodeTextBox. Any other value leaves focus where it was.
            If sTipo = "A" Then
                ' se for por ativos
                Me.TipoTextBox.Select()
            ElseIf sTipo = "P" Then
                ' se for por perdidos
                Me.DescricaodeTextBox.Select()
            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Limpatela", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Runs PsqProduto for sDescricao and returns DSC_Produto from the row it produces. When no row
    ''' comes back it returns the marker {PRD_NE_OU_ESC}, which both description KeyDown handlers
    ''' look for so they can restore the earlier text. An exception instead returns an empty string,
    ''' so the caller then writes an empty field.
    ''' </summary>
    Public Function selecionarProduto(ByVal sDescricao As String, Optional ByVal bAte As Boolean = False) As String
        Dim bPesquisou As Boolean
        Dim drPesquisa As DataRow = Nothing
        Try
            Dim bPesq As Boolean = False
            selecionarProduto = String.Empty
            ' The outcome is decided only by the values drPesquisa and bPesquisou hold after this
            ' call. A row in drPesquisa means a product was chosen.
            PsqProduto(sDescricao, String.Empty, "A", GC, drPesquisa, sCodLoja,
                       1, bPesquisou, _bTecnica, "P", True, bPesq)
            If drPesquisa IsNot Nothing Then
                ' se encontrou
                selecionarProduto = drPesquisa.Item("DSC_Produto")
                ' Exit Function still runs the Finally block, so FechaShow(oMsg) is reached on
                ' this path too.
                Exit Function
            End If
            ' The not-found message is shown only when bPesquisou is False. When it is True, the
            ' code returns the marker without a message.
            If Not bPesquisou Then
                ' se não houve sugestões
                MessageBox.Show(Me, "Produto Não Encontrado.", "Atenção",
                                         MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ' Not found and dismissed both end here with the same marker, so callers cannot tell
            ' the two apart.
            selecionarProduto = "{PRD_NE_OU_ESC}"
        Catch ex As Exception
            ' The marker is not returned on error, so the caller keeps this empty string instead
            ' of restoring its previous text.
            selecionarProduto = String.Empty
            MessageBox.Show(Me, ex.Message, "Erro selecionarProduto",
                          MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' oMsg is the form-level alert object that the other lookups also create. It is passed
            ' to FechaShow on every exit, even though this method never assigns it.
            FechaShow(oMsg)
        End Try
    End Function

    ''' <summary>
    ''' Queries manufacturers matching FabricanteTextBox.Text and lets the user pick one in a
    ''' FormbrowsePrd grid. The pick's COD_FABRICANTE goes into sCodFab and its DSC_FANTASIA is
    ''' returned. A failed read, an empty result or a dismissed browse all return {FAB_NE_OU_ESC}.
    ''' Exceptions are rethrown with the method name, and FabricanteTextBox_KeyDown catches and
    ''' shows them.
    ''' </summary>
    Public Function selecionarFabricante(ByVal sDescricao As String) As String
        Dim Browse As New FormbrowsePrd
        Dim Browseresult As DataRow = Nothing
        Try
            ' pesquiar  fAbricante 
            oMsg = New FrmShowAlert
            oMsg.lblMSG.Text = "Aguarde ..."
            oMsg.Show(Me)
            oMsg.Refresh()
            oMsg.lblMSG.Refresh()
            ' configura o datatable com o formato do banco
            ' mas não carrega dados
            dtFabricante = New DataTable
            ' sCodFab is cleared before the search, so any outcome other than a pick leaves it
            ' empty rather than holding a code from an earlier search.
            sCodFab = String.Empty
            ' lê o banco e coloca no dataTatble
            GC.CommandText = StringConexao.Fabricante(sPesquisa:=FabricanteTextBox.Text,
                                                      cTipo:="S")
            ' When GenericReadSql returns False, the browse is skipped and the marker at the end
            ' is returned.
            If oADOSeven.GenericReadSql(dtFabricante, GC, "FABRICANTE", bTimer:=True) Then
                If dtFabricante.Rows.Count > 0 Then
                    ' se encontrou pela menos um faricnate
                    FechaShow(oMsg)
                    ' FechaShow(oMsg) is called just above so the alert is handed off before the
                    ' browse window opens. A Nothing result from BrowseTable is treated as no
                    ' choice.
                    Browseresult = Browse.BrowseTable(dtFabricante, "FABRICANTE", "F")
                    If Browseresult IsNot Nothing Then
                        ' Only the trade name is returned to the caller. Code that needs the
                        ' manufacturer code must read sCodFab, which is set only on this path.
                        sCodFab = Browseresult.Item("COD_FABRICANTE")
                        Return Browseresult.Item("DSC_FANTASIA")
                    End If
                    Return "{FAB_NE_OU_ESC}"
                End If
                ' se chegou aqui é porque não achou
                Return "{FAB_NE_OU_ESC}"
            End If
            Return "{FAB_NE_OU_ESC}"

        Catch ex As Exception
            ' Rethrows with the method name prefixed, so the message box in the caller shows where
            ' the failure happened.
            Throw New Exception("Erro selecionarFabricante" &
                               vbNewLine & ex.Message)
        Finally
            FechaShow(oMsg)
        End Try
    End Function

    ''' <summary>
    ''' Searches tb_produto_detalhe rows whose STATUS_DETALHE is 'A', sorted by DSC_DETALHE. The
    ''' user picks one in a FormbrowsePrd grid and its DSC_DETALHE is returned. If the read fails or
    ''' no row is picked, it returns {SUB_NE_OU_ESC}. It replaces dtFabricante with its own results
    ''' and reuses oMsg, so any manufacturer rows that table held are gone afterwards.
    ''' </summary>
    Public Function selecionarSubstancia(ByVal sDescricao As String) As String
        Dim Browse As New FormbrowsePrd
        Try
            ' começa pesquisando pelo banco de dados
            ' configura o datatable com o formato do banco
            dtFabricante = New DataTable
            oMsg = New FrmShowAlert
            oMsg.lblMSG.Text = "Aguarde ..."
            oMsg.Show(Me)
            oMsg.Refresh()
            oMsg.lblMSG.Refresh()
            GC.CommandText = "SELECT * from tb_produto_detalhe "
            ' Input accepted by objAUX.TestNumero, such as 123, gives WHERE COD_detalhe = '123',
            ' an exact match. Other text, such as ASP, gives DSC_DETALHE LIKE 'ASP%', a
            ' starts-with match. In both cases each single quote is doubled, so O'NEIL becomes
            ' O''NEIL and stays inside the SQL string literal.
            If objAUX.TestNumero(sDescricao) = True Then
                GC.CommandText += " WHERE COD_detalhe = '" &
                   Replace(sDescricao, "'", "''") & "' AND " &
                   "STATUS_DETALHE = 'A' " &
                   "ORDER BY DSC_DETALHE"
            Else
                GC.CommandText += " WHERE DSC_DETALHE LIKE '" &
                Replace(sDescricao, "'", "''") & "%' AND " &
                "STATUS_DETALHE = 'A' " &
                "ORDER BY DSC_DETALHE"
            End If
            ' Parameters are cleared because the search values are written directly into the
            ' command text.
            GC.Parameters.Clear()
            ' Unlike selecionarFabricante, there is no row-count check here, so an empty result
            ' still opens the browse before returning the marker.
            If oADOSeven.GenericReadSql(dtFabricante, GC, "DETALHE", bTimer:=True) Then
                FechaShow(oMsg)
                ' o ideal fosse aproveitar o dataTable que está preenchido na tela
                drPesquisa = Browse.BrowseTable(dtFabricante, "DETALHE", "G")
                If drPesquisa IsNot Nothing Then
                    Return drPesquisa("DSC_DETALHE")
                End If
                Return "{SUB_NE_OU_ESC}"
            End If
            Return "{SUB_NE_OU_ESC}"
        Catch ex As Exception
            ' Wraps the error with the method name and rethrows it, so the caller decides how to
            ' report it.
            Throw New Exception("Erro SelecionarSubstancia" &
                                vbNewLine & ex.Message)
        Finally
            FechaShow(oMsg)
        End Try
    End Function
    ''' <summary>
    ''' Ao escolher um minimo diferente de 100% deve confirmar com o usuario
    ''' se deseja considerar o valor solicitado pelo sistema * (multiplicador)
    ''' Exemplo: se fosse 50% e foram solicitados 30 dias seriam considerados
    ''' apenas 50% de 30 = 15 dias.
    ''' Se o minimo fosse zero então não haverá quantidade sugerida
    ''' </summary>
    Private Function VerificaMinimo(ByRef dDias As Decimal) As Boolean
        ' Returns True with dDias set to the days to use. Returns False when Minimo is 0 or the
        ' user declines, and in that case dDias is left unchanged. Another example: 45 days at a
        ' Minimo of 20 confirmed gives 45*20/100 = 9.
        Try
            VerificaMinimo = False
            ' The prompt appears only when Minimo is not 100 and the days are above zero. Empty or
            ' non-numeric text in either box makes Convert throw, and the error surfaces as the
            ' wrapped exception below.
            If Convert.ToDecimal(Me.MinimoTextBox.Text) <> 100 AndAlso Convert.ToInt32(Me.DiaTextBox.Text) > 0 Then
                ' se o mínimo é diferente de 100%
                ' se foram informados dias de estoque
                If Convert.ToDecimal(Me.MinimoTextBox.Text) = 0 Then
                    ' Minimo 0 is refused only when days were entered. With 0 days, even Minimo 0
                    ' goes to the Else branch and returns True.
                    MessageBox.Show(Me, "Valor Inválido Para o Campo Minimo.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Function
                Else
                    If MessageBox.Show(Me, "Na Sugestão dos Produtos Será Considerado Apenas " & Me.MinimoTextBox.Text & "% da NECESSIDADE, Confirma?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                        ' dDias is first set to the whole day count and then scaled. It is
                        ' Decimal, so 7 days at 50% gives 3.5, not a rounded integer.
                        dDias = Convert.ToInt32(Me.DiaTextBox.Text)
                        dDias = (dDias * Convert.ToDecimal(Me.MinimoTextBox.Text)) / 100
                        VerificaMinimo = True
                    Else
                        ' Declining returns False with dDias untouched, so the caller must stop
                        ' rather than use the old value.
                        Exit Function
                    End If
                End If
            Else
                ' This branch covers Minimo of exactly 100, or zero days. The day count is used
                ' unscaled: 30 days gives dDias 30.
                VerificaMinimo = True
                dDias = Convert.ToInt32(Me.DiaTextBox.Text)
            End If
        Catch ex As Exception
            Throw New Exception("Erro VerificaMinimo" &
                                vbNewLine &
                                ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' verifica se algo foi selecionado em tela
    ''' </summary>
    Private Function VerificaTela(ByVal oSelecionado As ProPublicas.PadraoSelecao) As Boolean
        ' Returns True at the first criterion that differs from its neutral value: a number above
        ' zero, a non-empty string, Emb or Min other than 100, or a non-zero cCurva character.
        ' OrElse stops at that first hit. A Visual Basic string that is Nothing compares equal to
        ' String.Empty, so unset string fields count as not selected.
        Try
            Return oSelecionado.dDias > 0 OrElse
                oSelecionado.iDiasNVda > 0 OrElse
                oSelecionado.sEstDe <> String.Empty OrElse
                oSelecionado.sEstAte <> String.Empty OrElse
                oSelecionado.dPrecode > 0 OrElse
                oSelecionado.dPrecoate > 0 OrElse
                oSelecionado.dEmb <> 100 OrElse
                oSelecionado.dMin <> 100 OrElse
                oSelecionado.dValoripi > 0 OrElse
                AscW(oSelecionado.cCurva) <> 0 OrElse
                oSelecionado.sDescricaode <> String.Empty OrElse
                oSelecionado.sDescricaoate <> String.Empty OrElse
                oSelecionado.sSubstancia <> String.Empty OrElse
                oSelecionado.sFabricante <> String.Empty OrElse
                oSelecionado.sFornecedor <> String.Empty OrElse
                oSelecionado.sLinha <> String.Empty OrElse
                oSelecionado.sAtributo1 <> String.Empty OrElse
                oSelecionado.sAtributo2 <> String.Empty OrElse
                oSelecionado.sCodPromo <> String.Empty OrElse
                oSelecionado.sCurvaqtd <> String.Empty OrElse
                oSelecionado.sCurvavalor <> String.Empty OrElse
                oSelecionado.sKit <> String.Empty OrElse
                oSelecionado.sLinha <> String.Empty OrElse
                oSelecionado.sEndereco <> String.Empty OrElse
                oSelecionado.sGrupo <> String.Empty OrElse
                oSelecionado.sClassificacao <> String.Empty OrElse
                oSelecionado.sTipo <> String.Empty OrElse
                oSelecionado.sTributacao <> String.Empty OrElse
                oSelecionado.sTributacaoporcentagen <> String.Empty OrElse
                oSelecionado.sSituacao <> String.Empty OrElse
                oSelecionado.sStatus <> String.Empty OrElse
                oSelecionado.sVencimento <> String.Empty OrElse
                oSelecionado.iRankingqtdde > 0 OrElse
                oSelecionado.iRankingqtdate > 0 OrElse
                oSelecionado.dRankingvalorde > 0 OrElse
                oSelecionado.dRankingvalorate > 0 OrElse
                oSelecionado.sMenorque <> String.Empty OrElse
                oSelecionado.sMaiorque <> String.Empty OrElse
                oSelecionado.sPrecode <> String.Empty OrElse
                oSelecionado.sPrecoate <> String.Empty OrElse
                oSelecionado.sVendaate <> String.Empty OrElse
                oSelecionado.sPbm <> String.Empty OrElse
                oSelecionado.sDataprecode <> String.Empty OrElse
                oSelecionado.sDataprecoate <> String.Empty OrElse
                oSelecionado.sDtNovo <> String.Empty
        Catch ex As Exception
            Throw New Exception("Erro VerificaTela" &
                                vbNewLine & ex.Message)
        End Try
    End Function
#End Region

#Region "EVENTOS"
    ''' <summary>
    ''' Enter moves to DescricaodeTextBox only when it is enabled. SuppressKeyPress is set either
    ''' way, so Enter never reaches the masked box as a keystroke.
    ''' </summary>
    Private Sub AteMaskedTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles AteMaskedTextBox.KeyDown
        Try
            Select Case e.KeyValue
                Case 13 ' enter
                    If Me.DescricaodeTextBox.Enabled = True Then
                        Me.DescricaodeTextBox.Select()
                    End If
                    e.SuppressKeyPress = True
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AteMaskedTextBox_KeyDown",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    ''' <summary>
    ''' Enter selects the first enabled control in a fixed order. If none of them is enabled, focus
    ''' stays here. Keys.Enter has the same value as the 13 used by the other handlers.
    ''' </summary>
    Private Sub Atributo1ComboBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Atributo1ComboBox.KeyDown
        Select Case e.KeyValue
            Case Keys.Enter ' enter
                If Me.Atributo2ComboBox.Enabled Then
                    Me.Atributo2ComboBox.Select()
                ElseIf Me.CurvaqtdeComboBox.Enabled Then
                    Me.CurvaqtdeComboBox.Select()
                ElseIf Me.CurvaValorComboBox.Enabled Then
                    Me.CurvaValorComboBox.Select()
                ElseIf Me.TipoComboBox.Enabled Then
                    Me.TipoComboBox.Select()
                ElseIf Me.EnderecoComboBox.Enabled Then
                    Me.EnderecoComboBox.Select()
                ElseIf Me.GrupoComboBox.Enabled Then
                    Me.GrupoComboBox.Select()
                End If
                e.SuppressKeyPress = True
        End Select

    End Sub

    ''' <summary>
    ''' The chain from here skips Atributo1 and reaches the classification and tax combos when the
    ''' curve, type, address and group combos are disabled.
    ''' </summary>
    Private Sub Atributo2ComboBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Atributo2ComboBox.KeyDown
        Select Case e.KeyValue
            Case 13 ' enter

                If Me.CurvaqtdeComboBox.Enabled Then
                    Me.CurvaqtdeComboBox.Select()
                ElseIf Me.CurvaValorComboBox.Enabled Then
                    Me.CurvaValorComboBox.Select()
                ElseIf Me.TipoComboBox.Enabled Then
                    Me.TipoComboBox.Select()
                ElseIf Me.EnderecoComboBox.Enabled Then
                    Me.EnderecoComboBox.Select()
                ElseIf Me.GrupoComboBox.Enabled Then
                    Me.GrupoComboBox.Select()
                ElseIf Me.ClassificacaoComboBox.Enabled Then
                    Me.ClassificacaoComboBox.Select()
                ElseIf Me.TributacaoComboBox.Enabled Then
                    Me.TributacaoComboBox.Select()
                End If

                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' The chain moves from the tax controls toward situation, status and expiry. If none of them
    ''' is enabled, focus stays and Enter is still suppressed.
    ''' </summary>
    Private Sub ClassificacaoComboBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ClassificacaoComboBox.KeyDown
        Select Case e.KeyValue
            Case 13 ' enter
                If Me.TributacaoComboBox.Enabled = True Then
                    Me.TributacaoComboBox.Select()
                ElseIf Me.TributacaoTextBox.Enabled = True Then
                    Me.TributacaoTextBox.Select()
                ElseIf Me.ValorIpiTextBox.Enabled = True Then
                    Me.ValorIpiTextBox.Select()
                ElseIf Me.SituacaoComboBox.Enabled = True Then
                    Me.SituacaoComboBox.Select()
                ElseIf Me.StatusComboBox.Enabled = True Then
                    Me.StatusComboBox.Select()
                ElseIf Me.VencimentoMaskedTextBox.Enabled = True Then
                    Me.VencimentoMaskedTextBox.Select()
                End If
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' Like the chain from Atributo2, but starting at CurvaValor. KitComboBox is not part of this
    ''' chain, even though the chain from CurvaValor starts there.
    ''' </summary>
    Private Sub CurvaQtdeComboBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CurvaqtdeComboBox.KeyDown
        Select Case e.KeyValue
            Case 13 ' enter

                If Me.CurvaValorComboBox.Enabled Then
                    Me.CurvaValorComboBox.Select()
                ElseIf Me.TipoComboBox.Enabled = True Then
                    Me.TipoComboBox.Select()
                ElseIf Me.EnderecoComboBox.Enabled = True Then
                    Me.EnderecoComboBox.Select()
                ElseIf Me.GrupoComboBox.Enabled = True Then
                    Me.GrupoComboBox.Select()
                ElseIf Me.ClassificacaoComboBox.Enabled = True Then
                    Me.ClassificacaoComboBox.Select()
                ElseIf Me.TributacaoComboBox.Enabled = True Then
                    Me.TributacaoComboBox.Select()
                ElseIf Me.TributacaoTextBox.Enabled = True Then
                    Me.TributacaoTextBox.Select()
                End If
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' This is the only chain that passes through KitComboBox, and it ends at ValorIpiTextBox.
    ''' </summary>
    Private Sub CurvaValorComboBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CurvaValorComboBox.KeyDown
        Select Case e.KeyValue
            Case 13 ' enter
                If Me.KitComboBox.Enabled Then
                    Me.KitComboBox.Select()
                ElseIf Me.TipoComboBox.Enabled = True Then
                    Me.TipoComboBox.Select()
                ElseIf Me.EnderecoComboBox.Enabled = True Then
                    Me.EnderecoComboBox.Select()
                ElseIf Me.GrupoComboBox.Enabled = True Then
                    Me.GrupoComboBox.Select()
                ElseIf Me.ClassificacaoComboBox.Enabled = True Then
                    Me.ClassificacaoComboBox.Select()
                ElseIf Me.TributacaoComboBox.Enabled = True Then
                    Me.TributacaoComboBox.Select()
                ElseIf Me.TributacaoTextBox.Enabled = True Then
                    Me.TributacaoTextBox.Select()
                ElseIf Me.ValorIpiTextBox.Enabled = True Then
                    Me.ValorIpiTextBox.Select()
                End If

                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' NovoCheckBox is chosen only if it is both Visible and Enabled. A hidden but enabled checkbox
    ''' is skipped and the next option is tried.
    ''' </summary>
    Private Sub DataAteMaskedtextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataAteMaskedTextBox.KeyDown
        Select Case e.KeyValue
            Case 13 ' enter
                If Me.NovoCheckBox.Visible = True AndAlso Me.NovoCheckBox.Enabled = True Then
                    Me.NovoCheckBox.Select()
                ElseIf Me.TipoTextBox.Enabled = True Then
                    Me.TipoTextBox.Select()
                ElseIf Me.DescricaodeTextBox.Enabled = True Then
                    Me.DescricaodeTextBox.Select()
                End If
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' Goes to the end date when it is enabled, otherwise skips the date range and returns to
    ''' TipoTextBox or the description start.
    ''' </summary>
    Private Sub DatadeMaskedtextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DatadeMaskedTextBox.KeyDown
        Select Case e.KeyValue
            Case 13 ' enter
                If Me.DataAteMaskedTextBox.Enabled = True Then
                    Me.DataAteMaskedTextBox.Select()
                ElseIf Me.TipoTextBox.Enabled = True Then
                    Me.TipoTextBox.Select()
                ElseIf Me.DescricaodeTextBox.Enabled = True Then
                    Me.DescricaodeTextBox.Select()
                End If
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' On Enter, turns the typed text into a product description through selecionarProduto. It
    ''' rejects an end value that sorts before the start value, then moves focus on.
    ''' </summary>
    Private Sub DescricaoateTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles descricaoateTextBox.KeyDown
        Select Case e.KeyValue
            Case 13 ' enter
                ' The trimmed text is saved so it can be put back when the lookup returns the
                ' marker.
                Dim sAntenrior As String = Me.descricaoateTextBox.Text.Trim
                ' Blank text skips both the lookup and the range check, so an empty end leaves the
                ' description range open.
                If Me.descricaoateTextBox.Text.Trim <> String.Empty Then
                    Me.descricaoateTextBox.Text =
                        selecionarProduto(Trim(Me.descricaoateTextBox.Text))
                End If
                ' If selecionarProduto hit an exception, it returned an empty string rather than
                ' the marker. In that case this test fails, the field stays empty and focus moves
                ' on.
                If Me.descricaoateTextBox.Text = "{PRD_NE_OU_ESC}" Then
                    ' se não encontrou produto ou foi dada uma esc
                    Me.descricaoateTextBox.Text = sAntenrior
                    Me.descricaoateTextBox.Select()
                    Me.descricaoateTextBox.SelectAll()
                    e.SuppressKeyPress = True
                    Exit Sub
                End If
                If Me.DescricaodeTextBox.Text <> String.Empty AndAlso
                Me.DescricaodeTextBox.Text <> "" AndAlso
                    Me.descricaoateTextBox.Text <> "" AndAlso
                 Me.descricaoateTextBox.Text <> String.Empty Then
                    ' The two values are compared as text. Example: start ABD and end ABC gives
                    ' ABC < ABD, so the end is cleared and focus stays. Equal values are accepted.
                    If Me.descricaoateTextBox.Text < Me.DescricaodeTextBox.Text Then
                        MessageBox.Show(Me, "Seleção Inválida Para Este Intervalo de Descrição !",
                                        "Atenção", MessageBoxButtons.OK,
                             MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        Me.descricaoateTextBox.Text = String.Empty
                        e.SuppressKeyPress = True
                        Me.descricaoateTextBox.Select()
                        Exit Sub
                    End If
                End If

                ' After a valid end, focus goes to the first enabled control among substance,
                ' manufacturer, line and attribute 1.
                If Me.SubstanciaTextBox.Enabled = True Then
                    Me.SubstanciaTextBox.Select()

                ElseIf Me.FabricanteTextBox.Enabled = True Then
                    Me.FabricanteTextBox.Select()

                ElseIf Me.LinhaComboBox.Enabled = True Then
                    Me.LinhaComboBox.Select()
                ElseIf Me.Atributo1ComboBox.Enabled = True Then
                    Me.Atributo1ComboBox.Select()
                End If
                e.SuppressKeyPress = True

        End Select
    End Sub

    ''' <summary>
    ''' Uses the same lookup-and-restore steps as the end field but has no range check. The range is
    ''' checked only on Enter in descricaoateTextBox, so a start changed later is not compared
    ''' again.
    ''' </summary>
    Private Sub DescricaodeTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DescricaodeTextBox.KeyDown
        Select Case e.KeyValue
            Case 13 ' enter
                Dim sAntenrior As String = Me.DescricaodeTextBox.Text.Trim
                If Me.DescricaodeTextBox.Text.Trim <> String.Empty Then
                    Me.DescricaodeTextBox.Text =
                    selecionarProduto(Trim(Me.DescricaodeTextBox.Text))
                End If
                If Me.DescricaodeTextBox.Text = "{PRD_NE_OU_ESC}" Then
                    ' se não encontrou produto ou foi dada uma esc
                    Me.DescricaodeTextBox.Text = sAntenrior
                    Me.DescricaodeTextBox.Select()
                    Me.DescricaodeTextBox.SelectAll()
                    e.SuppressKeyPress = True
                    Exit Sub
                End If
                ' Prefers the end field so a range is entered start then end. Otherwise it jumps
                ' to manufacturer or line.
                If Me.descricaoateTextBox.Enabled = True Then
                    Me.descricaoateTextBox.Select()

                ElseIf Me.FabricanteTextBox.Enabled = True Then
                    Me.FabricanteTextBox.Select()

                ElseIf Me.LinhaComboBox.Enabled = True Then
                    Me.LinhaComboBox.Select()
                End If
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' Enter is not suppressed here. When no other control in the chain is enabled,
    ''' DescricaodeTextBox is selected without checking Enabled, and any exception is ignored.
    ''' </summary>
    Private Sub DiaTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DiaTextBox.KeyDown
        Try
            Select Case e.KeyValue
                Case 13 ' enter
                    If Me.MinimoTextBox.Enabled = True Then
                        Me.MinimoTextBox.Select()
                    ElseIf Me.EmbalagemTextBox.Enabled = True Then
                        Me.EmbalagemTextBox.Select()
                    ElseIf Me.VendasMaskedTextBox.Enabled = True Then
                        Me.VendasMaskedTextBox.Select()
                    ElseIf Me.AteMaskedTextBox.Enabled = True Then
                        Me.AteMaskedTextBox.Select()
                    Else
                        Me.DescricaodeTextBox.Select()
                    End If

            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' If neither the sales box nor the description start is enabled, focus stays. Enter is not
    ''' suppressed in this handler.
    ''' </summary>
    Private Sub EmbalagemTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles EmbalagemTextBox.KeyDown
        Try
            Select Case e.KeyValue
                Case 13 ' enter
                    If Me.VendasMaskedTextBox.Enabled Then
                        Me.VendasMaskedTextBox.Select()
                    ElseIf Me.DescricaodeTextBox.Enabled Then
                        Me.DescricaodeTextBox.Select()
                    End If
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Moves from address through group, classification and the tax fields to situation and status,
    ''' selecting the first one that is enabled.
    ''' </summary>
    Private Sub EnderecoComboBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles EnderecoComboBox.KeyDown
        Select Case e.KeyValue
            Case 13 ' enter
                If Me.GrupoComboBox.Enabled Then
                    Me.GrupoComboBox.Select()
                ElseIf Me.ClassificacaoComboBox.Enabled Then
                    Me.ClassificacaoComboBox.Select()
                ElseIf Me.TributacaoComboBox.Enabled Then
                    Me.TributacaoComboBox.Select()
                ElseIf Me.TributacaoTextBox.Enabled Then
                    Me.TributacaoTextBox.Select()
                ElseIf Me.ValorIpiTextBox.Enabled Then
                    Me.ValorIpiTextBox.Select()
                ElseIf Me.SituacaoComboBox.Enabled Then
                    Me.SituacaoComboBox.Select()
                ElseIf Me.StatusComboBox.Enabled Then
                    Me.StatusComboBox.Select()
                End If

                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' Moves from the stock range to the smaller-than and greater-than fields, then to the date
    ''' range.
    ''' </summary>
    Private Sub EstoqueAtetextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles EstoqueateTextBox.KeyDown
        Select Case e.KeyValue
            Case 13 ' enter
                If Me.MenorTextBox.Enabled = True Then
                    Me.MenorTextBox.Select()
                ElseIf Me.MaiorTextBox.Enabled = True Then
                    Me.MaiorTextBox.Select()
                ElseIf Me.DatadeMaskedTextBox.Enabled = True Then
                    Me.DatadeMaskedTextBox.Select()
                ElseIf Me.DataAteMaskedTextBox.Enabled = True Then
                    Me.DataAteMaskedTextBox.Select()
                End If
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' Prefers the stock end field. If it is disabled, follows the same chain as
    ''' EstoqueAtetextBox_KeyDown.
    ''' </summary>
    Private Sub EstoqueDetextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles EstoquedeTextBox.KeyDown
        Select Case e.KeyValue
            Case 13 ' enter
                If Me.EstoqueateTextBox.Enabled = True Then
                    Me.EstoqueateTextBox.Select()
                ElseIf Me.MenorTextBox.Enabled = True Then
                    Me.MenorTextBox.Select()
                ElseIf Me.MaiorTextBox.Enabled = True Then
                    Me.MaiorTextBox.Select()
                ElseIf Me.DatadeMaskedTextBox.Enabled = True Then
                    Me.DatadeMaskedTextBox.Select()
                ElseIf Me.DataAteMaskedTextBox.Enabled = True Then
                    Me.DataAteMaskedTextBox.Select()
                End If
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' The non-empty test uses the untrimmed text, so whitespace-only input still runs the lookup.
    ''' selecionarFabricante then queries the box's own untrimmed text. Exceptions it rethrows are
    ''' shown here with this handler's title.
    ''' </summary>
    Private Sub FabricanteTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FabricanteTextBox.KeyDown
        Try
            Select Case e.KeyValue
                Case 13 ' enter
                    Dim sAnterior As String = Me.FabricanteTextBox.Text.Trim
                    If Me.FabricanteTextBox.Text <> String.Empty Then
                        Me.FabricanteTextBox.Text =
                            selecionarFabricante(Trim(Me.FabricanteTextBox.Text))
                    End If
                    ' On the marker, the trimmed previous text is put back and selected so the
                    ' user can edit it. sCodFab has already been cleared by the lookup.
                    If Me.FabricanteTextBox.Text = "{FAB_NE_OU_ESC}" Then
                        Me.FabricanteTextBox.Text = sAnterior
                        Me.FabricanteTextBox.Select()
                        Me.FabricanteTextBox.SelectAll()
                        e.SuppressKeyPress = True
                        Exit Sub
                    End If
                    ' After a successful pick, focus goes to line, then attribute 1, attribute 2
                    ' or quantity curve, whichever is enabled first.
                    If Me.LinhaComboBox.Enabled = True Then
                        Me.LinhaComboBox.Select()
                    ElseIf Me.Atributo1ComboBox.Enabled = True Then
                        Me.Atributo1ComboBox.Select()
                    ElseIf Me.Atributo2ComboBox.Enabled = True Then
                        Me.Atributo2ComboBox.Select()
                    ElseIf Me.CurvaqtdeComboBox.Enabled = True Then
                        Me.CurvaqtdeComboBox.Select()

                    End If
                    e.SuppressKeyPress = True
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FabricanteTextBox_KeyDown",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region


End Class
