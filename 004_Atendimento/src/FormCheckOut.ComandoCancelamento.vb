' Builds, as one concatenated SQL text, the statements that cancel a sale from the checkout form,
' but does not run them. StringCancel reads the sale's payments first, then walks the product
' grid, the exchange grid and, when any product row is a kit, the kit components stored in the
' database, appending lot, item-cancel and stock-return commands. It then totals the payments by
' method for the cash register and cancels the titles of card, cheque and credit payments. It
' returns an empty string when the payment query fails, finds no rows, or no item command was
' produced.
Imports Auxiliares.FuncoesBase
Imports Auxiliares.Constantes
Imports Auxiliares.Constantes.Nota
Imports Auxiliares.Constantes.Validacoes.Fields
Imports Auxiliares.Classes
Imports Conexao.ADOSeven
Imports Conexao.ADOSeven.GenericSql
Imports Conexao.GenericMain
Imports Almevik
Imports Conexao
Imports Identificacao

Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The result is ordered as the sale-header cancel, then every accumulated item, lot, stock and
    ''' title command, then the cash-register update with mode "D". Any error is rethrown with the
    ''' message prefixed.
    ''' </summary>
    Private Function StringCancel(ByVal sNroVda As String, ByVal sDtaVenda As String) As String
        Dim dtPag As New DataTable
        Dim dtKit As New DataTable
        ' Accumulates every item-level statement. Whether it is still empty decides at the end if
        ' any cancel text is returned at all.
        Dim sUpdEst As New String(String.Empty)

        Dim strCaixa As ClassEstrutura.TB_DADOS_CAIXA = Nothing
        ' A single lot structure is reused for every row of all three sources, so each assignment
        ' overwrites the previous row's values.
        Dim str As ClassEstrutura.TB_LOTE = Nothing

        Dim bKit As Boolean = False

        Try
            StringCancel = String.Empty

            ' The payments are filtered by store, sale date and sale number. Without payment rows,
            ' nothing is cancelled.
            _oComandoLocal.CommandText = ComandoClass.SelectPagamento(ProPublicas.sCodLoja, sDtaVenda, sNroVda)
            If _oAdo.GenericReadSql(dtPag, _oComandoLocal, "TB_PAGAMENTOS") Then
                If dtPag.Rows.Count > 0 Then
                    For i As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                        With ProdutoDataGridView.Rows(i)
                            ' A lot update is appended only when cell 74 holds a non-blank value.
                            ' Cells 76 and 75 feed the manufacture and expiry dates, and cells 108
                            ' and 109 the movement number and date.
                            If Not .Cells(74).Value Is Nothing AndAlso .Cells(74).Value.ToString.Trim <> String.Empty Then
                                str.sNRO_LOTE = Trim(.Cells(74).Value)
                                str.sDTA_FABRICACAO = Trim(.Cells(76).Value)
                                str.sDTA_VENCIMENTO = Trim(.Cells(75).Value)
                                str.sCOD_PRODUTO = Trim(.Cells(2).Value)
                                str.sNRO_MOVIMENTACAO = Trim(.Cells(108).Value)
                                str.sDTA_MOVIMENTACAO = Trim(.Cells(109).Value)

                                ' The last argument is a tag built from the source letter and row
                                ' index. Product rows use "C", exchange rows "T" and kit rows "K",
                                ' so row 3 gives "C3" and never matches "T3" or "K3".
                                sUpdEst &= ComandoClass.UpdateLoteEntrada(.Cells(14).Value, str, "C" & CStr(i))
                            End If

                            ' Every product row gets an item-cancel statement, whatever its kit
                            ' flag.
                            sUpdEst &= ComandoClass.UpdateCancelaVendaI(.Cells(2).Value.trim(), .Cells(23).Value.trim())
                            ' Stock is returned for rows whose cell 54 is "N" or blank. Rows
                            ' flagged "S" qualify only when the company's FLG_KIT is also "S". For
                            ' example, a kit row at a company with FLG_KIT "N" gets no stock line
                            ' here; its components are handled in the kit block below.
                            If (.Cells(54).Value.trim() = "S" AndAlso Auxiliares.Publicas.drEmpresa("FLG_KIT") = "S") _
                                OrElse (.Cells(54).Value.trim() = "N") _
                                OrElse (.Cells(54).Value.trim() = String.Empty) Then
                                ' A missing flag becomes empty so that ToUpper cannot fail. Stock
                                ' is then skipped only in manual mode or when the flag is "N" in
                                ' any case.
                                If (_strOrcamento.sFLG_BAIXA_ESTOQUE Is Nothing) Then _strOrcamento.sFLG_BAIXA_ESTOQUE = String.Empty
                                If Not _bManual AndAlso _strOrcamento.sFLG_BAIXA_ESTOQUE.ToString.ToUpper <> "N" Then
                                    sUpdEst &= ComandoClass.UpdateEstoque(.Cells(14).Value, .Cells(2).Value.trim(), "E", String.Empty)
                                End If
                            End If
                            ' The flag latches: once any row is a kit, the database kit lookup
                            ' runs after the loops.
                            If Not bKit Then bKit = (.Cells(54).Value.trim() = "S")
                        End With
                    Next
                    If _dgvTroca.Rows.Count > 0 Then
                        For j As Integer = 0 To _dgvTroca.Rows.Count - 1
                            With _dgvTroca.Rows(j)
                                ' Exchange rows with a blank product code are skipped entirely.
                                ' The others always get the item cancel and the stock return, with
                                ' no kit-flag check.
                                If Not .Cells(2).Value Is Nothing AndAlso .Cells(2).Value.trim() <> String.Empty Then
                                    sUpdEst &= ComandoClass.UpdateCancelaVendaI(.Cells(2).Value.trim(), .Cells(23).Value.trim())

                                    If _strOrcamento.sFLG_BAIXA_ESTOQUE Is Nothing Then _strOrcamento.sFLG_BAIXA_ESTOQUE = String.Empty
                                    If Not _bManual AndAlso _strOrcamento.sFLG_BAIXA_ESTOQUE.ToString.ToUpper <> "N" Then
                                        sUpdEst &= ComandoClass.UpdateEstoque(.Cells(14).Value, .Cells(2).Value.trim(), "E", String.Empty)
                                    End If

                                    If Not .Cells(74).Value Is Nothing AndAlso .Cells(74).Value.ToString.Trim <> String.Empty Then
                                        str.sNRO_LOTE = Trim(.Cells(74).Value)
                                        str.sDTA_FABRICACAO = Trim(.Cells(76).Value)
                                        str.sDTA_VENCIMENTO = Trim(.Cells(75).Value)
                                        str.sCOD_PRODUTO = Trim(.Cells(2).Value)
                                        str.sNRO_MOVIMENTACAO = Trim(.Cells(108).Value)
                                        str.sDTA_MOVIMENTACAO = Trim(.Cells(109).Value)

                                        sUpdEst &= ComandoClass.UpdateLoteEntrada(.Cells(14).Value, str, "T" & CStr(j))
                                    End If
                                End If
                            End With
                        Next
                    End If
                    If bKit Then
                        ' The kit components come from the database for the same store, date and
                        ' sale, not from the grids.
                        _oComandoLocal.CommandText = ComandoClass.SelectVendaKit(ProPublicas.sCodLoja, sDtaVenda, sNroVda)
                        If _oAdo.GenericReadSql(dtKit, _oComandoLocal, "TB_ITENS_MOVIMENTACAO") Then
                            If dtKit.Rows.Count > 0 Then
                                For k As Integer = 0 To dtKit.Rows.Count - 1
                                    With dtKit.Rows(k)
                                        ' A component gets a lot update only when its lot number,
                                        ' manufacture date and expiry date are all non-blank.
                                        If (.Item("NRO_LOTE").ToString.Trim <> String.Empty) AndAlso (.Item("DTA_FABRICACAO").ToString.Trim <> String.Empty) AndAlso (.Item("DTA_VENCIMENTO").ToString.Trim <> String.Empty) Then
                                            str.sNRO_LOTE = .Item("NRO_LOTE").ToString.Trim
                                            str.sDTA_FABRICACAO = .Item("DTA_FABRICACAO").ToString.Trim
                                            str.sDTA_VENCIMENTO = .Item("DTA_VENCIMENTO").ToString.Trim
                                            str.sCOD_PRODUTO = .Item("COD_PRODUTO").ToString.Trim
                                            ' The movement fields are cleared explicitly.
                                            ' Otherwise the reused structure would still carry the
                                            ' values of the last grid row.
                                            str.sNRO_MOVIMENTACAO = String.Empty
                                            str.sDTA_MOVIMENTACAO = String.Empty

                                            sUpdEst &= ComandoClass.UpdateLoteEntrada(.Item("QTD_PEDIDO"), str, "K" & CStr(k))
                                        End If

                                        If _strOrcamento.sFLG_BAIXA_ESTOQUE Is Nothing Then _strOrcamento.sFLG_BAIXA_ESTOQUE = String.Empty
                                        If Not _bManual AndAlso _strOrcamento.sFLG_BAIXA_ESTOQUE.ToString.ToUpper <> "N" Then
                                            sUpdEst &= ComandoClass.UpdateEstoque(.Item("QTD_PEDIDO"), .Item("COD_PRODUTO").ToString.Trim, "E", String.Empty)
                                        End If

                                        ' Each component row is item-cancelled regardless of its
                                        ' lot data.
                                        sUpdEst &= ComandoClass.UpdateCancelaVendaI(.Item("COD_PRODUTO").ToString.Trim, .Item("IDE_SEQFIS").ToString.Trim)
                                    End With
                                Next
                            End If
                        End If
                    End If
                    ' This gate is reached empty only when no grid row and no kit component
                    ' produced a statement. In that case no cash totals or header cancel are
                    ' emitted.
                    If sUpdEst <> String.Empty Then
                        For p As Integer = 0 To dtPag.Rows.Count - 1
                            With dtPag.Rows(p)
                                ' Every payment method adds its value to its own refund total.
                                ' Only card ("CA"), cheque ("CH") and credit ("RE") also append a
                                ' title cancellation, stamped with the cashier's user and the
                                ' current time read from the connection. Only credit passes the
                                ' client code.
                                Select Case .Item("COD_MEIO_PAGAMENTO")
                                    Case MeioPagamentoSeven.Cartao
                                        strCaixa.dVLR_CARTAO_DEVOLUCAO += .Item("VLR_PAGAMENTO")
                                        sUpdEst &= ComandoClass.UpdateCancelaTitulo("Venda Cancelada pelo Usuário " & _drCaixa("COD_USUARIO_SISTEMA") & " às " & _oData.DToCT(Util.PegaData(_oComandoLocal.Connection)), "CA", String.Empty)
                                    Case MeioPagamentoSeven.Cheque
                                        strCaixa.dVLR_CHEQUE_DEVOLUCAO += .Item("VLR_PAGAMENTO")
                                        sUpdEst &= ComandoClass.UpdateCancelaTitulo("Venda Cancelada pelo Usuário " & _drCaixa("COD_USUARIO_SISTEMA") & " às " & _oData.DToCT(Util.PegaData(_oComandoLocal.Connection)), "CH", String.Empty)
                                    Case MeioPagamentoSeven.ChequeConsulta
                                        strCaixa.dVLR_CHEQUEON_DEVOLUCAO += .Item("VLR_PAGAMENTO")
                                    Case MeioPagamentoSeven.ContaCorrente
                                        strCaixa.dVLR_CORRENTE_DEVOLUCAO += .Item("VLR_PAGAMENTO")
                                    Case MeioPagamentoSeven.Crediario
                                        strCaixa.dVLR_CLIENTE_DEVOLUCAO += .Item("VLR_PAGAMENTO")
                                        sUpdEst &= ComandoClass.UpdateCancelaTitulo("Venda Cancelada pelo Usuário " & _drCaixa("COD_USUARIO_SISTEMA") & " às " & _oData.DToCT(Util.PegaData(_oComandoLocal.Connection)), "RE", .Item("COD_CLIENTE"))
                                    Case MeioPagamentoSeven.Convenio
                                        strCaixa.dVLR_CONVENIO_DEVOLUCAO += .Item("VLR_PAGAMENTO")
                                    Case MeioPagamentoSeven.Dinheiro
                                        strCaixa.dVLR_DINHEIRO_DEVOLUCAO += .Item("VLR_PAGAMENTO")
                                    Case MeioPagamentoSeven.Outros
                                        strCaixa.dVLR_OUTROS_DEVOLUCAO += .Item("VLR_PAGAMENTO")
                                    Case MeioPagamentoSeven.Pix
                                        strCaixa.dVLR_PIX_DEVOLUCAO += .Item("VLR_PAGAMENTO")
                                    Case MeioPagamentoSeven.TEF
                                        strCaixa.dVLR_CARTAOON_DEVOLUCAO += .Item("VLR_PAGAMENTO")
                                End Select
                                ' The balance takes every payment, including codes that match no
                                ' case above. For example, 30 in cash plus 70 by card gives a cash
                                ' refund of 30, a card refund of 70 and a balance of 100.
                                strCaixa.dVLR_SALDO += .Item("VLR_PAGAMENTO")
                            End With
                        Next

                        ' Store and user come from the open cash-register row, not from the
                        ' payment rows.
                        strCaixa.sCOD_LOJA = _drCaixa("COD_LOJA")
                        strCaixa.sCOD_USUARIO_SISTEMA = _drCaixa("COD_USUARIO_SISTEMA")

                        ' The header cancel goes first, and the register update with mode "D" goes
                        ' last, after all item and title statements.
                        StringCancel = ComandoClass.UpdateCancelaVendaC()
                        StringCancel &= sUpdEst
                        StringCancel &= ComandoClass.UpdateVlrCaixa(strCaixa, "D")
                    End If
                End If
            End If
        Catch ex As Exception
            ' The new exception carries only the prefixed message text; the caught exception is
            ' not attached.
            Throw New Exception("Erro StringCancel" & vbNewLine & ex.Message)
        End Try
    End Function

End Class
