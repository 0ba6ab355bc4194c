' Turns sales checkout data into batched SQL command text and handles two form interactions.
' StringLote builds update statements for product lots. StringQuitacao builds a settled financial
' title plus one cash movement per payment, and merges card payments into a single movement. Both
' return one concatenated string of commands and run none of them. Valor checks the price typed
' for the current product and then moves focus. VerificaAbandono decides whether an open sale may
' be dropped.
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares
Imports Almevik
Imports Almevik.ClassEstrutura
Imports TorneRia
Imports Integracao
Imports ClassNota
Imports Conexao.DaoAdo
Imports PBM
Imports clsBarrasQrCode
Imports Administracao
Imports GeraPaf
Imports System.Data.SqlClient

Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns concatenated lot update statements for a quantity moving in ("E") or out of stock.
    ''' Because strlote is ByRef, the caller gets back the fields of the last lot the loop visited.
    ''' </summary>
    Private Function StringLote(ByVal dQtdPed As Decimal, ByRef strlote As TB_LOTE, ByVal sOperacao As String, ByVal sSeqControle As String) As String
        Dim oComando As New GenericCommand
        Dim dt As New DataTable
        Dim dQuantidade As Decimal = dQtdPed

        Try
            StringLote = String.Empty
            oComando.Connection = _oComandoLocal.Connection
            ' The lots come from a query built from the incoming strlote and the company's billing
            ' date. Their order sets which lots are consumed first on an exit.
            oComando.CommandText = ComandoClass.SelectLote(strlote, _oData.DToS(CDate(drEmpresa.Item("DTA_FATURAMENTO"))))

            ' A failed read or an empty result leaves the function returning an empty string.
            If _oAdo.GenericReadSql(dt, oComando, "TB_LOTE") AndAlso dt.Rows.Count > 0 Then
                For nI As Int32 = 0 To dt.Rows.Count - 1
                    If dQuantidade > 0 Then
                        ' The lot is reset on every row, so no field from an earlier lot carries
                        ' over into the next statement.
                        strlote = Nothing
                        strlote.sCOD_LOJA = sCodLoja
                        strlote.sDTA_FABRICACAO = _oData.DToS(CDate(dt.Rows(nI)("DTA_FABRICACAO")))
                        strlote.sDTA_VENCIMENTO = _oData.DToS(CDate(dt.Rows(nI)("DTA_VENCIMENTO")))
                        strlote.sNRO_LOTE = CStr(dt.Rows(nI)("NRO_LOTE"))
                        strlote.sCOD_PRODUTO = CStr(dt.Rows(nI)("COD_PRODUTO"))
                        strlote.sNRO_MOVIMENTACAO = CStr(dt.Rows(nI)("NRO_MOVIMENTACAO"))
                        strlote.sDTA_MOVIMENTACAO = _oData.DToST(CDate(dt.Rows(nI)("DTA_MOVIMENTACAO")), False)
                        ' An entry puts the whole requested quantity on the first lot returned and
                        ' writes no other statement.
                        If sOperacao = "E" Then
                            StringLote &= ComandoClass.UpdateLoteEntrada(dQuantidade, strlote, sSeqControle)
                            Exit For
                        Else
                            ' An exit walks the lots in query order and subtracts each lot's
                            ' quantity until nothing remains. A used-up lot gets its own quantity;
                            ' the last lot gets the amount still outstanding. With 10 requested and
                            ' lots of 4 and 8, the first statement gets 4, the second gets 6, and
                            ' the loop stops.
                            If dt.Rows(nI)("QTA_LOTE") <= dQuantidade Then
                                dQuantidade -= (dt.Rows(nI)("QTA_LOTE"))
                                StringLote &= ComandoClass.UpdateLoteSaida(CDec(dt.Rows(nI)("QTA_LOTE")), strlote)
                                If dQuantidade > 0 Then
                                    Continue For
                                Else
                                    Exit For
                                End If
                            Else
                                StringLote &= ComandoClass.UpdateLoteSaida(dQuantidade, strlote)
                                Exit For
                            End If
                        End If
                    Else
                        ' A requested quantity of zero or less writes no statement.
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            ' Any error discards the statements built so far, so the caller never gets a partial
            ' set of lot updates.
            StringLote = String.Empty
            MessageBox.Show(Me, ex.Message, "Erro StringLote", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Builds the commands that settle a title: one title statement, then one cash movement per
    ''' payment row. dDesc is added on top of the title's own discount.
    ''' </summary>
    Private Function StringQuitacao(ByVal dtPagamento As DataTable, Optional ByVal dDesc As Decimal = 0) As String
        Dim oMov As New TB_CAIXA
        Dim oTituloFinanceiro As New TB_TITULO_FINANCEIRO
        Dim dValorPago As Decimal = 0
        Dim drConsumidor As DataRow()
        Dim bVezCartao As Boolean = False

        Try
            StringQuitacao = String.Empty
            With oTituloFinanceiro
                .sCOD_CAIXA = _drCaixa.Item("COD_USUARIO_SISTEMA")
                .sCOD_ESTADO_TITULO = "T"
                .sCOD_RELACIONADO = oTitulo.codCliente
                .sCOD_LOJA = oTitulo.codLojaGeracao
                .sDSC_OBSERVACAO = oTitulo.observacao
                ' Emission and payment stamps join the billing date with the time read from the
                ' database connection, not from the local clock.
                .sDTA_EMISSAO = _oData.DToS(CDate(drEmpresa.Item("DTA_FATURAMENTO"))) + " " + _oData.DToHS(Conexao.Util.PegaData(_oComandoLocal.Connection))
                .sDTA_TITULO_FINANCEIRO = oTitulo.dtaGeracao
                .sDTA_VENCIMENTO = oTitulo.dtaVenc
                .sDTA_PAGAMENTO = _oData.DToS(CDate(drEmpresa.Item("DTA_FATURAMENTO"))) + " " + _oData.DToHS(Conexao.Util.PegaData(_oComandoLocal.Connection))
                .sFLG_CTA = "R"
                .sFLG_PAGAMENTO = "N"
                .sFLG_TITULO_FINANCEIRO = "C"
                .sNRO_TITULO_FINANCEIRO = CStr(oTitulo.nroTitulo)
                .sSTS_TITULO_FINANCEIRO = "Q"
                .dVLR_ACRESCIMO = oTitulo.ValorAcrescimo
                .dVLR_DESCONTO = oTitulo.ValorDesconto + dDesc
                .dVLR_ENCARGOS = oTitulo.valorEncargo
                .dVLR_JUROS = oTitulo.ValorJuros
                .dVLR_PAGAMENTO = oTitulo.valorPgt
                .dVLR_TITULO = oTitulo.valorPgt
                .iIDE_SEQFIS = 1
                .iNRO_PARCELA_ATUAL = 1
                ' VerBancos decides whether the title is inserted as new or updated in place. The
                ' fields are the same either way.
                If Not VerBancos() Then
                    StringQuitacao &= ComandoClass.InsertTituloFinanceiro(oTituloFinanceiro, 1)
                Else
                    StringQuitacao &= ComandoClass.UpdateTituloFinanceiro(oTituloFinanceiro)
                End If
            End With

            For nI As Int32 = 0 To dtPagamento.Rows.Count - 1

                If dtPagamento.Rows(nI).Item("COD_MEIO_PAGAMENTO") = MeioPagamentoSeven.Cartao Then ' Se for Cartao
                    ' All rows with payment code '3' are gathered here, whatever card row started
                    ' the pass.
                    drConsumidor = dtPagamento.Select("COD_MEIO_PAGAMENTO='3'")
                    ' Only the first card row writes a movement. Later card rows are skipped, and
                    ' so is a card row when no code '3' rows exist.
                    If bVezCartao OrElse drConsumidor.Count <= 0 Then
                        Continue For
                    End If

                    dValorPago = 0
                    For nK As Int32 = 0 To drConsumidor.Count - 1
                        dValorPago += Convert.ToDecimal(drConsumidor(nK).Item("VLR_PAGAMENTO"))
                    Next

                    ' Example: card rows of 50 and 30 produce one movement of 80 on the first card
                    ' row and none on the second.
                    bVezCartao = True
                Else
                    dValorPago = Convert.ToDecimal(dtPagamento.Rows(nI).Item("VLR_PAGAMENTO"))
                End If

                With oMov
                    .sCOD_CAIXA = _drCaixa.Item("COD_USUARIO_SISTEMA")
                    .sCOD_CLIENTE = oTitulo.codCliente
                    If dtPagamento.Rows(nI).Item("COD_MEIO_PAGAMENTO") = MeioPagamentoSeven.Cartao Then ' Se for Cartao
                        ' Card movements take their related party from the first collected code
                        ' '3' row. Other means use the title's consumer with no flag.
                        .sCOD_RELACIONADO = drConsumidor(0).Item("COD_RELACIONADO").ToString.Trim
                        .sFLG_RELACIONADO = drConsumidor(0).Item("FLG_RELACIONADO").ToString.Trim
                    Else
                        .sCOD_RELACIONADO = oTitulo.CodConsumidor.ToString
                        .sFLG_RELACIONADO = Nothing
                    End If
                    .sCOD_LOJA = sCodLoja
                    .sCOD_MEIO_PAGAMENTO = dtPagamento.Rows(nI).Item("COD_MEIO_PAGAMENTO")
                    .sDSC_MOVCAIXA = "Quitação"
                    .sDTA_HRA_MOVCAIXA = _oData.DToS(CDate(drEmpresa.Item("DTA_FATURAMENTO"))) + " " + _oData.DToHS(Conexao.Util.PegaData(_oComandoLocal.Connection))
                    .sDTA_HRA_VENDA = oTitulo.dtaGeracao
                    .sNRO_MOVCAIXA = CStr(oTitulo.nroTitulo)
                    .sTIPO_MOVCAIXA = "Q"
                    ' The paid amount is rounded to the configured number of value decimals before
                    ' it is stored.
                    .dVLR_MOVCAIXA = objAUX.FormatDec(CStr(dValorPago), iCasasVlr)
                End With
                ' The same movement object is refilled on each pass. Its command text is appended
                ' before the next row overwrites it.
                StringQuitacao &= ComandoClass.InsertMovimentacaoCaixa(oMov)
            Next

            Return StringQuitacao
        Catch ex As Exception
            ' Errors are rethrown with the method name added, so the caller decides how to report
            ' them.
            Throw New Exception("Erro StringQuitacao" & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Checks the price typed for the current product. On success it either turns the difference
    ''' into a percent discount or saves the new price, then moves focus.
    ''' </summary>
    Private Sub Valor()
        Dim dDesconto As Decimal
        Try
            ' Nothing happens while the F9 button has focus, or when no product row is loaded or
            ' the product box is empty.
            If Not F9Button.Focused AndAlso Not _drProd Is Nothing AndAlso ProdutoTextBox.Text.Trim <> String.Empty Then
                If Not IsNumeric(ValorTextBox.Text) OrElse Convert.ToDecimal(ValorTextBox.Text) <= 0 Then
                    MessageBox.Show(Me, "Valor Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ValorTextBox.Select()
                ElseIf Convert.ToDecimal(ValorTextBox.Text) > _dValorConfig Then

                    ' A price above the configured limit is replaced by the limit, and focus stays
                    ' on the price field for another try.
                    ValorTextBox.Enabled = True
                    ValorTextBox.Text = objAUX.FormatDec(_dValorConfig, ProPublicas.iCasasVlr)
                    ValorTextBox.Select()
                Else
                    ValorTextBox.Text = objAUX.FormatDec(ValorTextBox.Text, iCasasVlr)
                    If _drProd IsNot Nothing Then
                        If _sAlteraValorInf <> "A" Then
                            ' Unless the setting is "A", the typed price is compared with the
                            ' product's sale price to get a discount. With "A" the typed price is
                            ' always accepted as is.
                            FuncoesClass.VerificaValor(CDec(_drProd.Item("VALOR_VENDA")), Convert.ToDecimal(ValorTextBox.Text), dDesconto)
                        Else
                            dDesconto = 0
                        End If

                        ' A positive discount goes into the percent box with two decimals, and the
                        ' price box goes back to the list price. The product's price is left
                        ' unchanged.
                        If dDesconto > 0 Then
                            PerDescTextBox.Text = objAUX.FormatDec(dDesconto, 2)
                            ValorTextBox.Text = objAUX.FormatDec(_drProd.Item("VALOR_VENDA"), iCasasVlr)
                        Else
                            ' With no discount, the typed price overwrites the product row's sale
                            ' price, so later steps use it.
                            _drProd.Item("VALOR_VENDA") = Convert.ToDecimal(ValorTextBox.Text)
                        End If

                        ' Focus moves to the discount field when it can be edited. Otherwise the
                        ' product is committed at once through PreencheProduto.
                        If PerDescTextBox.Enabled Then
                            PerDescTextBox.Focus()
                            PerDescTextBox.SelectAll()
                            PerDescTextBox.Select()
                        Else
                            ProdutoTextBox.Focus()
                            ProdutoTextBox.Select()
                            ProdutoTextBox.SelectAll()
                            PreencheProduto()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro Valor" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the sale may be abandoned. A sale with no items in the grid is always
    ''' abandonable without asking.
    ''' </summary>
    Private Function VerificaAbandono()
        Dim bRet As Boolean = True

        Try
            '-------------------------------------------------------------------------------------
            ' Se alterou algo ja na tela
            '-------------------------------------------------------------------------------------
            If ProdutoDataGridView.Rows.Count > 0 Then
                '-------------------------------------------------
                ' Verificação de Permissão para fazer Abandono
                '-------------------------------------------------
                If FuncoesClass.AutorizaAbandono(True, Trim(_drCaixa.Item("COD_USUARIO_SISTEMA").ToString), _oComandoLocal, Trim(NroVendaTextBox.Text)) Then
                    ' The confirmation defaults to No, so pressing Enter keeps the sale.
                    If MessageBox.Show(Me, "Abandona Venda ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                        bRet = False
                    Else
                        bRet = True
                        ' The F3 total flag is cleared on confirmation and on refusal of
                        ' permission, but kept when the user answers No.
                        _bF3Soma = False
                    End If
                Else
                    MessageBox.Show(Me, "Usuário não tem Permissão para Abandonar Venda !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    bRet = False
                    _bF3Soma = False
                End If
            End If

            Return bRet
        Catch ex As Exception
            Throw New Exception("Erro VerificaAbandono" & vbCrLf & ex.Message)
        End Try
    End Function

End Class
