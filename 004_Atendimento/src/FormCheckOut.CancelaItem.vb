' Handles three checkout tasks: cancelling one sale item, capturing the customer for the sale, and
' building a commission record for one item. CancelaItem checks function permission 345, lists the
' eligible grid rows in a selection dialog, and cancels the chosen item on the fiscal printer when
' _bEcf is set. It then updates the grid, the card item table and the budget. Cliente runs the
' customer identification form modally and then reconnects the local database. Comissao reads the
' COMISSAO settings, looks up percentage ranges, fills the shared _strComissao from _strItensMov
' and a grid row, and returns what InsertComissao produces. All three methods reuse the shared
' command _oComandoLocal, whose CommandText is overwritten before each query.
Imports System.Data.SqlClient
Imports Auxiliares.Publicas
Imports Almevik.Produto.Classifica
Imports ClassNota.FuncoesNota
Imports Auxiliares
Imports ImpressoraFiscal.Fiscal
Imports Almevik
Imports PBM
Imports PBM.Transaction
Imports TorneRia.Padronizacao
Imports Impressao
Imports Almevik.Publicas

Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

#Region "Metodos Privado"

    ''' <summary>
    ''' Returns nothing; every failure is either shown in a message box or ends the method early, so
    ''' callers cannot tell whether an item was cancelled.
    ''' </summary>
    Private Sub CancelaItem()
        Dim odrDsc As DataRow = Nothing

        ' Starts True so that, when _bEcf is off and no printer call is made, the grid
        ' cancellation still runs.
        Dim bEcf As Boolean = True
        Dim bAut As Boolean
        Dim bAutItem As Boolean
        Dim bCanc As Boolean

        Dim sMsgAuto As String = New String("")
        Dim sCodPbm As New String("")
        Dim sLstIten As New String("")
        Dim iSeq As Integer
        Dim iPos As Integer

        Try
            bAut = False
            ' Starts True so that only the PBM check below can stop the item list from being
            ' built.
            bAutItem = True
            ' Checks function 345 for the system user of the current cash drawer in the current
            ' store; if that fails, a supervisor authorization is offered only after the operator
            ' answers Yes (No is the default button).
            bAut = Conexao.Permissao.Autoriza_Modulo_Funcao(345, Trim(_drCaixa("COD_USUARIO_SISTEMA").ToString), Almevik.ProPublicas.sCodLoja, _oComandoLocal.Connection, False, "", False)
            If Not bAut Then
                If MessageBox.Show(Me, "Caixa Não Autorizado a Efetuar Cancelamento de Item ." & vbCrLf & "Autoriza?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    bAut = FuncoesClass.Autoriza(345, True, _oComandoLocal, NroVendaTextBox.Text.Trim, _drCaixa("COD_USUARIO_SISTEMA"), Nothing, "", Nothing, False, False)
                End If
            End If
            If bAut Then
                ' A new browser is created on each call, so no selection carries over from an
                ' earlier cancellation; the eight columns must stay in the same order as the
                ' values passed to Rows.Add below.
                _oBrowser = New Almevik.Formbrowser
                _oBrowser._sTitulo = "Exclusão"
                _oBrowser._sTipo = "C"
                With _oBrowser._objData
                    .Columns.Add("IDE_SEQFIS")
                    .Columns.Add("COD_PRODUTO")
                    .Columns.Add("DSC_PRODUTO")
                    .Columns.Add("QTD_PEDIDO")
                    .Columns.Add("VALOR_VENDA")
                    .Columns.Add("VLR_TOTAL_FINAL")
                    .Columns.Add("COD_PBM")
                    .Columns.Add("NRO_SEQ")
                End With

                ' PBM codes "M" and "B" block the whole cancellation: no row is added, so the
                ' selection dialog never opens.
                If bAutItem AndAlso _strPbmAut.sCodPbm IsNot Nothing AndAlso _strPbmAut.sCodPbm <> String.Empty Then
                    Select Case _strPbmAut.sCodPbm
                        Case "M", "B"
                            bAutItem = False
                            MessageBox.Show(Me, "Este PBM não Aceita Alteração na Venda !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End Select
                End If
                If bAutItem Then
                    bAutItem = False
                    For iCont As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                        ' Only rows with a non-empty, positive quantity in cell 14 are offered,
                        ' and rows whose cell 7 is "C" (any case) are left out.
                        If ProdutoDataGridView.Rows(iCont).Cells(14).Value.ToString <> String.Empty Then
                            If ProdutoDataGridView.Rows(iCont).Cells(14).Value > 0 AndAlso ProdutoDataGridView.Rows(iCont).Cells(7).Value.ToString.ToUpper <> "C" Then
                                bAutItem = True
                                ' Reset for each row, so that only a product found in the
                                ' authorized product list of a "T" PBM carries the PBM code into
                                ' the browser.
                                sCodPbm = String.Empty
                                If _strPbmAut.sCodPbm IsNot Nothing AndAlso _strPbmAut.sCodPbm <> String.Empty Then
                                    Select Case _strPbmAut.sCodPbm
                                        Case "T"
                                            If _strPbmAut.strDados.strProduto.Count > 0 Then
                                                For Each strProd As ProdComunicacao In _strPbmAut.strDados.strProduto
                                                    ' Matches the product code in cell 2 against the
                                                    ' trimmed s902_000 of each authorized product; any
                                                    ' match marks the row with the PBM code.
                                                    If ProdutoDataGridView.Rows(iCont).Cells(2).Value = strProd.s902_000.Trim Then
                                                        sCodPbm = _strPbmAut.sCodPbm
                                                    End If
                                                Next
                                            End If
                                    End Select
                                End If
                                If bAutItem Then
                                    ' Cell mapping: 23 to IDE_SEQFIS, 2 to code, 3 to description,
                                    ' 14 to quantity, 12 to unit value, 30 to final total, 0 to
                                    ' NRO_SEQ.
                                    _oBrowser._objData.Rows.Add(
                                        ProdutoDataGridView.Rows(iCont).Cells(23).Value,
                                         ProdutoDataGridView.Rows(iCont).Cells(2).Value,
                                         ProdutoDataGridView.Rows(iCont).Cells(3).Value,
                                         ProdutoDataGridView.Rows(iCont).Cells(14).Value,
                                         ProdutoDataGridView.Rows(iCont).Cells(12).Value,
                                         ProdutoDataGridView.Rows(iCont).Cells(30).Value,
                                         sCodPbm,
                                         ProdutoDataGridView.Rows(iCont).Cells(0).Value
                                         )
                                End If
                            End If
                        End If
                    Next
                End If
                If sMsgAuto <> String.Empty AndAlso _oBrowser._objData.Rows.Count = 0 Then
                    MessageBox.Show(Me, sMsgAuto, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                ' Only the first selected row is used; closing the dialog without a selection
                ' leaves odrDsc as Nothing and nothing is cancelled.
                If _oBrowser._objData.Rows.Count > 0 Then
                    _oBrowser.ShowDialog(Me)
                    If _oBrowser._dtSel.Rows.Count > 0 Then
                        odrDsc = _oBrowser._dtSel.Rows(0)
                    End If
                    If odrDsc IsNot Nothing Then
                        If MessageBox.Show(Me, "Confirma Cancelamento do Item:" & vbCrLf & odrDsc("DSC_PRODUTO") & " ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                            For keyRow As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                                ' A grid row is identified by the pair IDE_SEQFIS and product
                                ' code, not by its position, because the grid can change while the
                                ' dialog is open.
                                If ProdutoDataGridView.Rows(keyRow).Cells(23).Value = odrDsc("IDE_SEQFIS") AndAlso ProdutoDataGridView.Rows(keyRow).Cells(2).Value = odrDsc("COD_PRODUTO") Then
                                    If _bEcf Then
                                        ' The sequence in cell 0 is the item number sent to the
                                        ' fiscal printer named by COD_IMPRESSORA_FISCAL of the
                                        ' cash drawer.
                                        iSeq = ProdutoDataGridView.Rows(keyRow).Cells(0).Value
                                        bEcf = CancelaItemCupom(_drCaixa("COD_IMPRESSORA_FISCAL").ToString().ToUpper(), iSeq)
                                    End If
                                    If bEcf Then
                                        ' Lowers the item counter by the cancelled quantity. For
                                        ' example, a label of 5 with a quantity of 2 becomes 3.
                                        ItensLabel.Text = Convert.ToInt32(objAUX.FormatDec(CStr(ItensLabel.Text - ProdutoDataGridView.Rows(keyRow).Cells(14).Value), 0, True))
                                        SizeGridCancel(ProdutoDataGridView, keyRow)
                                        LimpaReceita(keyRow, ProdutoDataGridView)
                                        VerificaGrid(False, False, False)
                                        bCanc = True
                                        ' Stops at the first row cancelled successfully; if the
                                        ' printer refuses, an error is shown and the scan goes on
                                        ' to any later matching row.
                                        Exit For
                                    Else
                                        ExibirMensagemErro("Não foi Possível Cancelar Item " & iSeq & " da ECF.")
                                    End If
                                End If
                            Next
                            ' When no row was cancelled, the card items and the budget are left
                            ' unchanged.
                            If Not bCanc Then Exit Sub
                            ' Reconciles the card item table when product info is on: the
                            ' cancelled quantity is consumed across the matching card rows in
                            ' order.
                            If _sInfProd.ToUpper = "S" AndAlso _dtICartao.Rows.Count > 0 Then
                                For iCart As Integer = 0 To _dtICartao.Rows.Count - 1
                                    Dim aDath As DataRow = _dtICartao.Rows(iCart)
                                    If aDath("COD_PRODUTO").ToString = odrDsc("COD_PRODUTO").ToString Then
                                        ' Example: cancelled quantity 3 with card rows of 2 and 4.
                                        ' The first row (2 ≤ 3) is marked for removal, leaving 1.
                                        ' The second row (4 > 1) is reduced to 3 and the remaining
                                        ' quantity becomes 0.
                                        If aDath("QTD_PEDIDO") = odrDsc("QTD_PEDIDO") Then
                                            sLstIten = sLstIten & CStr(iCart) & ";"
                                            odrDsc("QTD_PEDIDO") = 0
                                        ElseIf aDath("QTD_PEDIDO") <= odrDsc("QTD_PEDIDO") Then
                                            sLstIten = sLstIten & CStr(iCart) & ";"
                                            odrDsc("QTD_PEDIDO") = odrDsc("QTD_PEDIDO") - aDath("QTD_PEDIDO")
                                        Else
                                            aDath("QTD_PEDIDO") = aDath("QTD_PEDIDO") - odrDsc("QTD_PEDIDO")
                                            odrDsc("QTD_PEDIDO") = 0
                                        End If
                                    End If
                                Next
                                ' Walks the ";"-separated index list from its last entry to its
                                ' first. The indexes were collected in ascending order, so
                                ' removing the higher index first keeps the lower indexes valid.
                                For iCont As Integer = objSTR.Occurs(sLstIten, ";") - 1 To 0 Step -1
                                    iPos = objSTR.RetString(sLstIten, ";", iCont + 1)
                                    _dtICartao.Rows.RemoveAt(iPos)
                                Next
                            End If

                            ' Brings the stored budget in line with the grid after the
                            ' cancellation.
                            AtualizaOrcamento(ProdutoDataGridView, _strOrcamento, _strItensOrc, _strItensRec, _oComandoLocal, _strPbmAut, _strOrcPbm, -1, _sComanda, "", True)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Exceptions are shown and swallowed, not passed to the caller.
            MessageBox.Show(Me, ex.Message, "Erro CancelaItem", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False when the local connection cannot be reopened or the identification form was
    ''' exited, and True otherwise.
    ''' </summary>
    Private Function Cliente() As Boolean

        ' Raised for the duration of the identification dialog and always cleared in Finally, even
        ' when an error is rethrown.
        _bPopKeyAll = True
        Cliente = True
        Try
            _oIdeCliente = New Identificacao.FormCli010
            _strEntrega = Nothing
            ' An empty online flag defaults to "0" before it is passed to the dialog; the dialog's
            ' value is copied back afterwards.
            If _sOnline = String.Empty Then
                _sOnline = "0"
            End If
            _oIdeCliente._sOnline = _sOnline
            ' The identification form runs in note mode exactly when there is no fiscal printer.
            _oIdeCliente._bNota = Not _bEcf
            _oIdeCliente.WindowState = FormWindowState.Maximized

            _oIdeCliente.Text &= " - " & CaixaLabel.Text.Trim
            ' The checkout is hidden while the modal form is open and shown again once the form
            ' closes.
            Me.Hide()
            _oIdeCliente.ShowDialog(Me)
            Me.Visible = True
            _sOnline = _oIdeCliente._sOnline
            ' The connection is checked again after the dialog; if it is lost, the checkout is
            ' flagged to close and Sair is called.
            If Not ConectarLocal(_oComandoLocal) Then
                MessageBox.Show(Me, "Conexão Com o Base Local Fechada .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                _bFecha = True
                Cliente = False
                Sair()
            Else
                If _oIdeCliente._bSair Then
                    _bPopKeyAll = False
                    F9Button.Enabled = True
                    ' When the customer step is exited, F9 is enabled and its click handler is run
                    ' directly.
                    F9Button_Click(New Object, New EventArgs)
                    Cliente = False
                Else
                    ' The promotion lock is cleared before DadosCliente loads the selected
                    ' customer.
                    _bFixaPromo = False
                    DadosCliente()
                End If
            End If
        Catch ex As Exception
            ' Unlike the other two methods, this one rethrows, wrapping the message so the caller
            ' can see where the error came from.
            Throw New Exception("Erro Cliente" & vbCrLf & ex.Message)
        Finally
            _bPopKeyAll = False
        End Try
    End Function

    ''' <summary>
    ''' iRows is the grid row of the item. The result is the text built by InsertComissao, or an
    ''' empty string on any error.
    ''' </summary>
    Private Function Comissao(iRows As Integer, sCliente As String, sCodCartao As String) As String
        Dim sLinha As New String("")
        Dim sDia As New String("")
        Dim cForma As New String("")
        Dim sFlgResp As New String("")
        Dim sQTD As New String("")
        Dim sCartao As New String("")
        Dim sTotal As New String("")
        Dim sFlgMargem As New String("")
        Dim sFlgEndereco As New String("")
        Dim sPromocao As New String("")
        Dim sFlDesc As New String("")
        Dim sFormaPgto As New String("")
        Dim sFlgDesc As New String("")

        Dim sPerc As Decimal

        Dim dPerDsc As Decimal
        Dim dVlDsc As Decimal
        Dim odtPerc As New DataTable
        Try
            ' Each flag is preset to "N" (the payment forms to empty) before the Configuracao call
            ' that receives that variable, so an unread setting acts as off.
            sQTD = "N"
            sCartao = "N"
            sDia = "N"
            sTotal = "N"
            sPromocao = "N"
            sFormaPgto = String.Empty
            sFlgMargem = "N"
            sFlgDesc = "N"
            sFlgEndereco = "N"

            ' Nine settings from the COMISSAO group are read for the current store over the local
            ' connection.
            ProPublicas.Configuracao(Me, "COMISSAO", "PRODUTO x QUANTIDADE", sQTD, ProPublicas.ConfiguracaoEnum.GeralLoja, String.Empty, Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Local, "RW")
            ProPublicas.Configuracao(Me, "COMISSAO", "TAXA DA VENDA EM CARTAO", sCartao, ProPublicas.ConfiguracaoEnum.GeralLoja, String.Empty, Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Local, "RW")
            ProPublicas.Configuracao(Me, "COMISSAO", "DATA DA VENDA EM CARTAO", sDia, ProPublicas.ConfiguracaoEnum.GeralLoja, String.Empty, Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Local, "RW")
            ProPublicas.Configuracao(Me, "COMISSAO", "RESPONSAVEL POR TOTAL", sTotal, ProPublicas.ConfiguracaoEnum.GeralLoja, String.Empty, Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Local, "RW")
            ProPublicas.Configuracao(Me, "COMISSAO", "COMISSAO SOBRE PROMOCAO", sPromocao, ProPublicas.ConfiguracaoEnum.GeralLoja, String.Empty, Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Local, "RW")
            ProPublicas.Configuracao(Me, "COMISSAO", "FORMAS DE PAGAMENTO", sFormaPgto, ProPublicas.ConfiguracaoEnum.GeralLoja, String.Empty, Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Local, "RW")
            ProPublicas.Configuracao(Me, "COMISSAO", "MARGEM DE PRODUTO", sFlgMargem, ProPublicas.ConfiguracaoEnum.GeralLoja, String.Empty, Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Local, "RW")
            ProPublicas.Configuracao(Me, "COMISSAO", "DIFERENCIADA PELO DESCONTO", sFlgDesc, ProPublicas.ConfiguracaoEnum.GeralLoja, String.Empty, Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Local, "RW")
            ProPublicas.Configuracao(Me, "COMISSAO", "ENDERECO DE PRODUTO", sFlgEndereco, ProPublicas.ConfiguracaoEnum.GeralLoja, String.Empty, Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Local, "RW")

            With _strComissao
                .sDSC_FORMA_PAGTO = sFormaPgto
                .sFLG_CARTAO = sDia
                .sFLG_PRODUTO_QUANTIDADE = sQTD
                .sFLG_SOBRE_PROMOCAO = sPromocao
                .sFLG_TAXA_CARTAO = sCartao

                .sCOD_PRODUTO = _strItensMov.sCOD_PRODUTO
                .sFLG_MOVIMENTACAO = _strItensMov.sFLG_MOVIMENTACAO
                .sSTS_COMISSAO = "A"
                .iIDE_SEQFIS = _strItensMov.sIDE_SEQFIS
                ' Margin ranges come from TB_CONFIGURACAO rows whose DSC_CHAVE holds "min;max" and
                ' whose DSC_VALOR holds the percentage. The first range containing cell 69 wins.
                ' For example, key "10;20" with value "2" and a margin of 15 gives dPER_MARGEM =
                ' 2.
                If sFlgMargem.ToUpper = "S" Then
                    _oComandoLocal.CommandText = SelectComissao(Almevik.ProPublicas.sCodLoja, 9, "Comissao - Margem")
                    odtPerc = New DataTable
                    If _oAdo.GenericReadSql(odtPerc, _oComandoLocal, "TB_CONFIGURACAO", Nothing, True) Then
                        If odtPerc.Rows.Count > 0 Then
                            For iCont As Integer = 0 To odtPerc.Rows.Count - 1
                                sLinha = odtPerc.Rows(iCont).Item("DSC_CHAVE")
                                dPerDsc = objSTR.RetString(sLinha, ";", 1)
                                dVlDsc = objSTR.RetString(sLinha, ";", 2)
                                If ProdutoDataGridView.Rows(iRows).Cells(69).Value >= dPerDsc AndAlso ProdutoDataGridView.Rows(iRows).Cells(69).Value <= dVlDsc Then
                                    .dPER_MARGEM = CDec(odtPerc.Rows(iCont).Item("DSC_VALOR").ToString.Trim)
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
                If sFlgDesc.ToUpper = "S" Then
                    _oComandoLocal.CommandText = SelectComissao(Almevik.ProPublicas.sCodLoja, 9, "Comissao - Desconto")
                    odtPerc = New DataTable
                    If _oAdo.GenericReadSql(odtPerc, _oComandoLocal, "TB_CONFIGURACAO", Nothing, True) Then
                        If odtPerc.Rows.Count > 0 Then
                            ' Discount percentage = total discount × 100 / (unit value ×
                            ' quantity). For example, a discount of 5 on 2 × 25 gives 5 × 100 / 50
                            ' = 10. A zero value or quantity throws, and the catch then returns an
                            ' empty string.
                            sPerc = _strItensMov.dVLR_DESC_TOTAL * 100 / (_strItensMov.dVLR_ITEM * _strItensMov.dQTD_PEDIDO)
                            For iCont As Integer = 0 To odtPerc.Rows.Count - 1
                                sLinha = odtPerc.Rows(iCont).Item("DSC_CHAVE")
                                dPerDsc = objSTR.RetString(sLinha, ";", 1)
                                dVlDsc = objSTR.RetString(sLinha, ";", 2)
                                ' Ranges include both ends, and the first matching row sets
                                ' dPER_DESCONTO.
                                If sPerc >= dPerDsc AndAlso sPerc <= dVlDsc Then
                                    .dPER_DESCONTO = CDec(odtPerc.Rows(iCont).Item("DSC_VALOR").ToString.Trim)
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
                If sFlgEndereco.ToUpper = "S" Then
                    _oComandoLocal.CommandText = SelectComissao(Almevik.ProPublicas.sCodLoja, 9, "Comissao - Endereco")
                    odtPerc = New DataTable
                    If _oAdo.GenericReadSql(odtPerc, _oComandoLocal, "TB_CONFIGURACAO", Nothing, True) Then
                        If odtPerc.Rows.Count > 0 Then
                            For iCont As Integer = 0 To odtPerc.Rows.Count - 1
                                sLinha = odtPerc.Rows(iCont).Item("DSC_CHAVE").ToString.Trim
                                ' Address rows match on the exact trimmed key compared with the
                                ' address in cell 68.
                                If sLinha = ProdutoDataGridView.Rows(iRows).Cells(68).Value Then
                                    .dPER_ENDERECO = CDec(odtPerc.Rows(iCont).Item("DSC_VALOR").ToString.Trim)
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
                If sDia.ToUpper = "S" Then
                    odtPerc = New DataTable
                    _oComandoLocal.CommandText = SelectCartao(sCodCartao, 0)
                    ' Card days are read only when a card code was passed and the CARTAO query
                    ' returns a row; otherwise they are 0.
                    If sCodCartao <> String.Empty AndAlso _oAdo.GenericReadSql(odtPerc, _oComandoLocal, "CARTAO", Nothing, True) AndAlso odtPerc.Rows.Count > 0 Then
                        .iNRO_DIAS_CARTAO = odtPerc.Rows(0).Item("NRO_DIAS")
                    Else
                        .iNRO_DIAS_CARTAO = 0
                    End If
                End If
                If sTotal.ToUpper = "S" Then
                    odtPerc = New DataTable
                    ' The responsible party is looked up from the store, the customer and cell 63;
                    ' when no row comes back, the percentage is set to 0.
                    _oComandoLocal.CommandText = Responsavel(Almevik.ProPublicas.sCodLoja, sCliente, ProdutoDataGridView.Rows(iRows).Cells(63).Value)
                    If _oAdo.GenericReadSql(odtPerc, _oComandoLocal, "Responsavel", Nothing, True) AndAlso odtPerc.Rows.Count > 0 Then
                        .dPER_RESPONSAVEL = odtPerc.Rows(0).Item("VL_PERC_COMISSAO")
                        .sCOD_RESPONSAVEL = odtPerc.Rows(0).Item("COD_RESPONSAVEL")
                    Else
                        .dPER_RESPONSAVEL = 0
                    End If
                End If
                .sCOD_LOJA = Almevik.ProPublicas.sCodLoja
            End With

            ' The filled _strComissao is passed to InsertComissao, whose result becomes the return
            ' value.
            Comissao = InsertComissao(_strComissao)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Comissao", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' An empty return tells the caller that no commission text was produced.
            Comissao = String.Empty
        End Try
    End Function
#End Region

End Class
