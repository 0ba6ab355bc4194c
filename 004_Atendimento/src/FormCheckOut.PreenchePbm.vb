' Routes one sale item of a PBM purchase and then adds it to the checkout grid, printing it on the
' fiscal printer when one is in use. PreenchePbm picks a path from _sInfProd and the result of
' DuracaoPbm. An item can be split into one grid line per lot, added directly, added after an
' information message, or kept aside in _dtICartao. Every path that adds a grid line calls
' PreencheProdutoGridF3. That method checks stock, corrects the net value, prints the item and
' adds its net value to _strOrcamento.dVLR_ORCAMENTO. On failure the checkout screen is closed
' through EncerraTelaCheck.
Imports System.Data.SqlClient
Imports ImpressoraFiscal
Imports System.IO
Imports PBM.ClassPBM
Imports ImpressoraFiscal.Fiscal


Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

#Region " Variaveis "

#End Region

#Region " Preenche PBM "

    ''' <summary>
    ''' Returns True once the item has been handled, and False when a grid fill fails. drPrd is
    ''' changed in place. The ByRef lot table, prescription quantity and daily use are passed to
    ''' DuracaoPbm, and the values they hold after that call are copied onto each lot line.
    ''' </summary>
    Private Function PreenchePbm(ByRef drPrd As DataRow, ByVal iCount As Integer, ByRef dtLote As DataTable, ByRef dQtdReceita As Decimal, ByRef dUtilizacaoDia As Decimal) As Boolean
        'Salva dados da compra para controle do PBM'
        Dim iQtdPbm As Integer

        Try
            PreenchePbm = False
            ' The authorized quantity is saved before the lot loop overwrites QTD_PEDIDO, so it
            ' can be compared with the lot total afterwards.
            iQtdPbm = CInt(drPrd("QTD_PEDIDO"))
            Dim iQtdVenda As Integer

            ' AERO ANTI FLAMAS "CXC" NÃO ENTRA NO FLUXO DE LOTE
            If (_sInfProd.ToUpper = "N" OrElse _sInfProd = String.Empty) AndAlso DuracaoPbm(drPrd, dtLote, dQtdReceita, dUtilizacaoDia) Then
                ' Each lot row becomes its own grid line, and drPrd is reused for every pass. The
                ' sequence is iCount + i + 1, so iCount 3 with two lots gives "4" and "5".
                For i As Integer = 0 To dtLote.Rows.Count - 1
                    iQtdVenda += dtLote.Rows(i)("QTD_PEDIDO")
                    drPrd("QTD_PEDIDO") = dtLote.Rows(i)("QTD_PEDIDO")
                    drPrd("NRO_LOTE") = dtLote.Rows(i)("NRO_LOTE")
                    drPrd("DTA_VENCIMENTO") = dtLote.Rows(i)("DTA_VENCIMENTO")
                    drPrd("DTA_FABRICACAO") = dtLote.Rows(i)("DTA_FABRICACAO")
                    drPrd("QTD_UTILIZACAO_DIA") = dUtilizacaoDia
                    drPrd("QTD_RECEITA") = dQtdReceita
                    'divide o Valor liquido pela qtd de lotes, para nao duplicar valores quando imprimir
                    If i = 0 Then drPrd("VLR_LIQUIDO") = drPrd("VLR_LIQUIDO") / dtLote.Rows.Count

                    ' preecher o valor liquido caso desconto funcionario zerado
                    Dim valorItemDecimal1 As Decimal = 0
                    ' The net value is rebuilt from the unit price and this lot's quantity, minus
                    ' the three per-unit discounts. This replaces the division made on the first
                    ' pass. For example, price 10, quantity 2 and discounts 1, 0.5 and 0 give 20 -
                    ' 3 = 17.
                    valorItemDecimal1 = drPrd("VALOR_VENDA") * drPrd("QTD_PEDIDO")
                    valorItemDecimal1 -= ((drPrd("VLR_DESC_1") + drPrd("VLR_DESC_2") + drPrd("VLR_DESC_3")) * drPrd("QTD_PEDIDO"))
                    drPrd("VLR_LIQUIDO") = valorItemDecimal1

                    ' A failed grid fill closes the screen and returns False, and the remaining
                    ' lots are not processed.
                    If Not PreencheProdutoGridF3(drPrd, ProdutoDataGridView, True, CStr(iCount + (i + 1)), False, True, False) Then
                        MessageBox.Show(Me, "Erro ao Carregar Venda !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        EncerraTelaCheck(True)
                        Exit Function
                    End If
                Next
                ' The check runs only for PBM code "T". A mismatch between the authorized quantity
                ' and the lot total shows a warning, logs an occurrence of type "K" with the
                ' budget number and user, and closes the screen. The function still reaches the
                ' True result afterwards.
                If _strPbmAut.sCodPbm = "T" AndAlso iQtdPbm <> iQtdVenda Then
                    MessageBox.Show(Me, "Produto com Quantidade Diferente da Autorização !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Conexao.Util.Registra_Ocor(PbmLabel.Text.Trim & " Produto " & drPrd("COD_PRODUTO").ToString & " Quantidade PBM " & CStr(iQtdPbm) & " Diferente da Tela de Lote " & CStr(iQtdVenda),
                                      _oData.DToS(CDate(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"))), Almevik.ProPublicas.sCodLoja, "K", _strOrcamento.sNRO_ORCAMENTO, CStr(_drCaixa("COD_USUARIO_SISTEMA")), _oComandoLocal.Connection)
                    EncerraTelaCheck(True)
                End If
            ElseIf _sInfProd.ToUpper = "N" OrElse _sInfProd = String.Empty Then
                'PRODUTOS NORMAL E ANTIFLAMAS EX:(CXC)
                If Not PreencheProdutoGridF3(drPrd, ProdutoDataGridView, True, CStr(ProdutoDataGridView.Rows.Count + 1), False, True, False) Then
                    MessageBox.Show(Me, "Erro ao Carregar Venda !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    EncerraTelaCheck(True)
                    Exit Function
                End If
            ElseIf _sInfProd.ToUpper = "A" Then
                ' For "A" items, the description and formatted quantity are shown before the item
                ' is added to the grid.
                MessageBox.Show(Me,
                                drPrd("DSC_PRODUTO").ToString & " Qtde: " & Auxiliares.Publicas.objAUX.FormatDec(CStr(drPrd("QTD_PEDIDO")), Almevik.ProPublicas.iCasasQtd, True),
                                "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                If Not PreencheProdutoGridF3(drPrd, ProdutoDataGridView, True, CStr(ProdutoDataGridView.Rows.Count + 1), False, True, False) Then
                    MessageBox.Show(Me, "Erro ao Carregar Venda !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    EncerraTelaCheck(True)
                    Exit Function
                End If
            Else
                'RECEITA
                If _dtICartao.Columns.Count = 0 Then
                    For iCont As Integer = 0 To drPrd.Table.Columns.Count - 1
                        _dtICartao.Columns.Add(drPrd.Table.Columns(iCont).ColumnName)
                        _dtICartao.Columns(drPrd.Table.Columns(iCont).ColumnName).DataType = drPrd.Table.Columns(iCont).DataType
                    Next
                End If
                _dtICartao.ImportRow(drPrd)
            End If

            PreenchePbm = True
        Catch ex As Exception
            ' Callers receive the inner message prefixed with "Erro PreenchePBM".
            Throw New Exception("Erro PreenchePBM" & vbCrLf & ex.Message)
        End Try
    End Function

#End Region

#Region " Preenche grade itens F3 "

    ''' <summary>
    ''' Returns True only when the item reaches the grid-and-total step. When bEncontrou is True, no
    ''' grid row is added, but the value is still totalled. iSeq is the sequence text shown in the
    ''' new grid row.
    ''' </summary>
    Private Function PreencheProdutoGridF3(ByVal drItens As DataRow, ByRef dgvAux As DataGridView, ByVal bImprime As Boolean, ByRef iSeq As String, Optional ByVal bGeraMulti As Boolean = False, Optional ByVal bReceita As Boolean = True, Optional ByVal bEncontrou As Boolean = False) As Boolean
        Dim sErro As New String(String.Empty)
        Dim sMsg As New String(String.Empty)
        Dim sPasso As New String(String.Empty)
        Dim dPercTotDesc As Decimal = 0
        Dim dVlrTotDesc As Decimal = 0
        Dim dVlrLiquidoItensGrade As Decimal = 0
        ' The index starts at the last grid row. Before printing it is moved up by one, unless
        ' bGeraMulti is set, so it points at the row being added.
        Dim iAtualRowGrid As Integer = dgvAux.Rows.Count - 1

        Try
            PreencheProdutoGridF3 = False

            ' Only discounts 1 and 2 are summed here. Discount 3 is added after the early exits
            ' below.
            dPercTotDesc = drItens("PER_DESC_1") + drItens("PER_DESC_2")
            dVlrTotDesc = (drItens("VLR_DESC_1") + drItens("VLR_DESC_2")) * drItens("QTD_PEDIDO")

            ' Any earlier progress window is closed before a new one is opened.
            Auxiliares.Auxiliar.FechaShow(_oMsg)
            'MENSAGEM PROCESSANDO
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Imprimindo Item..."
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            ' For items with status "T" and a non-zero quantity, stock checks, value corrections
            ' and printing are skipped, and the item goes straight to the grid. A zero quantity
            ' returns False.
            If drItens("STS_ITEM_ORCAMENTO") = "T" Then
                If drItens("QTD_PEDIDO") <> 0 Then GoTo FimImprime
                GoTo CLOSEFUNC
            End If

            'SE FOR PARA CHECAR ESTOQUE
            If Not _bSemEstoque OrElse (drItens("FLAG_CONTROLE").ToString.Trim = "S") Then
                If Not _bF6 AndAlso (_sVenda <> "D" AndAlso _sVenda <> "C") Then
                    sPasso = "VerificaEstoque"
                    If Not FuncoesClass.VerificaEstoque(CDec(drItens("QTD_PEDIDO")), _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim, _
                            NroVendaTextBox.Text.Trim, drItens, _oComandoLocal, True, _bSemEstPsi, _bAutori) Then

                        ProdutoTextBox.Focus()
                        ProdutoTextBox.Select()
                        ProdutoTextBox.SelectAll()
                        GoTo CLOSEFUNC
                    End If
                End If
            End If

            ' A quantity of zero or less with a non-negative IDE_SEQFIS ends with False.
            If CDec(drItens("QTD_PEDIDO")) <= 0 AndAlso CInt(drItens("IDE_SEQFIS")) >= 0 Then GoTo CLOSEFUNC

            'F3 ZERA DESCONTO
            dPercTotDesc += drItens("PER_DESC_3")
            'Soma desconto para demonstrativo
            dVlrTotDesc += drItens("VLR_DESC_3") * drItens("QTD_PEDIDO")

            ' The exchange value is made positive before it is tested.
            If _strOrcamento.dVLR_TROCA < 0 Then _strOrcamento.dVLR_TROCA *= -1

            Dim dValorAuxiliar As Decimal = 0
            ' When an exchange value exists, VLR_LIQUIDO is set to quantity × (VLR_ITEM − the
            ' three discounts). Both branches below end at that value. For example, quantity 2,
            ' item 10 and discount 1 give 18. When VLR_ITEM is 0, the existing net value is kept.
            If _strOrcamento.dVLR_TROCA > 0 Then
                dValorAuxiliar = (CDec(drItens("QTD_PEDIDO")) * (drItens("VLR_ITEM") - ((drItens("VLR_DESC_1") + drItens("VLR_DESC_2")) + drItens("VLR_DESC_3"))))
                If drItens("VLR_ITEM") = 0 Then
                    dValorAuxiliar = drItens("VLR_LIQUIDO")
                End If

                If (dValorAuxiliar <> drItens("VLR_LIQUIDO")) Then
                    If (dValorAuxiliar > drItens("VLR_LIQUIDO")) Then
                        drItens("VLR_LIQUIDO") += (dValorAuxiliar - drItens("VLR_LIQUIDO"))
                    Else
                        drItens("VLR_LIQUIDO") -= (CDec(drItens("VLR_LIQUIDO")) - dValorAuxiliar)
                    End If
                End If
            End If

            ' A zero net value becomes 0.01, and VLR_ITEM goes up by 0.01. A negative value of
            ' -0.50 gives a correction of 0.51. If VLR_DESC_1 is larger than that, the correction
            ' comes out of discount 1 and the shown discount, leaving a net value of 0.01.
            ' Otherwise the item and sale prices are raised as well.
            If (drItens("VLR_LIQUIDO") <= 0) Then
                'SE O ITEM FICOU COM VALOR R$ 0,00 E QUANTIDADE MAIOR QUE "0", PROVAVELMENTE FICOU COM O DESCONTO FUNCIONARIO ZERADO
                'ASSIM, ESTAMOS APLICANDO PARA ELE O VALOR DIVIDINDO-O EM DOIS, PARA QUE O NF-E CONSIGA CALCULAR A TRIBUTAÇÃO
                If (drItens("VLR_LIQUIDO") = 0) Then
                    drItens("VLR_LIQUIDO") = 0.01
                    drItens("VLR_ITEM") += 0.01
                Else
                    dValorAuxiliar = drItens("VLR_LIQUIDO") * (-1)
                    dValorAuxiliar += 0.01

                    If (drItens("VLR_DESC_1") > dValorAuxiliar) Then
                        drItens("VLR_DESC_1") -= dValorAuxiliar
                        dVlrTotDesc -= dValorAuxiliar
                        drItens("VLR_LIQUIDO") += dValorAuxiliar
                    Else
                        drItens("VLR_LIQUIDO") += dValorAuxiliar
                        drItens("VLR_ITEM") += dValorAuxiliar
                        drItens("VALOR_VENDA") += dValorAuxiliar
                    End If
                End If
            End If

            ' bImprime is set to False here so it can serve as the retry-loop flag.
            If bImprime AndAlso _bEcf Then
                bImprime = False
                If Not bGeraMulti Then iAtualRowGrid += 1

                With drItens
                    sPasso = "Alimenta Estrutura"
                    _strPrdFiscal = New Item()
                    _strPrdFiscal.sCodigo = .Item("COD_PRODUTO")
                    _strPrdFiscal.sCodTributacao = Trim(.Item("COD_TRIBUTACAO").ToString)
                    ' The printer description joins the CEST, the classification and the product
                    ' description, each preceded by "#".
                    _strPrdFiscal.sDescricao = "#" & .Item("DSC_CEST").ToString.Trim & "#" & .Item("DSC_CLASSIFICACAO").ToString.Trim & "#" & .Item("DSC_PRODUTO").ToString.Trim
                    _strPrdFiscal.sQuantidade = Auxiliares.Publicas.objAUX.FormatDec(CStr(.Item("QTD_PEDIDO")), Almevik.ProPublicas.iCasasQtd, True)
                    _strPrdFiscal.sTipoDesconto = "$"
                    If .Item("PER_TRIBUTACAO") IsNot DBNull.Value Then
                        _strPrdFiscal.sTributacao = .Item("PER_TRIBUTACAO")
                    Else
                        _strPrdFiscal.sTributacao = "0,00"
                    End If
                    _strPrdFiscal.sUnidade = Trim(.Item("COD_UNIDADE").ToString)
                    _strPrdFiscal.sUnitario = Auxiliares.Publicas.objAUX.FormatDec(CStr(drItens("VALOR_VENDA")), Almevik.ProPublicas.iCasasVlr, True)
                    ' The discount sent to the printer is the total discount rounded to two
                    ' decimals.
                    _strPrdFiscal.sVlDesconto = Math.Round(dVlrTotDesc, 2)
                    _strPrdFiscal.iSisCsDcQt = Almevik.ProPublicas.iCasasQtd
                    _strPrdFiscal.iSisCsDcVl = Almevik.ProPublicas.iCasasVlr
                    _strPrdFiscal.sVlAcrescimo = "0"
                    _strPrdFiscal.sFlgArredondamento = "N"
                    _strEstPrdFiscal = New EstProduto()
                    _strEstPrdFiscal.sCodigo = .Item("COD_PRODUTO")
                    _strEstPrdFiscal.sSeqFis = iAtualRowGrid
                    _strEstPrdFiscal.sLiquido = Auxiliares.Publicas.objAUX.FormatDec(CStr(.Item("VLR_LIQUIDO")), Almevik.ProPublicas.iCasasVlr, True)
                End With

                ' The print is retried until it succeeds or the user answers No. A No returns
                ' False, and the item is not added to the grid or the total.
                Do While Not bImprime
                    Auxiliares.Auxiliar.FechaShow(_oMsg)
                    sPasso = "Imprimir"
                    ' The last argument is True when the item is the first grid row.
                    bImprime = ImprimeItemVenda(_drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper, sErro, _strPrdFiscal, _strEstPrdFiscal, iAtualRowGrid = 0)

                    If Not bImprime Then
                        If Not String.IsNullOrEmpty(sErro) Then MessageBox.Show(Me, sErro, "Erro Imprimir Item", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        If MessageBox.Show(Me, "Tenta Novamente ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                            bImprime = True
                            GoTo CLOSEFUNC
                        End If
                    End If
                Loop
            End If

' Status "T" items with a quantity jump here and skip printing.
FimImprime:

            Auxiliares.Auxiliar.FechaShow(_oMsg)

            sPasso = "AlimentaGridItensF3"
            If Not bEncontrou Then
                If dgvAux.ColumnCount = 0 Then
                    ' The grid layout is drawn only while the grid has no columns.
                    FuncoesClass.Desenhar(dgvAux, True)
                End If
                FuncoesClass.AlimentaGridItensF3(drItens, dgvAux, iSeq, dPercTotDesc, dVlrTotDesc, bReceita)
            End If

            'TOTALIZA VENDA
            _strOrcamento.dVLR_ORCAMENTO += drItens("VLR_LIQUIDO")
            dgvAux.CurrentCell.Selected = False
            PreencheProdutoGridF3 = True

CLOSEFUNC:
        Catch ex As Exception
            ' The error is appended to a text file in the current working directory. It is then
            ' rethrown with the step name held in sPasso.
            IO.File.AppendAllText("PreencheProdutoGridF3_err.txt", ex.Message & vbCr & ex.StackTrace)
            PreencheProdutoGridF3 = False
            Throw New Exception("Erro PreencheProdutoGridF3 (" & sPasso & ")" & vbCrLf & ex.Message)
        Finally
            ' The progress window is closed on every exit, including the GoTo CLOSEFUNC paths.
            Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try
    End Function
#End Region

End Class
