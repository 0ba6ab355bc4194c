' Turns the filters typed on this selection screen into rows of the `dtSel` table and lets the
' user leave the screen. The F8 handler runs `Construcao` first, checks the day counts and the
' minimum, and copies every field into a `PadraoSelecao` object. Combo texts become table codes,
' dates go through `_oData`, and numbers go through `Val`. If `VerificaTela` accepts the object,
' one row is appended, and `LimpaTela` then readies the screen for the next entry. Form-level
' state read or changed here includes `sTipo`, `sCodFab`, `drPromo`, `dtSel` and `Sair`, and F9
' closes the form.
Imports System.Data.SqlClient
Imports Apoio
Imports Auxiliares.Data
Imports Conexao
Imports Constantes
Imports Auxiliares


Partial Public Class FrmSel001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one selection row from the screen. F8 stays disabled while it works and is re-enabled
    ''' on every way out: the three validation returns, the normal end and the Catch block.
    ''' </summary>
    Private Sub F8Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles F8Button.Click

        Dim oSalvando As New Almevik.ProPublicas.PadraoSelecao
        Dim vendas As String = New String(String.Empty)
        Dim Orcamentos As String = New String(String.Empty)
        Try
            ' When the button is already disabled the click does nothing, so a repeated click
            ' while a row is being built has no effect.
            If F8Button.Enabled = True Then

                ' Moving focus to the button makes the previously focused control lose focus
                ' before any field is read.
                F8Button.Select()

                F8Button.Enabled = False

                Construcao()

                ' The day count is required only when its label is shown and `sTipo` is "T" or
                ' "I"; otherwise `iDiasNVda` is left untouched.
                If MsgNDiasLabel.Visible = True Then
                    If sTipo = "T" Or sTipo = "I" Then
                        ' `OrElse` keeps empty text away from the numeric comparison. Text such as
                        ' "0" or "-3" is rejected and "15" passes, while non-numeric text throws
                        ' and ends up in the Catch block.
                        If DiasNVdaTextBox.Text = String.Empty OrElse DiasNVdaTextBox.Text <= 0 Then
                            MessageBox.Show(Me, "Verifique a Informação 'Dias Não Vendidos' !", _
                                "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            DiasNVdaTextBox.Select()
                            F8Button.Enabled = True
                            Return
                        End If
                        oSalvando.iDiasNVda = Convert.ToInt32(DiasNVdaTextBox.Text)
                    End If
                End If

                ' Same rule as the unsold-days check, applied to the unpurchased-days field and
                ' `iDiasNCpa`.
                If MsgNCpaDiasLabel.Visible = True Then
                    If sTipo = "T" Or sTipo = "I" Then
                        If DiasCpaTextBox.Text = String.Empty OrElse DiasCpaTextBox.Text <= 0 Then
                            MessageBox.Show(Me, "Verifique a Informação 'Dias Não Comprados' !", _
                                "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            DiasCpaTextBox.Select()
                            F8Button.Enabled = True
                            Return
                        End If
                        oSalvando.iDiasNCpa = Convert.ToInt32(DiasCpaTextBox.Text)
                    End If
                End If

                ' A blank minimum is filled with "100" before `VerificaMinimo` runs, so an empty
                ' box never blocks the row.
                If MinimoTextBox.Text = String.Empty Then
                    MinimoTextBox.Text = "100"
                End If

                ' `VerificaMinimo` receives `dDias`. When it returns False, the minimum text is
                ' selected so the user can retype it, and no row is added.
                If VerificaMinimo(oSalvando.dDias) = False Then
                    MinimoTextBox.Select()
                    MinimoTextBox.SelectAll()
                    F8Button.Enabled = True
                    Return
                End If

                ' `Val` always reads a period as the decimal point, so commas are swapped first:
                ' "12,5" becomes "12.5" and gives 12.5. Empty text gives 0.
                oSalvando.dEmb = Val(EmbalagemTextBox.Text.Replace(",", "."))
                oSalvando.dMin = Val(MinimoTextBox.Text.Replace(",", "."))

                ' An untouched masked box still holds its literal slashes, so they are removed and
                ' the rest trimmed to detect a blank date. The start gets 00:00:00 and the end
                ' 23:59:59 so the range covers whole days.
                If Trim(VendasMaskedTextBox.Text.Replace("/", "")) <> String.Empty Then
                    oSalvando.sVendade = _oData.CToST(VendasMaskedTextBox.Text & " 00:00:00")
                End If

                If Trim(AteMaskedTextBox.Text.Replace("/", "")) <> String.Empty Then
                    oSalvando.sVendaate = _oData.CToST(AteMaskedTextBox.Text & " 23:59:59")
                End If

                ' Each combo text is passed to `GetCodTab` together with its table name, and the
                ' returned value is what goes into the row.
                oSalvando.sAtributo1 = Almevik.ProPublicas.GetCodTab(Atributo1ComboBox.Text, "atributo1", String.Empty, Nothing)
                oSalvando.sAtributo2 = Almevik.ProPublicas.GetCodTab(Atributo2ComboBox.Text, "atributo2", String.Empty, Nothing)

                oSalvando.sClassificacao = Almevik.ProPublicas.GetCodTab(ClassificacaoComboBox.Text, "classificacao", String.Empty, Nothing)
                ' A blank curve stays String.Empty, and any other text is stored trimmed.
                oSalvando.sCurvaqtd = IIf(Trim(CurvaqtdeComboBox.Text) = "", String.Empty, Trim(CurvaqtdeComboBox.Text))
                oSalvando.sCurvavalor = IIf(Trim(CurvaValorComboBox.Text) = "", String.Empty, Trim(CurvaValorComboBox.Text))
                ' `IIf` evaluates both branches, so `CToS` is called even on a blank mask, but its
                ' result is kept only when the date has digits.
                oSalvando.sDataprecoate = IIf(Trim(DataAteMaskedTextBox.Text).Replace("/", "") = "", String.Empty, _oData.CToS(DataAteMaskedTextBox.Text))
                oSalvando.sDataprecode = IIf(Trim(DatadeMaskedTextBox.Text).Replace("/", "") = "", String.Empty, _oData.CToS(DatadeMaskedTextBox.Text))
                oSalvando.sDescricaoate = IIf(Trim(descricaoateTextBox.Text) = "", String.Empty, Trim(descricaoateTextBox.Text))
                oSalvando.sDescricaode = IIf(Trim(DescricaodeTextBox.Text) = "", String.Empty, Trim(DescricaodeTextBox.Text))
                oSalvando.sSubstancia = IIf(Trim(SubstanciaTextBox.Text) = "", String.Empty, Trim(SubstanciaTextBox.Text))
                oSalvando.sEndereco = Almevik.ProPublicas.GetCodTab(EnderecoComboBox.Text, "endereco", String.Empty, Nothing)
                ' The stock range is stored as text with the comma turned into a period, not
                ' parsed into a number.
                oSalvando.sEstAte = EstoqueateTextBox.Text.Replace(",", ".")
                oSalvando.sEstDe = EstoquedeTextBox.Text.Replace(",", ".")
                ' The box only decides whether a manufacturer filter exists; the value stored is
                ' `sCodFab`, not the box text.
                oSalvando.sFabricante = IIf(Trim(FabricanteTextBox.Text) = "", String.Empty, Trim(sCodFab))
                oSalvando.sGrupo = Almevik.ProPublicas.GetCodTab(GrupoComboBox.Text, "grupo", String.Empty, Nothing)
                ' Only the exact text "SIM" yields "S"; any other choice leaves the kit filter
                ' empty.
                oSalvando.sKit = IIf(Trim(KitComboBox.Text) = "SIM", "S", String.Empty)
                oSalvando.sLinha = Almevik.ProPublicas.GetCodTab(LinhaComboBox.Text, "linha", String.Empty, Nothing)
                oSalvando.sMaiorque = IIf(Trim(MaiorTextBox.Text) = "", String.Empty, Trim(MaiorTextBox.Text))
                oSalvando.sMenorque = IIf(Trim(MenorTextBox.Text) = "", String.Empty, Trim(MenorTextBox.Text))
                oSalvando.dPrecoate = Val(PrecoateTextBox.Text.Replace(",", "."))
                oSalvando.dPrecode = Val(PrecodeTextBox.Text.Replace(",", "."))
                ' A blank ranking becomes 0. Non-integer text makes `Convert.ToInt32` throw, and
                ' the Catch block handles it.
                If RankingdeTextBox.Text.Trim = String.Empty Then
                    oSalvando.iRankingqtdde = 0
                Else
                    oSalvando.iRankingqtdde = Convert.ToInt32(RankingdeTextBox.Text)
                End If
                If RankingAteTextBox.Text.Trim = String.Empty Then
                    oSalvando.iRankingqtdate = 0
                Else
                    oSalvando.iRankingqtdate = Convert.ToInt32(RankingAteTextBox.Text)
                End If
                oSalvando.dRankingvalorate = Val(ValorateTextBox.Text.Replace(",", "."))
                oSalvando.dRankingvalorde = Val(ValordeTextBox.Text.Replace(",", "."))
                oSalvando.sSituacao = Almevik.ProPublicas.GetCodTab(SituacaoComboBox.Text, "Situacao", String.Empty, Nothing)
                ' These two fields are filled from the same date boxes as `sDataprecode` and
                ' `sDataprecoate`, so each pair holds identical values.
                oSalvando.sPrecode = IIf(Trim(DatadeMaskedTextBox.Text).Replace("/", "") = "", String.Empty, _oData.CToS(DatadeMaskedTextBox.Text))
                oSalvando.sPrecoate = IIf(Trim(DataAteMaskedTextBox.Text).Replace("/", "") = "", String.Empty, _oData.CToS(DataAteMaskedTextBox.Text))
                'Status
                If StatusComboBox.Text = "INATIVO" Then
                    ' "INATIVO" maps to "E" and "ATIVO" to "A"; any other text, including blank,
                    ' leaves the status empty.
                    oSalvando.sStatus = "E"
                ElseIf StatusComboBox.Text = "ATIVO" Then
                    oSalvando.sStatus = "A"
                Else
                    oSalvando.sStatus = String.Empty
                End If
                oSalvando.sTipo = Almevik.ProPublicas.GetCodTab(TipoComboBox.Text, "Tipo", String.Empty, Nothing)

                oSalvando.sTributacao = Almevik.ProPublicas.GetCodTab(TributacaoComboBox.Text, "Tributacao", String.Empty, Nothing)
                ' "0,00" counts as no percentage. Any other text is kept exactly as typed, comma
                ' included.
                oSalvando.sTributacaoporcentagen = IIf(TributacaoTextBox.Text = "0,00", String.Empty, TributacaoTextBox.Text)

                oSalvando.dValoripi = Val(ValorIpiTextBox.Text.Replace(",", "."))

                oSalvando.sVencimento = IIf(Trim(VencimentoMaskedTextBox.Text.Replace("/", "").Trim()) = "", String.Empty, _oData.CToS(VencimentoMaskedTextBox.Text))
                ' The chosen promotion is consumed by this row. Clearing `drPromo` keeps the next
                ' row from inheriting it unless a promotion is picked again.
                If drPromo IsNot Nothing AndAlso Trim(drPromo.Item("cod_promocao").ToString()) <> String.Empty Then
                    oSalvando.sCodPromo = drPromo("cod_promocao")
                    oSalvando.sTipoPromo = drPromo("FLAG_TABELA").ToString
                    drPromo = Nothing
                End If
                ' campos para o relatorio: vendas /orcamento
                If VendasRadioButton.Checked = True Then
                    ' `vendas` and `Orcamentos` become the last two columns as "S" or "N",
                    ' separate from the Boolean flags on the object.
                    oSalvando.bVenda = True
                    vendas = "S"
                Else
                    vendas = "N"
                End If
                If OrcamentosRadioButton.Checked Then
                    oSalvando.bOrcamento = True
                    Orcamentos = "S"
                Else
                    Orcamentos = "N"
                End If

                ' When the row has neither sales nor quotes marked but carries a sales start or
                ' end date, it is marked as sales.
                If oSalvando.bVenda = False AndAlso oSalvando.bOrcamento = False Then
                    ' `AndAlso` binds tighter than `OrElse`, so this reads as "start date set" or
                    ' "end date set". Either one alone is enough to mark the row as sales.
                    If oSalvando.sVendade IsNot Nothing AndAlso oSalvando.sVendade <> String.Empty OrElse _
                       oSalvando.sVendaate IsNot Nothing AndAlso oSalvando.sVendaate <> String.Empty Then
                        oSalvando.bVenda = True
                        vendas = "S"
                    End If
                End If
                ' When `VerificaTela` rejects the object, no row is added, but the screen is still
                ' cleared below.
                If VerificaTela(oSalvando) Then
                    ' `Rows.Add` fills columns by position, so this argument order must match the
                    ' column order of `dtSel`. `cCurva`, `sFornecedor` and `sPbm` are not assigned
                    ' in this handler and go in with whatever value the object already holds.
                    dtSel.Rows.Add(oSalvando.dDias, oSalvando.sEstDe, oSalvando.sEstAte, _
                                        oSalvando.dPrecode, oSalvando.dPrecoate, oSalvando.dEmb, _
                                        oSalvando.dMin, _
                                        oSalvando.dValoripi, oSalvando.cCurva, oSalvando.sDescricaode, _
                                        oSalvando.sDescricaoate, oSalvando.sSubstancia, oSalvando.sFabricante, _
                                        oSalvando.sFornecedor, oSalvando.sLinha, oSalvando.sAtributo1, _
                                        oSalvando.sAtributo2, oSalvando.sCurvaqtd, oSalvando.sCurvavalor, _
                                        oSalvando.sKit, oSalvando.sTipo, oSalvando.sEndereco, _
                                        oSalvando.sGrupo, oSalvando.sClassificacao, oSalvando.sTributacao, _
                                        oSalvando.sTributacaoporcentagen, oSalvando.sSituacao, oSalvando.sStatus, _
                                        oSalvando.sVencimento, oSalvando.iRankingqtdde, _
                                        oSalvando.iRankingqtdate, oSalvando.dRankingvalorde, oSalvando.dRankingvalorate, _
                                        oSalvando.sMenorque, oSalvando.sMaiorque, oSalvando.sDataprecode, _
                                        oSalvando.sDataprecoate, Almevik.ProPublicas.sCodLoja, oSalvando.sVendade, _
                                        oSalvando.sVendaate, oSalvando.sCodPromo, oSalvando.iDiasNVda, oSalvando.iDiasNCpa, _
                                        oSalvando.sPbm, oSalvando.sTipoPromo, vendas, Orcamentos)
                End If
                LimpaTela()
                ' Focus returns to the day field when it is editable; otherwise it goes to the
                ' description filter.
                If DiaTextBox.Enabled = True Then
                    DiaTextBox.Select()
                    DiaTextBox.SelectAll()
                Else
                    DescricaodeTextBox.Select()
                    descricaoateTextBox.SelectAll()
                End If
                F8Button.Enabled = True
            End If
        Catch ex As Exception
            ' Re-enabling here keeps the form usable after any failure while reading or converting
            ' fields.
            F8Button.Enabled = True

            MessageBox.Show(Me, ex.Message, "Erro F8button_Click", MessageBoxButtons.OK, _
                            MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Leaves the screen. It has the same disabled-button guard as F8.
    ''' </summary>
    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles F9Button.Click
        Try

            If F9Button.Enabled = True Then

                F9Button.Select()

                F9Button.Enabled = False

                ' The flag is raised before `Close`, so it already holds True while the form's
                ' closing events run.
                Sair = True

                Me.Close()

                ' If the close is cancelled and the form stays open, the button is usable again.
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, _
                            MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F9Button.Enabled = True

        End Try
    End Sub

End Class
