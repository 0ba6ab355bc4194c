' Holds the checkout form's input-field behaviour and the routines that copy screen values,
' product rows and form-level state into the structures used to save a sale.
' AlimentaStructOrcamento fills the quote header, AlimentaStructItemControlado and
' AlimentaStructItemKIT fill per-item structures, and AlimentaStructEncomenda turns a sold
' quantity into update commands for pending special orders. These routines read shared form fields
' such as _strVenda, _strItensMov, _strItensRec, _strPbmAut and _oComandoLocal, so those must
' already be loaded when they are called. The focus and key handlers keep one shared highlight
' rule across seven text boxes.
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports Auxiliares
Imports Conexao
Imports Almevik
Imports TorneRia
Imports Almevik.ClassEstrutura

Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A click on the product grid sends focus back to the product text box, so keyboard input
    ''' keeps going to that field; nothing happens while the box is disabled.
    ''' </summary>
    Private Sub ProdutoDataGridView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProdutoDataGridView.Click

        Try

            If ProdutoTextBox.Enabled Then
                ProdutoTextBox.Focus()
                Call ProdutoTextBox.Select()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoDataGridView_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub SubsDetalheButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubsDetalheButton.Click

        Try

            If SubsDetalheButton.Enabled Then

                ' The detail button does anything only after both the sale number and the seller
                ' boxes have been disabled, that is, once those steps of the checkout are
                ' finished.
                If Not NroVendaTextBox.Enabled Then

                    If Not VendedorTextBox.Enabled Then

                        ' The button is disabled while SubsDetalhe runs so a second click cannot
                        ' start it again; when SubsDetalhe returns True, PreencheTela redraws the
                        ' screen with the changed item.
                        SubsDetalheButton.Enabled = False

                        If SubsDetalhe(Me, _drProd, Nothing, True, _oComandoLocal) Then

                            PreencheTela()

                        End If

                        SubsDetalheButton.Enabled = True

                    End If

                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro SubsDetalheButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' A single handler serves all seven text boxes. Sender is typed as Object, so BackColor and
    ''' SelectAll are resolved by late binding at run time.
    ''' </summary>
    Private Sub Campos_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles NroVendaTextBox.GotFocus, ProdutoTextBox.GotFocus, QtdTextBox.GotFocus, ValorTextBox.GotFocus, PerDescTotTextBox.GotFocus, PerDescTextBox.GotFocus, VendedorTextBox.GotFocus

        Try

            sender.BackColor = Color.CornflowerBlue

            '--seleciona o conteudo
            sender.SelectAll()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_GotFocus", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' The first key typed clears the focus highlight; the colour check skips the assignment when
    ''' the box is already white.
    ''' </summary>
    Private Sub Campos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NroVendaTextBox.KeyPress, ProdutoTextBox.KeyPress, QtdTextBox.KeyPress, ValorTextBox.KeyPress, PerDescTotTextBox.KeyPress, PerDescTextBox.KeyPress, VendedorTextBox.KeyPress

        Try

            If CType(sender.BackColor, Color) <> Color.White Then

                sender.BackColor = Color.White

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Leaving a box also resets it to white, so at most the box that has focus shows the highlight
    ''' colour.
    ''' </summary>
    Private Sub Campos_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles NroVendaTextBox.LostFocus, ProdutoTextBox.LostFocus, QtdTextBox.LostFocus, ValorTextBox.LostFocus, PerDescTotTextBox.LostFocus, PerDescTextBox.LostFocus, VendedorTextBox.LostFocus

        Try

            If CType(sender.BackColor, Color) <> Color.White Then

                sender.BackColor = Color.White

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_LostFocus", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Fills the quote header passed ByRef from the screen and form state. It returns True on
    ''' success, but on error it throws a wrapped exception instead of returning False, so callers
    ''' must catch it.
    ''' </summary>
    Private Function AlimentaStructOrcamento(ByRef strOrcamento As TB_ORCAMENTOS, _
                                            ByVal sStatus As String) As Boolean

        Try

            AlimentaStructOrcamento = True

            With strOrcamento
                .sNRO_ORCAMENTO = Trim(NroVendaTextBox.Text)
                ' The quote date comes from the label text converted by CToST, while the sale
                ' timestamp is copied from _strVenda.
                .sDTA_ORCAMENTO = _oData.CToST(DataLabel.Text)
                .sDTA_HRA_VENDA = _strVenda.sDTA_HRA_VENDA
                .sCOD_LOJA = sCodLoja
                .sSTS_ORCAMENTO = sStatus
                ' _drVendedor must already hold the selected seller row; without it this line
                ' throws and the whole fill fails.
                .sCOD_ATENDENTE = _drVendedor("COD_USUARIO_SISTEMA")
                .sCOD_TERMINAL = _sTerminal
                ' The net total is parsed from the label text, so the label must hold a valid
                ' decimal in the current culture.
                .dVLR_ORCAMENTO = Convert.ToDecimal(LiquidoLabel.Text)
                .sTIP_PAGAMENTO = String.Empty
                .dVLR_TROCO = 0
                ' An empty overall-discount box is saved as 0 percent instead of failing the
                ' decimal conversion.
                If PerDescTotTextBox.Text.Trim <> String.Empty Then
                    .dPER_DESCONTO = Convert.ToDecimal(PerDescTotTextBox.Text.Trim)
                Else
                    .dPER_DESCONTO = 0
                End If

                ' The dependent code is read only when a customer is selected; with no customer,
                ' both codes are stored as empty strings.
                If publica.oCliDataRow IsNot Nothing Then
                    .sCOD_CLIENTE = publica.oCliDataRow("COD_CLIENTE").ToString
                    If publica.oDepDataRow IsNot Nothing Then
                        .sCOD_DEPENDENTE = publica.oDepDataRow("COD_CONSUMIDOR").ToString
                    Else
                        .sCOD_DEPENDENTE = String.Empty
                    End If
                Else
                    .sCOD_CLIENTE = String.Empty
                    .sCOD_DEPENDENTE = String.Empty
                End If
                .sFLG_EXPEDICAO = "F"

                ' PBM code and authorization are written only when an authorization number is
                ' present and not blank. Otherwise these two fields keep whatever the passed
                ' structure already held, because the structure is not reset here.
                If _strPbmAut.sNroAutorizacao IsNot Nothing Then
                    If _strPbmAut.sNroAutorizacao.ToString.Trim <> String.Empty Then
                        .sCOD_PBM = _strPbmAut.sCodPbm
                        .sNRO_AUTORIZACAO = _strPbmAut.sNroAutorizacao
                    End If
                End If

            End With

        Catch ex As Exception
            Throw New Exception("AlimentaStructOrcamento - " & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Builds one update command for each pending special order that matches the customer,
    ''' dependent, product and store, in turn until the quantity sold is used up, and returns them
    ''' joined together. Returns an empty string when
    ''' nothing matches or when an error has already been shown.
    ''' </summary>
    Private Function AlimentaStructEncomenda(ByVal sCliente As String, _
                                             ByVal sDependente As String, _
                                             ByVal sCodProduto As String, _
                                             ByVal dQtd As Decimal, _
                                             ByVal dVlrUni As Decimal) As String

        Dim dtbVenda As New DataTable
        Dim dTotItEncomenda As Decimal = 0
        Dim dTotItEntrega As Decimal = 0
        Dim strEncomenda As TB_ENCOMENDAS
        Dim sComando As String = String.Empty

        Try

            ' The query runs on the form's shared command object, and its CommandText is
            ' overwritten here. If the read fails or returns no rows, the result is an empty
            ' string.
            _oComandoLocal.CommandText = ComandoClass.SelectEncomenda(sCliente, sCodProduto, sCodLoja, sDependente)

            If _oAdo.GenericReadSql(dtbVenda, _oComandoLocal, "TB_ENCOMENDAS") Then

                If dtbVenda.Rows.Count > 0 Then

                    For l As Integer = 0 To dtbVenda.Rows.Count - 1

                        ' Once the quantity sold is used up, the remaining orders are left open as
                        ' they are.
                        If dQtd <= 0 Then Exit For

                        With dtbVenda.Rows(l)

                            ' For example, QTD_ENCOMENDA 5 and QTD_ENTREGA 2 leave 3 open. With 2
                            ' sold, 3 − 2 = 1 is still open after this sale.
                            dTotItEncomenda = CType(.Item("QTD_ENCOMENDA") - .Item("QTD_ENTREGA"), Decimal)
                            ' dQtd is what is left of the sale after the orders settled before.
                            dTotItEncomenda -= dQtd

                            strEncomenda = New ClassEstrutura.TB_ENCOMENDAS

                            ' A result of zero or less means the sale covers everything still
                            ' open, so the order is marked "E" with the full ordered quantity
                            ' delivered. With 4 sold, 3 − 4 = −1, giving delivered 5, and 4 − (5 −
                            ' 2) = 1 unit is carried to the next order. Otherwise the order stays
                            ' "A": with 2 sold, delivered = 5 − 1 = 4.
                            If dTotItEncomenda <= 0 OrElse dTotItEncomenda > .Item("QTD_ENCOMENDA") Then
                                dTotItEntrega = .Item("QTD_ENCOMENDA")
                                strEncomenda.sSTS_ENCOMENDA = "E"
                            Else
                                dTotItEntrega = .Item("QTD_ENCOMENDA") - dTotItEncomenda
                                strEncomenda.sSTS_ENCOMENDA = "A"
                            End If
                            ' What this order takes comes off the sale, so one sale settles no more
                            ' than its own quantity across the orders.
                            dQtd -= dTotItEntrega - .Item("QTD_ENTREGA")

                            strEncomenda.sNRO_VENDA = _strOrcamento.sNRO_ORCAMENTO
                            strEncomenda.dQTD_ATENDIDO = .Item("QTD_ATENDIDO")
                            strEncomenda.dQTD_ENCOMENDA = .Item("QTD_ENCOMENDA")
                            strEncomenda.dQTD_ENTREGA = dTotItEntrega
                            ' The value is priced on the order's whole delivered total, not only
                            ' on the units from this sale. For example, a delivered total of 4 at
                            ' 10.00 gives 40.00, and the result is stored as a string.
                            strEncomenda.dVLR_VENDA = CType(dVlrUni * dTotItEntrega, String)
                            strEncomenda.sCOD_CLIENTE = .Item("COD_CLIENTE")
                            strEncomenda.sCOD_LOJA = sCodLoja
                            strEncomenda.sDTA_ENCOMENDA = _oData.DToST(.Item("DTA_ENCOMENDA"))
                            strEncomenda.sCOD_PRODUTO = .Item("COD_PRODUTO")
                            strEncomenda.sCOD_DEPENDENTE = .Item("COD_DEPENDENTE").ToString
                            strEncomenda.sCOD_CONSUMIDOR = .Item("COD_CONSUMIDOR").ToString
                            strEncomenda.sNRO_PEDIDO = .Item("NRO_PEDIDO").ToString
                            ' Single quotes are removed from the note before it is placed in the
                            ' command text.
                            strEncomenda.sDSC_OBSERVACAO = .Item("DSC_OBSERVACAO").ToString.Replace("'", "")
                            strEncomenda.sCOD_USUARIO = .Item("COD_USUARIO").ToString

                            ' A null date column turns into an empty string through ToString, so
                            ' these dates stay unset instead of being converted.
                            If .Item("DTA_EMISSAO").ToString <> String.Empty Then
                                strEncomenda.sDTA_EMISSAO = _oData.DToST(.Item("DTA_EMISSAO"))
                            End If

                            If .Item("DTA_PREVISTO").ToString <> String.Empty Then
                                strEncomenda.sDTA_PREVISTO = _oData.DToST(.Item("DTA_PREVISTO"))
                            End If

                        End With

                        ' Each order adds its own update text, and the texts are concatenated
                        ' without any separator added here.
                        sComando &= ComandoClass.UpdateEncomenda(strEncomenda)

                    Next

                End If

            End If

            Return sComando

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro AlimentaStructEncomenda", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Return String.Empty

        End Try


    End Function


    ''' <summary>
    ''' Rebuilds _strItensCtrl from scratch on every call, so a row that is not controlled leaves it
    ''' empty. It is filled only when a prescription date has been entered and the grid row's column
    ''' 60 holds "S". It returns True in both cases and False only when an exception is shown.
    ''' </summary>
    Private Function AlimentaStructItemControlado(ByVal icount As Integer, _
                                                  ByVal dgvAux As DataGridView) As Boolean

        Dim dgvRow As DataGridViewRow

        Try

            AlimentaStructItemControlado = False

            _strItensCtrl = New ClassEstrutura.TB_ITENS_CONTROLADO

            dgvRow = dgvAux.Rows(icount)

            If _strItensRec.sDTA_RECEITA IsNot Nothing Then
                If _strItensRec.sDTA_RECEITA.Trim <> String.Empty Then

                    If System.Convert.ToString(dgvRow.Cells(60).Value).Trim = "S" Then

                        With _strItensCtrl
                            .sCOD_LOJA = _strItensRec.sCOD_LOJA
                            .sDTA_MOVIMENTACAO = _strItensRec.sDTA_ORCAMENTO
                            .sCOD_PRODUTO = _strItensRec.sCOD_PRODUTO
                            .sCOD_CID = _strItensRec.sCOD_CID
                            ' The code in column 61 and the lot number in column 74 come from the
                            ' grid row. The other fields come from the shared prescription
                            ' structure _strItensRec, plus the movement number and flag from
                            ' _strItensMov.
                            .sCOD_MS = System.Convert.ToString(dgvRow.Cells(61).Value).Trim
                            .sCOD_ORGAO = _strItensRec.sCOD_ORGAO
                            .sCOD_TIPO_DOCUMENTO = _strItensRec.sCOD_TIPO_DOCUMENTO
                            .sCOD_UF = _strItensRec.sCOD_UF
                            .sDSC_COMPRADOR = _strItensRec.sDSC_COMPRADOR
                            .sDSC_NOTIFICACAO = _strItensRec.sDSC_NOTIFICACAO
                            .sDSC_PACIENTE = _strItensRec.sDSC_PACIENTE
                            .sDTA_RECEITA = _strItensRec.sDTA_RECEITA
                            .sFLG_PROLONGADO = _strItensRec.sFLG_PROLONGADO
                            .sFLG_MOVIMENTACAO = _strItensMov.sFLG_MOVIMENTACAO
                            .sFLG_SEXO = _strItensRec.sFLG_SEXO
                            .sIDE_SEQFIS = _strItensRec.sIDE_SEQFIS
                            .sNRO_DOCUMENTO = _strItensRec.sNRO_DOCUMENTO
                            .sNRO_IDADE = _strItensRec.sNRO_IDADE
                            .sNRO_LOTE = System.Convert.ToString(dgvRow.Cells(74).Value).Trim
                            .sNRO_MOVIMENTACAO = _strItensMov.sNRO_MOVIMENTACAO
                            .sNRO_CEP = _strItensRec.sNRO_CEP
                            .sNOME_LOGRADOURO = _strItensRec.sNOME_LOGRADOURO
                            .sNRO_IMOVEL = _strItensRec.sNRO_IMOVEL
                            .sBAIRRO = _strItensRec.sBAIRRO
                            .sMUNICIPIO = _strItensRec.sMUNICIPIO
                            .sNRO_FONE = _strItensRec.sNRO_FONE
                            .dQTD_RECEITA = _strItensRec.dQTD_RECEITA
                            .sDSC_OBSERVACAO = _strItensRec.sDSC_OBSERVACAO
                        End With

                    End If

                End If

            End If

            dgvRow = Nothing

            AlimentaStructItemControlado = True

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro AlimentaStructItemControlado", MessageBoxButtons.OK, MessageBoxIcon.Error)

            AlimentaStructItemControlado = False

        End Try

    End Function

    ''' <summary>
    ''' Builds a fresh movement item for one kit component from the product row, the current sale
    ''' header and the parent item in _strItensMov. It returns True unless an exception is shown.
    ''' </summary>
    Private Function AlimentaStructItemKIT(ByRef strItensMovKIT As TB_ITENS_MOVIMENTACAO, _
                                           ByVal drProduto As DataRow, _
                                           ByVal sOperacao As String, _
                                           ByVal sEstado As String, _
                                           ByVal sCnpj As String, _
                                           ByVal dQtdPed As Decimal) As Boolean

        Dim dTot As New DataTable
        Dim drItens As DataRow

        Try

            strItensMovKIT = New TB_ITENS_MOVIMENTACAO

            AlimentaStructItemKIT = True

            drItens = drProduto

            With strItensMovKIT
                .sCOD_LOJA = _strVenda.sCOD_LOJA
                .sDTA_MOVIMENTACAO = _strVenda.sDTA_HRA_VENDA
                .sNRO_MOVIMENTACAO = _strVenda.sNRO_VENDA
                .sSTS_ITEM_MOVIMENTACAO = _strVenda.sSTS_VENDA
                .sCOD_PRODUTO = drItens("COD_PRODUTO")
                .sDSC_PRODUTO = drItens("DSC_PRODUTO")
                .sDSC_CLASSIFICACAO = drItens("DSC_CLASSIFICACAO").ToString
                .sFLG_OPERACAO = sOperacao
                .sCOD_LINHA_PRODUTO = Convert.ToString(drItens("COD_LINHA_PRODUTO").ToString).Trim
                .sCOD_ENDERECO_PRODUTO = Convert.ToString(drItens("COD_ENDERECO_PRODUTO").ToString).Trim
                .sCOD_UNIDADE = drItens("COD_UNIDADE").ToString
                .sCOD_VENDEDOR = _strItensMov.sCOD_VENDEDOR
                .sCURVA_ABCQ = drItens("CURVA_ABCQ").ToString
                .sCURVA_ABCV = drItens("CURVA_ABCV").ToString
                .sCURVA_RANKQ = drItens("CURVA_RANKQ").ToString
                .sCURVA_RANKV = drItens("CURVA_RANKV").ToString
                .sIDE_MAQUINA = _sTerminal
                .sDSC_OPERACAO = "VENDA"
                .sFLG_CONTROLE = drItens("FLAG_CONTROLE").ToString
                .sFLG_KIT = drItens("FLAG_KIT").ToString
                .sFLG_MOVIMENTACAO = "V"
                .sFLG_TROCA = "N"
                ' The component carries the negated sequence of its parent item; a parent at
                ' sequence 3 gives −3.
                .sIDE_SEQFIS = -(_strItensMov.sIDE_SEQFIS)

                ' Numeric columns are converted through their string form, so an empty value
                ' throws and the routine returns False.
                .dQTD_EMBALAGEM = CType(drItens("QTA_EMBALAGEM").ToString, Decimal)
                .dQTD_PEDIDO = dQtdPed
                ' The base is the unit sale price times the requested quantity; for example, 2.50
                ' × 4 gives 10.00.
                .dVLR_BASE = CType(drItens("VALOR_VENDA").ToString, Double) * dQtdPed
                .dVLR_COMPRA = CType(drItens("VALOR_COMPRA").ToString, Decimal)
                .dVLR_ITEM = CType(drItens("VALOR_VENDA").ToString, Decimal)

                ' When OperacaoFiscal returns True, the tax fields from the product row below are
                ' not copied into the item.
                If OperacaoFiscal(sEstado, sCnpj, strItensMovKIT) Then

                Else

                    .sCOD_COFINS = drItens("COD_COFINS").ToString.Trim
                    .sCOD_MVA = drItens("COD_MVA").ToString.Trim
                    .sCOD_ORIGEM = drItens("COD_ORIGEM").ToString.Trim
                    .sCOD_PIS = drItens("COD_PIS").ToString.Trim
                    .sCOD_SITUACAO = drItens("COD_SITUACAO").ToString.Trim
                    .sCOD_TRIBUTACAO = drItens("COD_TRIBUTACAO").ToString.Trim
                    .sFLG_COFINS = drItens("FLG_COFINS").ToString.Trim
                    .sFLG_PIS = drItens("FLG_PIS").ToString.Trim
                    .sDSC_CFOP = drItens("DSC_CFOP").ToString.Trim
                    .sNRO_CFOP = drItens("COD_CFOP").ToString.Trim
                    .dPER_SITUACAO = CType(drItens("PER_SITUACAO").ToString.Trim, Decimal)
                    .dPER_TRIBUTACAO = CType(drItens("PER_TRIBUTACAO").ToString.Trim, Decimal)

                    .dVLR_IPI = drItens("VLR_IPI")

                    .dPER_COFINS = drItens("PER_COFINS")
                    .dPER_PIS = drItens("PER_PIS")
                    ' The branch follows the tax code of the parent item in _strItensMov, and the
                    ' ICMS and substitution values are written to _strItensMov. The value is the
                    ' kit item's base times its rate over 100, passed to FormatDec with iCasasVlr;
                    ' for example, a base of 10.00 at 18 gives 1.80.
                    Select Case _strItensMov.sCOD_TRIBUTACAO
                        Case "F"
                            'somente subst.
                            _strItensMov.dVLR_ICMS = 0
                            _strItensMov.dVLR_SUBSTITUICAO = Auxiliares.Publicas.objAUX.FormatDec((.dVLR_BASE * .dPER_TRIBUTACAO / 100), iCasasVlr)
                        Case "T"
                            'somente icms proprio
                            _strItensMov.dVLR_ICMS = Auxiliares.Publicas.objAUX.FormatDec((.dVLR_BASE * .dPER_TRIBUTACAO / 100), iCasasVlr)
                            _strItensMov.dVLR_SUBSTITUICAO = 0
                        Case Else
                            'icms substituido ou isentos ou nao tributado
                            _strItensMov.dVLR_ICMS = 0
                            _strItensMov.dVLR_SUBSTITUICAO = 0
                    End Select
                End If

            End With

            drItens = Nothing

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AlimentaStructItemKIT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            AlimentaStructItemKIT = False
        End Try

    End Function

End Class
