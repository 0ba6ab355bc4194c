' Generates SQL for a kit's component products and runs price and discount routines for the
' checkout form. It also resets or closes the screen and toggles the F6 mode. ProdutoKit reads a
' kit's components and scales each quantity by the quantity sold. It then concatenates
' item-movement inserts, plus lot and stock statements when stock deduction applies. ProdutoKit
' and Recalculo both reuse _oComandoLocal, replacing its CommandText before each read.
' StatusCamposF6 and Recomeca both rebuild the screen through IniciaTelaCheck(False, False).
Imports Conexao
Imports Auxiliares.Publicas
Imports Almevik
Imports Almevik.ClassEstrutura

Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

#Region "Rotinas Iniciais do Form"

    ''' <summary>
    ''' Returns the concatenated SQL for every usable component, or an empty string. The result is
    ''' also empty when the kit has no rows. iAux is ByRef, so the caller's item counter keeps
    ''' advancing across components.
    ''' </summary>
    Private Function ProdutoKit(ByVal sCodKit As String, ByVal dQtdVda As Decimal,
                            ByVal sOperacao As String, ByVal sEstado As String,
                            ByVal sCnpj As String, ByRef iAux As Integer) As String

        Dim sIFrom As String
        Dim dtRetorno As New DataTable
        Dim dtAux As New DataTable
        Dim dQtdMult As Decimal = 0
        Dim sSqlProd As String = New String(Chr(0), 0)
        Dim sCodProd As String = New String(Chr(0), 0)
        Dim strItemMovimentacao As New TB_ITENS_MOVIMENTACAO
        Dim stItemLote As New TB_LOTE

        Try
            sIFrom = String.Empty
            _oComandoLocal.CommandText = ComandoClass.SelectKit(sCodKit, ProPublicas.sCodLoja)

            If _oAdo.GenericReadSql(dtRetorno, _oComandoLocal, "TB_KIT") Then
                If dtRetorno.Rows.Count > 0 Then
                    For iIntCont As Int32 = 0 To dtRetorno.Rows.Count - 1
                        With dtRetorno.Rows(iIntCont)
                            ' Component quantity times quantity sold: QTA_PEDIDO 2 with dQtdVda 3
                            ' gives dQtdMult 6. Components whose product is zero or negative are
                            ' skipped at the next test.
                            dQtdMult = Convert.ToDecimal(.Item("QTA_PEDIDO")) * dQtdVda
                            sCodProd = .Item("COD_PRODUTO")

                            If dQtdMult > 0 Then
                                StringConexao.SelectSelecao(sSqlProd, ProPublicas.PadraoSelecao.PadraoTerminal, ProPublicas.sCodLoja, False,
                                                False, sCodProd, False, False, String.Empty, False)
                                ' The product query is whatever sSqlProd holds after the
                                ' SelectSelecao call above, filtered by this component's code.
                                _oComandoLocal.CommandText = sSqlProd
                                ' A fresh table for each component keeps an earlier product's rows
                                ' out of this read. Only the first row returned is used.
                                dtAux = New DataTable

                                If _oAdo.GenericReadSql(dtAux, _oComandoLocal, "TB_PRODUTO_BASICO") Then
                                    If dtAux.Rows.Count > 0 Then
                                        If (AlimentaStructItemKIT(strItemMovimentacao, dtAux.Rows(0), sOperacao, sEstado, sCnpj, dQtdMult)) Then
                                            stItemLote = New TB_LOTE
                                            With stItemLote
                                                .sCOD_LOJA = ProPublicas.sCodLoja
                                                .sCOD_PRODUTO = sCodProd
                                            End With

                                            ' Replacing Nothing with an empty string lets the
                                            ' ToUpper comparison below run without a null
                                            ' reference.
                                            If _strOrcamento.sFLG_BAIXA_ESTOQUE Is Nothing Then _strOrcamento.sFLG_BAIXA_ESTOQUE = String.Empty
                                            ' Lot text is added only for non-manual sales whose
                                            ' stock flag is not "N", compared case-insensitively.
                                            ' The "K" plus index key separates each component's
                                            ' lot statement.
                                            If Not _bManual AndAlso _strOrcamento.sFLG_BAIXA_ESTOQUE.ToString.ToUpper <> "N" Then
                                                sIFrom = sIFrom & StringLote(dQtdMult, stItemLote, sOperacao, "K" & CStr(iIntCont))
                                            End If
                                            ' The lot number is copied from stItemLote even when
                                            ' StringLote was skipped. In that case it keeps the
                                            ' value of the freshly created TB_LOTE.
                                            strItemMovimentacao.sNRO_LOTE = stItemLote.sNRO_LOTE
                                            sIFrom = sIFrom & ComandoClass.InsertItemMovimentacao(strItemMovimentacao, iAux)

                                            If _strOrcamento.sFLG_BAIXA_ESTOQUE Is Nothing Then _strOrcamento.sFLG_BAIXA_ESTOQUE = String.Empty
                                            If Not _bManual AndAlso _strOrcamento.sFLG_BAIXA_ESTOQUE.ToString.ToUpper <> "N" Then
                                                sIFrom = sIFrom & ComandoClass.UpdateEstoque(Convert.ToString(dQtdMult), sCodProd, sOperacao)
                                            End If

                                            ' The counter advances only after a component's insert
                                            ' has been appended.
                                            iAux += 1
                                        Else
                                            ' If one component cannot be filled, all SQL built so
                                            ' far is discarded, including earlier components.
                                            Return String.Empty
                                        End If
                                    End If
                                End If
                            End If
                        End With
                    Next
                End If
            End If
        Catch ex As Exception
            ' Errors are shown to the user, and the caller receives an empty string just as for a
            ' failed component.
            MessageBox.Show(Me, ex.Message, "Erro ProdutoKit", MessageBoxButtons.OK, MessageBoxIcon.Error)
            sIFrom = String.Empty
        End Try

        Return sIFrom
    End Function

    ''' <summary>
    ''' For each grid row, loads the row into a one-row table and passes it through the discount and
    ''' margin routines. It stops the whole pass at the first row that DescontoMargem rejects.
    ''' </summary>
    Private Sub Recalculo()
        Dim dPercPromo As Decimal = 0, dFatorPromoGeral As Decimal = 0
        Dim vlrVenda As Decimal = 0, vlrDesconto As Decimal = 0, vlrDescSobrePromo As Decimal = 0
        Dim dListaPreco As DataRow
        Dim sSqlDiverso As String = New String(Chr(0), 0)

        'Criterio desapareceu com a exclusao do TB_PADRAO_PRECO
        Dim sNumCriterio As String = New String(Chr(0), 0)
        Dim sNumCripro As String = New String(Chr(0), 0)
        Dim sCritTipoPermitido As String = String.Empty
        Dim drProd As DataRow
        Dim dsPreco As New DataTable
        Dim dVlrOriginal As Decimal = 0, dVlrTabela As Decimal = 0
        Dim bEhArredondamento As Boolean
        Dim bFlgEhArredondaPreco As Boolean = False
        Dim dPercDescontoAplicado As Decimal = 0

        Try

            ' Prepares the columns of dsPreco. The nine values added per row below must follow
            ' that column order.
            FuncoesClass.MontaDtProd(dsPreco)

            For iInt As Int32 = 0 To ProdutoDataGridView.RowCount - 1
                ' Clearing the table on every pass keeps Rows(0) pointing at the current grid row.
                dsPreco.Rows.Clear()

                With ProdutoDataGridView.Rows(iInt)
                    ' Takes fixed grid columns 2, 3, 58, 59, 55 and 56, then fills the remaining
                    ' fields with DBNull and two zeros.
                    dsPreco.Rows.Add(.Cells(2).Value, .Cells(3).Value, .Cells(58).Value, .Cells(59).Value,
                                     .Cells(55).Value, .Cells(56).Value, System.DBNull.Value, 0, 0)
                End With

                drProd = dsPreco.Rows(0)
                ' Reset on every row so a value from the previous row is never passed into
                ' PreencheDescontoItem.
                dVlrOriginal = 0
                FuncoesClass.PreencheDescontoItem(dVlrOriginal, dPercPromo, sSqlDiverso, drProd,
                                                  dListaPreco, dFatorPromoGeral, bFlgEhArredondaPreco, _EnumTipoDesconto,
                                                  TorneRia.publica.oCliDataRow, _drVendedor)

                ' A False result exits the sub immediately, so the rows after this one are not
                ' processed.
                If Not FuncoesClass.DescontoMargem(Me, False, _oComandoLocal, NroVendaTextBox.Text.Trim,
                                                  dVlrOriginal, _bDescCusto, _dDescMargem, _sDescLinha, drProd) Then Exit Sub

                ' The label is set only when the rounded-price flag is off. After the loop it
                ' shows the value for the last row that set it.
                If Not bFlgEhArredondaPreco Then
                    dPercDescontoAplicado = dVlrOriginal
                    PercPromoLabel.Text = objAUX.FormatDec(dPercDescontoAplicado, 2)
                End If

                ' Rounding applies unless the company row's flag is exactly "N".
                bEhArredondamento = drEmpresa("FLG_ARREDONDAMENTO").ToString <> "N"

                dVlrTabela = objAUX.FormatDec(dPercPromo * dFatorPromoGeral, ProPublicas.iCasasVlr)

                dVlrTabela = ProPublicas.Arredondar("V", dPercPromo, dFatorPromoGeral)

                vlrVenda = objAUX.FormatDec(_drProd("VALOR_VENDA"), ProPublicas.iCasasVlr)

                vlrDesconto = objAUX.FormatDec(dFatorPromoGeral * vlrVenda, 2, Not bEhArredondamento)
                vlrDesconto = ProPublicas.Arredondar("V", vlrVenda, dFatorPromoGeral)

                ' Difference between the discount value and the table value, kept to two decimals.
                vlrDescSobrePromo = objAUX.FormatDec(vlrDesconto - dVlrTabela, 2)

            Next
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Recalculo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Clears and rebuilds the checkout screen, then puts the cursor in the product box with its
    ''' text selected. Focus is set only when that box is enabled, because a disabled control cannot
    ''' take it.
    ''' </summary>
    Private Sub Recomeca()
        Try
            EncerraTelaCheck(False)
            IniciaTelaCheck(False, False)

            If ProdutoTextBox.Enabled Then
                ProdutoTextBox.Focus()
                ProdutoTextBox.Select()
                ProdutoTextBox.SelectAll()
            End If
        Catch ex As Exception
            ' The error is rethrown with an "Erro" prefix instead of shown, so the caller must
            ' handle it.
            Throw New Exception("Erro " & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Drops everything up to the first "/", then everything up to the first "\" in what remains,
    ''' and trims the result. For example, "A/B\ c " becomes "B\ c ", then " c ", then "c". Null or
    ''' empty input returns an empty string.
    ''' </summary>
    Private Function SomenteEmail(ByVal sDados As String) As String
        Dim sRet As String = ""

        If Not String.IsNullOrEmpty(sDados) Then
            sRet = sDados
            Dim posSepBarra As Integer = sRet.IndexOf("/")

            If Not posSepBarra = -1 Then
                sRet = sRet.Substring(posSepBarra + 1)
            End If

            posSepBarra = sRet.IndexOf("\")

            If Not posSepBarra = -1 Then
                sRet = sRet.Substring(posSepBarra + 1)
            End If

            sRet = sRet.Trim
        End If

        Return sRet
    End Function

    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the F6 button's colour as the mode state. Black means the mode is off, so pressing F6
    ''' turns it on and changes the colour.
    ''' </summary>
    Private Sub StatusCamposF6()
        Try
            _bF6 = CBool(F6Button.ForeColor = Color.Black)

            If _bF6 Then
                F6Button.ForeColor = Color.MediumBlue
                F6Button.FlatStyle = FlatStyle.Popup
                _bF6 = True
            Else
                _bF6 = False
                F6Button.FlatStyle = FlatStyle.Standard
                F6Button.ForeColor = Color.Black
            End If

            ' In F6 mode the sale-number box is the only control here left enabled, and the other
            ' buttons and fields are locked.
            If _bF6 Then
                'botoes
                F4Button.Enabled = False
                QtdTextBox.Enabled = False
                F2Button.Enabled = False
                F3Button.Enabled = False
                F5Button.Enabled = False
                F7Button.Enabled = False
                F8Button.Enabled = False
                F10Button.Enabled = False
                F11Button.Enabled = False
                F12Button.Enabled = False
                FaltaButton.Enabled = False
                IdentificaCPFButton.Enabled = False

                'textboxes
                ValorTextBox.Enabled = False
                VlrSubTotalLabel.Enabled = False
                PerDescTextBox.Enabled = False
                ProdutoTextBox.Enabled = False
                NroVendaTextBox.Enabled = True
                SubsDetalheButton.Enabled = False
                PbmButton.Enabled = False
            Else
                ' Leaving F6 mode re-enables the controls by rebuilding the screen instead of
                ' undoing each change one by one.
                IniciaTelaCheck(False, False)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro StatusCamposF6", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

End Class
