' Handles the F12 confirm action of the selection form: it reads and checks the on-screen filters,
' turns each into a stored value on oSelecionado, and then either closes the form without adding a
' row or appends one row to dtSel. Construcao must run before that row is added, because it
' creates the dtSel columns in the exact order Rows.Add fills them by position. The flags bF12,
' bF6 and Sair are shared with FormClosing, which tells a confirmed close apart from a close by
' the window's X button. Every early exit and the error path re-enable F12Button so the user can
' try again.
Imports Almevik
Partial Public Class FrmSel001
    Inherits System.Windows.Forms.Form

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim sVdas As New String(String.Empty)
        Dim sOrc As New String(String.Empty)

        Try

            ' The Enabled check plus disabling right after it keep a second click or keypress from
            ' running the handler while one run is still in progress; every return path below
            ' turns the button back on.
            If F12Button.Enabled = True Then
                ' Moving focus onto the button takes it off whatever control was being edited, so
                ' that control's leave and validation handlers run before any text is read below.
                F12Button.Select()
                F12Button.Enabled = False

                ' GROUPBOX : DIAS                ------------------------------------------------------------------------------------------------------------------------------------------------------------------
                If MsgNDiasLabel.Visible = True Then
                    ' The day counts are required only when their label is showing and sTipo is
                    ' "T" or "I"; in every other case iDiasNVda and iDiasNCpa keep whatever value
                    ' they already had.
                    If sTipo = "T" OrElse sTipo = "I" Then
                        ' Blank, "0" or "-3" show the warning and stop here; "15" passes.
                        ' Non-numeric text makes CDbl throw, which sends control to the Catch
                        ' block instead of this message.
                        If DiasNVdaTextBox.Text = String.Empty OrElse CDbl(DiasNVdaTextBox.Text) <= 0 Then
                            MessageBox.Show(Me, "Verifique a Informação 'Dias Não Vendidos' !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            DiasNVdaTextBox.Select()
                            F12Button.Enabled = True
                            Exit Sub
                        End If
                        ' CDbl accepted the text, but Convert.ToInt32 needs a whole number, so
                        ' text like "15,5" throws here and is handled by the Catch block.
                        oSelecionado.iDiasNVda = Convert.ToInt32(DiasNVdaTextBox.Text)
                    End If
                End If

                If MsgNCpaDiasLabel.Visible = True Then
                    If sTipo = "T" OrElse sTipo = "I" Then
                        If DiasCpaTextBox.Text = String.Empty OrElse CDbl(DiasCpaTextBox.Text) <= 0 Then
                            MessageBox.Show(Me, "Verifique a Informação 'Dias Não Comprados' !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            DiasCpaTextBox.Select()
                            F12Button.Enabled = True
                            Exit Sub
                        End If
                        oSelecionado.iDiasNCpa = Convert.ToInt32(DiasCpaTextBox.Text)
                    End If
                End If

                'GROUPBOX : ESTOQUE & PRECO E VALOR IPI -----------------------------------------------------------------------------------------------------------------------------------------------------------

                If DiaTextBox.Text = String.Empty Then DiaTextBox.Text = "0"
                ' Blank fields get defaults ("0" days, "100" minimum) before VerificaMinimo runs,
                ' so that check never sees an empty minimum.
                If MinimoTextBox.Text = String.Empty Then MinimoTextBox.Text = "100"

                ' On failure the whole minimum text is selected so the user can retype it straight
                ' away, and the click ends with nothing stored.
                If VerificaMinimo(oSelecionado.dDias) = False Then
                    MinimoTextBox.Select()
                    MinimoTextBox.SelectAll()
                    F12Button.Enabled = True
                    Exit Sub
                End If

                ' Val reads only "." as a decimal point and stops at the first character it cannot
                ' parse, so the comma is swapped first: "12,5" becomes 12.5 and an empty box gives
                ' 0.
                oSelecionado.dEmb = Val(EmbalagemTextBox.Text.Replace(",", "."))

                ' With the slashes and spaces removed, a blank mask leaves sVendade untouched.
                ' Filled dates get 00:00:00 for the start and 23:59:59 for the end, so both whole
                ' days are inside the range.
                If Trim(VendasMaskedTextBox.Text.Replace("/", "")) <> String.Empty Then
                    oSelecionado.sVendade = _oData.CToST(VendasMaskedTextBox.Text & " 00:00:00")
                End If
                If Trim(AteMaskedTextBox.Text.Replace("/", "")) <> String.Empty Then
                    oSelecionado.sVendaate = _oData.CToST(AteMaskedTextBox.Text & " 23:59:59")
                End If

                'GROUPBOX : IMPRESSOS -------------------------------------------------------------------------------------------------------------------------------------------------------------------------------

                If Trim(Atributo1ComboBox.Text.ToUpper) <> "INDETERMINADO" Then
                    oSelecionado.sAtributo1 = ProPublicas.GetCodTab(Atributo1ComboBox.Text, "atributo1", String.Empty, Nothing)
                Else
                    oSelecionado.sAtributo1 = Trim(Atributo1ComboBox.Text)
                End If

                If Trim(Atributo2ComboBox.Text.ToUpper) <> "INDETERMINADO" Then
                    oSelecionado.sAtributo2 = ProPublicas.GetCodTab(Atributo2ComboBox.Text, "atributo2", String.Empty, Nothing)
                Else
                    oSelecionado.sAtributo2 = Trim(Atributo2ComboBox.Text)
                End If

                oSelecionado.sClassificacao = ProPublicas.GetCodTab(ClassificacaoComboBox.Text, "classificacao", String.Empty, Nothing)
                ' IIf always evaluates both of its arguments, so each conversion call on the lines
                ' below also runs when the empty-string branch is the one chosen.
                oSelecionado.sCurvaqtd = IIf(Trim(CurvaqtdeComboBox.Text) = "", "", Trim(CurvaqtdeComboBox.Text))
                oSelecionado.sCurvavalor = IIf(Trim(CurvaValorComboBox.Text) = "", "", Trim(CurvaValorComboBox.Text))
                oSelecionado.sDataprecoate = IIf(Trim(DataAteMaskedTextBox.Text).Replace("/", "") = "", "", _oData.CToS(DataAteMaskedTextBox.Text))
                oSelecionado.sDataprecode = IIf(Trim(DatadeMaskedTextBox.Text).Replace("/", "") = "", "", _oData.CToS(DatadeMaskedTextBox.Text))
                oSelecionado.sDescricaoate = IIf(Trim(descricaoateTextBox.Text) = "", "", Trim(descricaoateTextBox.Text))
                oSelecionado.sDescricaode = IIf(Trim(DescricaodeTextBox.Text) = "", "", Trim(DescricaodeTextBox.Text))
                oSelecionado.sSubstancia = IIf(Trim(SubstanciaTextBox.Text) = "", "", Trim(SubstanciaTextBox.Text))
                oSelecionado.sEndereco = ProPublicas.GetCodTab(EnderecoComboBox.Text, "endereco", String.Empty, Nothing)
                ' Stock limits stay strings with the thousands dots removed, for example "1.250"
                ' becomes "1250".
                oSelecionado.sEstAte = IIf(Trim(EstoqueateTextBox.Text) = "", "", EstoqueateTextBox.Text.Replace(".", ""))
                oSelecionado.sEstDe = IIf(Trim(EstoquedeTextBox.Text) = "", "", EstoquedeTextBox.Text.Replace(".", ""))
                ' When the manufacturer box has text, the stored value is sCodFab and not the text
                ' shown in the box.
                oSelecionado.sFabricante = IIf(Trim(FabricanteTextBox.Text) = "", "", Trim(sCodFab))
                oSelecionado.sGrupo = ProPublicas.GetCodTab(GrupoComboBox.Text, "grupo", String.Empty, Nothing)
                ' Only the exact text "SIM" maps to "S"; any other text, blank included, stores an
                ' empty string.
                oSelecionado.sKit = IIf(Trim(KitComboBox.Text) = "SIM", "S", "")
                If Trim(LinhaComboBox.Text.ToUpper) <> "INDETERMINADO" Then
                    oSelecionado.sLinha = ProPublicas.GetCodTab(LinhaComboBox.Text, "linha", String.Empty, Nothing)
                Else
                    oSelecionado.sLinha = Trim(LinhaComboBox.Text)
                End If
                oSelecionado.sMaiorque = IIf(Trim(MaiorTextBox.Text) = "", "", Trim(MaiorTextBox.Text))
                oSelecionado.sMenorque = IIf(Trim(MenorTextBox.Text) = "", "", Trim(MenorTextBox.Text))

                'GROUPBOX : PRECOS & RANKINGS & SITUACAO ---------------------------------------------------------------------------------------------------------------------------------------------------------------------------

                oSelecionado.dPrecoate = IIf(Trim(PrecoateTextBox.Text) = "0,00", 0, Val(PrecoateTextBox.Text.Replace(",", ".")))
                oSelecionado.dPrecode = IIf(Trim(PrecodeTextBox.Text) = "0,00", 0, Val(PrecodeTextBox.Text.Replace(",", ".")))
                ' A blank ranking bound stores 0; non-numeric text makes Convert.ToInt32 throw
                ' into the Catch block.
                If Trim(RankingAteTextBox.Text) = String.Empty Then
                    oSelecionado.iRankingqtdate = 0
                Else
                    oSelecionado.iRankingqtdate = Convert.ToInt32(RankingAteTextBox.Text)
                End If
                If Trim(RankingdeTextBox.Text) = String.Empty Then
                    oSelecionado.iRankingqtdde = 0
                Else
                    oSelecionado.iRankingqtdde = Convert.ToInt32(RankingdeTextBox.Text)
                End If
                oSelecionado.dRankingvalorate = Val(ValorateTextBox.Text.Replace(",", "."))
                oSelecionado.dRankingvalorde = Val(ValordeTextBox.Text.Replace(",", "."))
                oSelecionado.sSituacao = ProPublicas.GetCodTab(SituacaoComboBox.Text, "Situacao", String.Empty, Nothing)
                ' Only the exact texts "INATIVO" and "ATIVO" map to the status codes "E" and "A";
                ' anything else, blank included, stores an empty string.
                If StatusComboBox.Text = "INATIVO" Then
                    oSelecionado.sStatus = "E"
                ElseIf StatusComboBox.Text = "ATIVO" Then
                    oSelecionado.sStatus = "A"
                Else
                    oSelecionado.sStatus = String.Empty
                End If
                oSelecionado.sTipo = ProPublicas.GetCodTab(TipoComboBox.Text, "Tipo", String.Empty, Nothing)
                oSelecionado.sTributacao = ProPublicas.GetCodTab(TributacaoComboBox.Text, "Tributacao", String.Empty, Nothing)
                ' The tax percentage is kept as the raw text, such as "12,00", with "0,00" treated
                ' as empty.
                oSelecionado.sTributacaoporcentagen = IIf(TributacaoTextBox.Text = "0,00", String.Empty, TributacaoTextBox.Text)
                oSelecionado.dValoripi = IIf(Trim(ValorIpiTextBox.Text) = "0,00", 0, Val(ValorIpiTextBox.Text.Replace(",", ".")))
                oSelecionado.sVencimento = IIf(Trim(VencimentoMaskedTextBox.Text.Replace("/", "").Trim) = "", "", _oData.CToS(VencimentoMaskedTextBox.Text))
                oSelecionado.dMin = Val(MinimoTextBox.Text.Replace(",", "."))

                ' The promotion row is copied only when its cod_promocao is not blank, and it is
                ' then cleared, so a later confirm does not carry the same promotion again.
                If drPromo IsNot Nothing AndAlso Trim(drPromo("cod_promocao").ToString) <> String.Empty Then
                    oSelecionado.sCodPromo = drPromo("cod_promocao")
                    oSelecionado.sTipoPromo = drPromo("FLAG_TABELA").ToString()
                    drPromo = Nothing
                End If

                ' bVenda and bOrcamento are only ever set to True in this handler; the Else
                ' branches change only the "S"/"N" strings that are written to the row.
                If VendasRadioButton.Checked Then
                    oSelecionado.bVenda = True
                    sVdas = "S"
                Else
                    sVdas = "N"
                End If

                If OrcamentosRadioButton.Checked Then
                    oSelecionado.bOrcamento = True
                    sOrc = "S"
                Else
                    sOrc = "N"
                End If

                ' When neither radio button is checked but a sales start or end date was entered,
                ' the selection is treated as sales: bVenda becomes True and the row gets "S" in
                ' FLG_VENDAS.
                If oSelecionado.bVenda = False AndAlso oSelecionado.bOrcamento = False Then
                    If (oSelecionado.sVendade IsNot Nothing AndAlso oSelecionado.sVendade <> String.Empty) OrElse (oSelecionado.sVendaate IsNot Nothing AndAlso oSelecionado.sVendaate <> String.Empty) Then
                        oSelecionado.bVenda = True
                        sVdas = "S"
                    End If
                End If

                ' _sDtNovo is recorded only while the checkbox is ticked; otherwise sDtNovo keeps
                ' its earlier value.
                If NovoCheckBox.Checked Then
                    oSelecionado.sDtNovo = _sDtNovo
                End If

                ' bNada is True when VerificaTela rejects the selection, and that skips adding the
                ' row below.
                bNada = Not VerificaTela(oSelecionado)

                'COMO VALIDA A TELA O DEFAULT (0) E DEIXA EM BRANCO, PARA TABELA O ZERO APARECE NA PERGUNTA. Então aqui forço colocar UM.
                If sTipo = "A" AndAlso oSelecionado.dDias = 0 Then
                    oSelecionado.dDias = 1
                End If

                ' Rows.Add fills columns by position, so these 48 values must stay in the same
                ' order as the 48 columns created in Construcao. Adding, removing or reordering
                ' one value without doing the same there shifts every later field into the wrong
                ' column.
                If bNada = False Then
                    Construcao()
                    dtSel.Rows.Add(oSelecionado.dDias,
                                   oSelecionado.sEstDe,
                                   oSelecionado.sEstAte,
                                   oSelecionado.dPrecode,
                                   oSelecionado.dPrecoate,
                                   oSelecionado.dEmb,
                                   oSelecionado.dMin,
                                   oSelecionado.dValoripi,
                                   oSelecionado.cCurva,
                                   oSelecionado.sDescricaode,
                                   oSelecionado.sDescricaoate,
                                   oSelecionado.sSubstancia,
                                   oSelecionado.sFabricante,
                                   oSelecionado.sFornecedor,
                                   oSelecionado.sLinha,
                                   oSelecionado.sAtributo1,
                                   oSelecionado.sAtributo2,
                                   oSelecionado.sCurvaqtd,
                                   oSelecionado.sCurvavalor,
                                   oSelecionado.sKit,
                                   oSelecionado.sTipo,
                                   oSelecionado.sEndereco,
                                   oSelecionado.sGrupo,
                                   oSelecionado.sClassificacao,
                                   oSelecionado.sTributacao,
                                   oSelecionado.sTributacaoporcentagen,
                                   oSelecionado.sSituacao,
                                   oSelecionado.sStatus,
                                   oSelecionado.sVencimento,
                                   oSelecionado.iRankingqtdde,
                                   oSelecionado.iRankingqtdate,
                                   oSelecionado.dRankingvalorde,
                                   oSelecionado.dRankingvalorate,
                                   oSelecionado.sMenorque,
                                   oSelecionado.sMaiorque,
                                   oSelecionado.sDataprecode,
                                   oSelecionado.sDataprecoate,
                                   ProPublicas.sCodLoja,
                                   oSelecionado.sVendade,
                                   oSelecionado.sVendaate,
                                   oSelecionado.sCodPromo,
                                   oSelecionado.iDiasNVda,
                                   oSelecionado.iDiasNCpa,
                                   oSelecionado.sPbm,
                                   oSelecionado.sTipoPromo,
                                   sVdas,
                                   sOrc,
                                   oSelecionado.sDtNovo)
                End If
                ' bF12 is set and the form closes whether or not a row was added, so FormClosing
                ' does not treat this close as a close by the X button.
                bF12 = True
                Me.Close()
                ' Re-enabling here leaves the button in the same enabled state as every other exit
                ' path.
                F12Button.Enabled = True
            End If

        Catch ex As Exception
            ' Any exception in the steps above, such as a failed numeric conversion, ends up here:
            ' the form stays open, bF12 is not set and the button is usable again.
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F12Button.Enabled = True
        End Try

    End Sub
    ''' <summary>
    ''' Defines the dtSel schema only while the table has no columns, so calling it before every
    ''' Rows.Add is harmless. The columns are added without a type, which makes each one a String
    ''' column, so numbers and dates are stored as text in the row.
    ''' </summary>
    Private Sub Construcao()
        Try
            ' Checking the column count instead of a flag means a table that already has a schema
            ' is never given duplicate column names, which Columns.Add would reject.
            If dtSel.Columns.Count = 0 Then
                dtSel.Columns.Add("NRO_DIA")
                dtSel.Columns.Add("ESTOQUE_DE")
                dtSel.Columns.Add("ESTOQUE_ATE")
                dtSel.Columns.Add("PRECO_DE")
                dtSel.Columns.Add("PRECO_ATE")
                dtSel.Columns.Add("QTA_EMBALAGEM")
                dtSel.Columns.Add("ESTOQUE_MINIMO")
                dtSel.Columns.Add("VALOR_IPI")
                dtSel.Columns.Add("CURVA")
                dtSel.Columns.Add("DESCRICAO_DE")
                dtSel.Columns.Add("DESCRICAO_ATE")
                dtSel.Columns.Add("COD_SUBSTANCIA")
                dtSel.Columns.Add("COD_FABRICANTE")
                dtSel.Columns.Add("COD_FORNECEDOR")
                dtSel.Columns.Add("COD_LINHA")
                dtSel.Columns.Add("COD_ATRIBUTO_1")
                dtSel.Columns.Add("COD_ATRIBUTO_2")
                dtSel.Columns.Add("CURVA_ABCQ")
                dtSel.Columns.Add("CURVA_ABCV")
                dtSel.Columns.Add("FLAG_KIT")
                dtSel.Columns.Add("COD_TIPO_PRODUTO")
                dtSel.Columns.Add("COD_ENDERECO_PRODUTO")
                dtSel.Columns.Add("COD_GRUPO_PRODUTO")
                dtSel.Columns.Add("COD_CLASSIFICACAO")
                dtSel.Columns.Add("COD_TRIBUTACAO")
                dtSel.Columns.Add("PER_TRIBUTACAO")
                dtSel.Columns.Add("COD_SITUACAO")
                dtSel.Columns.Add("FLAG_STATUS")
                dtSel.Columns.Add("DTA_VENCIMENTO")
                dtSel.Columns.Add("RANKING_QDE")
                dtSel.Columns.Add("RANKING_QATE")
                dtSel.Columns.Add("RANKING_VDE")
                dtSel.Columns.Add("RANKING_VATE")
                dtSel.Columns.Add("MENOR_QUE")
                dtSel.Columns.Add("MAIOR_QUE")
                dtSel.Columns.Add("DTA_PRECODE")
                dtSel.Columns.Add("DTA_PRECOATE")
                dtSel.Columns.Add("COD_LOJA")
                dtSel.Columns.Add("VENDA_DE")
                dtSel.Columns.Add("VENDA_ATE")
                dtSel.Columns.Add("COD_PROMOCAO")
                dtSel.Columns.Add("NRO_DIASVDA")
                dtSel.Columns.Add("NRO_DIASCPA")
                dtSel.Columns.Add("COD_PBM")
                dtSel.Columns.Add("FLAG_TABELA")
                dtSel.Columns.Add("FLG_VENDAS")
                dtSel.Columns.Add("FLG_ORCAMENTOS")
                dtSel.Columns.Add("DTA_CADASTRO")
            End If

        Catch ex As Exception
            ' A failure while building the schema is only reported; the caller still goes on to
            ' Rows.Add.
            MessageBox.Show(Me, ex.Message, "Erro Construcao", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Runs on every close, including the Me.Close at the end of the F12 handler, and never cancels
    ''' the close.
    ''' </summary>
    Private Sub FrmSel001_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only a close that did not come from F12 or F6, and did not already set Sair, marks Sair
        ' as True.
        If bF12 = False AndAlso bF6 = False AndAlso Sair = False Then 'usuário apertou "X" diretamente, sem usar F6 ou F12
            Sair = True
        End If
    End Sub
    Private Sub FormSel001_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

End Class
