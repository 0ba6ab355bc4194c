' Keeps the lot data and the stock database in step with the product grid of a goods-receipt form,
' and shows the details of one grid row. AtualizaDataSet rebuilds the shared _dsLote dataset from
' the grid's lots. Lots it cannot find there are sent to a FormPrVcto dialog for their expiry and
' manufacture dates. AtualizaEstoque turns each received grid row into SQL text, appends it with
' _slote to the shared _sAux, runs it through _oComando and _oAdo as one command, and records
' occurrences. AtualizaGrid copies the current or last grid row into the detail fields.
Imports Conexao.Util
Imports Auxiliares
Imports Conexao
Imports Almevik
Imports System.IO

Partial Public Class FormRecPen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a one-row table for each distinct product and lot pair that ends up with both dates.
    ''' It then replaces _dsLote with a dataset made only of those tables. Errors are shown in a
    ''' message box and not rethrown, so the caller never learns that the rebuild stopped.
    ''' </summary>
    Private Sub AtualizaDataSet()
        Dim dsNovo As New DataSet
        ' Snapshot of the grid. RECEBIDO is typed Decimal so the Compute SUM below adds numbers;
        ' the other columns take the default String type.
        Dim dtGridLocal As New DataTable
        ' Holds one row per product and lot that got both dates; its rows alone drive the new
        ' dataset.
        Dim dtValidar As New DataTable
        Dim dtDsLoca As New DataTable
        Dim sProduto As String = String.Empty
        Dim sLote As String = String.Empty
        Dim sVenc As String = String.Empty
        Dim sFabr As String = String.Empty
        Dim sTable As String = String.Empty
        Dim iQtd As Integer
        Dim iInd As Integer
        Dim dtLocateRows() As DataRow
        Dim bAltera As Boolean = False
        Dim bAdicionou As Boolean = False

        Try
            ' The tables are created fresh here, so the column-count checks below always pass and
            ' the schema is built on every call.
            dtGridLocal = New DataTable
            dtValidar = New DataTable
            dtDsLoca = New DataTable

            'jogando grid para dt
            If (dtGridLocal.Columns.Count = 0) Then
                With dtGridLocal.Columns
                    .Add("INDICE")
                    .Add("CODIGO")
                    .Add("LOTE")
                    .Add("RECEBIDO", GetType(Decimal))
                End With
            End If

            If (dtValidar.Columns.Count = 0) Then
                With dtValidar.Columns
                    .Add("QTD")
                    .Add("VENCIMENTO")
                    .Add("FABRICACAO")
                    .Add("LOTE")
                    .Add("CODIGO")
                    .Add("INDICE")
                End With
            End If

            ' The grid's ORDEM cell becomes INDICE, which later forms part of the lot table names.
            For iCont As Integer = 0 To ProdutosDataGridView.Rows.Count - 1
                dtGridLocal.Rows.Add(ProdutosDataGridView.Rows(iCont).Cells("ORDEM").Value,
                                 ProdutosDataGridView.Rows(iCont).Cells("CODIGO").Value,
                                 ProdutosDataGridView.Rows(iCont).Cells("LOTE").Value,
                                 ProdutosDataGridView.Rows(iCont).Cells("RECEBIDO").Value)
            Next

            'Montando um dataset comparando com o grid para saber se já existe..
            For iContGrid As Integer = 0 To dtGridLocal.Rows.Count - 1
                With dtGridLocal.Rows(iContGrid)
                    sProduto = .Item("CODIGO")
                    sLote = .Item("LOTE")
                    ' Row order number, used to match and to name per-row tables such as product
                    ' "123" with index 4 giving "1234".
                    iInd = CInt(.Item("INDICE"))
                End With
                ' Reset for each row so a cancel or the dates of one lot do not carry into the next.
                bAltera = False
                ' Without this reset, dates found for one lot would satisfy the checks for the
                ' next lot and skip its dialog.
                sVenc = String.Empty
                sFabr = String.Empty

                'verifica se o registro existe na tabela vencimento/qtd/lote/fabricacao
                If sLote <> String.Empty Then
                    dtLocateRows = Nothing
                    ' Filters are built by concatenation, so a single quote inside a code or lot
                    ' makes the expression invalid; the exception ends the method in the Catch.
                    dtLocateRows = dtValidar.Select("CODIGO ='" & sProduto & "' AND LOTE = '" & sLote & "'")

                    'Se não existe
                    If dtLocateRows.Length = 0 Then
                        'Pega a qtd de produtos a validar
                        iQtd = dtGridLocal.Compute("SUM(RECEBIDO)", "LOTE ='" & sLote & "' AND CODIGO ='" & sProduto & "'")
                        ' iQtd above is the sum of RECEBIDO over every grid row with this code and
                        ' lot. For example, rows of 2 and 3 give 5. The Decimal sum is rounded on
                        ' assignment to Integer.
                        For iTb = 0 To _dsLote.Tables.Count - 1
                            sTable = _dsLote.Tables(iTb).TableName

                            ' A table belongs to this row if its name is the bare code or the code
                            ' followed by the index. If no table matches, no dates are found, no
                            ' dialog opens and the lot is dropped from the rebuilt dataset.
                            If sProduto = sTable OrElse (sProduto & iInd.ToString) = sTable Then
                                dtLocateRows = Nothing
                                dtLocateRows = _dsLote.Tables(iTb).Select("LOTE='" & sLote & "'")

                                ' The first matching row supplies the dates, and Exit For stops
                                ' the scan of the remaining tables.
                                If dtLocateRows.Length > 0 Then
                                    'Se já existe no dataset apenas recupera as informações
                                    sVenc = dtLocateRows(0).Item("VENCIMENTO")
                                    sFabr = dtLocateRows(0).Item("FABRICACAO")
                                    Exit For
                                Else
                                    'Se não existe vai ter que abrir o formulário para a consistência
                                    If Not bAltera AndAlso sVenc = String.Empty Then
                                        ' Only one dialog instance is kept in _oVenc; the previous
                                        ' one is disposed before a new one is made.
                                        If Not _oVenc Is Nothing Then _oVenc.Dispose()
                                        _oVenc = New FormPrVcto
                                        _oVenc.sCodProd = sProduto
                                        _oVenc.dQtd = iQtd
                                        ' The dialog gets the same _dsLote reference that is being
                                        ' rebuilt.
                                        _oVenc.dsLote = _dsLote

                                        _oVenc.Qtd1TextBox.Text = iQtd
                                        _oVenc.Lote1TextBox.Text = sLote
                                        _oVenc.Lote1TextBox.Enabled = False
                                        _oVenc.Qtd2TextBox.Enabled = False
                                        ' Modal, so the result below is read only after the user
                                        ' closes the dialog.
                                        _oVenc.ShowDialog(Me)
                                        'verifica o que retornou
                                        If _oVenc.dtLote.Rows.Count > 0 Then
                                            sVenc = _oVenc.dtLote.Rows(0).Item("VENCIMENTO")
                                            sFabr = _oVenc.dtLote.Rows(0).Item("FABRICACAO")

                                        Else
                                            'Se cancelou limpa o lote do grid para não considerar.
                                            For iCtd = 0 To ProdutosDataGridView.RowCount - 1
                                                If ProdutosDataGridView.Rows(iCtd).Cells("CODIGO").Value = sProduto AndAlso
                                                    ProdutosDataGridView.Rows(iCtd).Cells("LOTE").Value = sLote Then
                                                    ProdutosDataGridView.Rows(iCtd).Cells("LOTE").Value = String.Empty

                                                End If
                                            Next
                                            ' Blocks the insert below, so a cancelled lot is left
                                            ' out of dtValidar.
                                            bAltera = True

                                        End If

                                    End If

                                End If

                            End If

                        Next

                        'ok vai inserir no formulario
                        If Not bAltera AndAlso sVenc <> String.Empty AndAlso sFabr <> String.Empty AndAlso sLote <> String.Empty Then
                            ' Values follow dtValidar's column order: QTD, VENCIMENTO, FABRICACAO,
                            ' LOTE, CODIGO, INDICE.
                            dtValidar.Rows.Add(iQtd, sVenc, sFabr, sLote, sProduto, iInd)

                        End If

                    End If


                End If

            Next

            'montando um novo dataset somente com info do grid
            For i = 0 To dtValidar.Rows.Count - 1
                dtDsLoca = New DataTable
                If (dtDsLoca.Columns.Count = 0) Then
                    With dtDsLoca.Columns
                        .Add("QTD")
                        .Add("VENCIMENTO")
                        .Add("FABRICACAO")
                        .Add("LOTE")
                    End With
                End If

                'adicionando
                With dtValidar.Rows(i)
                    dtDsLoca.Rows.Add(.Item("QTD"), .Item("VENCIMENTO"), .Item("FABRICACAO"), .Item("LOTE"))
                    dtDsLoca.TableName = .Item("CODIGO") & .Item("INDICE")
                    dsNovo.Tables.Add(dtDsLoca)
                    bAdicionou = True

                End With

            Next

            'Importando novo dataset
            If bAdicionou OrElse dtValidar.Rows.Count = 0 Then
                ' bAdicionou is true whenever dtValidar has rows, so the two conditions cover
                ' every case that reaches here. With no validated lots, _dsLote becomes an empty
                ' dataset.
                _dsLote.Tables.Clear()
                _dsLote = dsNovo

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AtualizaDataSet", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' sData goes into each stock update and into the error text. With bEstoque False, no per-row
    ''' SQL is built, but the pending _sAux and _slote are still run. It returns False only when
    ''' that command fails. Other errors are logged and rethrown, never returned as False.
    ''' </summary>
    Private Function AtualizaEstoque(ByVal sData As String, ByVal bEstoque As Boolean) As Boolean
        Dim dtKit As New DataTable
        Dim bOk As Boolean
        Dim sInserir As String = String.Empty
        Dim sLoteAux As String = String.Empty
        Dim dTot As Decimal = 0
        Dim dValor As Decimal = 0
        Dim dTotPMU As Decimal = 0
        Dim dValorPMU As Decimal = 0
        Dim dQtdStq As Decimal = 0
        Dim dconv As Decimal
        Dim oStream As StreamWriter = Nothing

        Try
            bOk = True

            'Animação
            Call FechaShow(_oMsg)
            ' Any earlier alert is closed first; the Finally block closes this one on every path.
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Atualizando Estoque..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Show(Me)
            _oMsg.Refresh()
            sInserir = String.Empty

            'Atualiza Estoque
            If bEstoque Then
                For i As Integer = 0 To ProdutosDataGridView.Rows.Count - 1
                    'Animação na label 
                    _oMsg.lblMSG.Text = "Atualizando Estoque"
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()

                    ' Only rows with a positive received quantity produce SQL and lot checks; rows
                    ' at zero are skipped entirely.
                    If ProdutosDataGridView.Rows(i).Cells("RECEBIDO").Value > 0 Then

                        dValor = ProdutosDataGridView.Rows(i).Cells("UNITARIO").Value
                        ' Adds the note's substitution percentage to the unit cost: 10.00 at 5
                        ' becomes 0.50 + 10.00 = 10.50.
                        If _strNota.dPerSubsCusto > 0 Then
                            dValor = (dValor * _strNota.dPerSubsCusto) / 100 + dValor
                        End If

                        ' The factor is 1 when there is no converter but there is a package size.
                        ' Otherwise the package size itself is used, including when it is zero.
                        If ProdutosDataGridView.Rows(i).Cells("CONVERSOR").Value <= 0 AndAlso ProdutosDataGridView.Rows(i).Cells("EMBALAGEM").Value > 0 Then
                            dconv = 1
                        Else
                            dconv = ProdutosDataGridView.Rows(i).Cells("EMBALAGEM").Value
                        End If

                        ' CalcImposto.PMU receives the adjusted unit cost, the received quantity,
                        ' the factor, the row's tax, freight and other-cost cells, and the note
                        ' and shop settings. Its result is passed through objAUX.FormatDec before
                        ' use.
                        dValorPMU = objAUX.FormatDec(CalcImposto.PMU(Me, dValor,
                                                     ProdutosDataGridView.Rows(i).Cells("RECEBIDO").Value,
                                                     dconv,
                                                     ProdutosDataGridView.Rows(i).Cells("CFOP").Value,
                                                     ProdutosDataGridView.Rows(i).Cells("DESCONTO").Value,
                                                     ProdutosDataGridView.Rows(i).Cells("SUBSTITUICAO").Value,
                                                     ProdutosDataGridView.Rows(i).Cells("IPI").Value,
                                                     _strNota.dPerRepasse,
                                                     ProdutosDataGridView.Rows(i).Cells("CODIGO").Value,
                                                     _drFabricante.Item("COD_FABRICANTE").ToString,
                                                     _sCodLoja, _sCustoPon, _sCfopBon, ProdutosDataGridView.Rows(i).Cells("FRETE").Value, ProdutosDataGridView.Rows(i).Cells("OUTROS").Value, ProdutosDataGridView.Rows(i).Cells("MVA").Value, ProdutosDataGridView.Rows(i).Cells("VLRFCP").Value), 8, True)

                        ' Uses the same test as the factor above. For example, RECEBIDO 3 with
                        ' EMBALAGEM 12 and a converter gives a stock quantity of 36 and a PMU
                        ' multiplied by 12. Without a converter, the quantity stays 3 and the PMU
                        ' is unchanged.
                        If ProdutosDataGridView.Rows(i).Cells("CONVERSOR").Value <= 0 AndAlso ProdutosDataGridView.Rows(i).Cells("EMBALAGEM").Value > 0 Then
                            dTot = ProdutosDataGridView.Rows(i).Cells("RECEBIDO").Value
                            dTotPMU = ProdutosDataGridView.Rows(i).Cells("RECEBIDO").Value
                            dValorPMU = dValorPMU
                        Else
                            dTot = ProdutosDataGridView.Rows(i).Cells("RECEBIDO").Value * ProdutosDataGridView.Rows(i).Cells("EMBALAGEM").Value
                            dTotPMU = ProdutosDataGridView.Rows(i).Cells("RECEBIDO").Value * ProdutosDataGridView.Rows(i).Cells("EMBALAGEM").Value
                            dValorPMU = dValorPMU * ProdutosDataGridView.Rows(i).Cells("EMBALAGEM").Value
                        End If

                        ' Caps the value at the largest figure this code writes.
                        If dValorPMU > 9999999999.99999 Then
                            dValorPMU = 9999999999.99999D
                        End If

                        ' The movement uses dTotPMU, which equals dTot in both branches. Each
                        ' statement ends with a line break so the batch holds one command per
                        ' line.
                        sInserir &= ClassComando.Inserir_Info_Estoque(ProdutosDataGridView.Rows(i).Cells("CODIGO").Value, "E", dTotPMU, "R", "A", _sCodLoja, ProPublicas.sUser) & vbCrLf

                        'Força a linha do estoque não comprometido
                        sInserir &= ClassComando.UpdateEstoque(dTot, dValorPMU, sData, _sCodLoja, ProdutosDataGridView.Rows(i).Cells("CODIGO").Value)


                        'KIT
                        If ProdutosDataGridView.Rows(i).Cells("KIT").Value IsNot Nothing AndAlso ProdutosDataGridView.Rows(i).Cells("KIT").Value.ToString = "S" AndAlso
                            drEmpresa.Item("FLG_KIT").ToString = "S" Then
                            ' Kit components are posted only when the row is a kit and the company
                            ' has FLG_KIT "S". Each component moves RECEBIDO × QTA_PEDIDO at its
                            ' own VALOR_PMU, with no package factor. For example, 2 kits with a
                            ' component quantity of 3 move 6 units.
                            dtKit = New DataTable
                            _oComando.CommandText = ClassComando.Kit(ProdutosDataGridView.Rows(i).Cells("CODIGO").Value, _sCodLoja)
                            ' A failed read or an empty component list skips the components
                            ' silently; the kit row itself is already posted.
                            If _oAdo.GenericReadSql(dtKit, _oComando, "Kit", Nothing) Then
                                If dtKit.Rows.Count > 0 Then
                                    'Atualiza os valores do Kit Antes de lançar o Kit
                                    For iKit As Integer = 0 To dtKit.Rows.Count - 1
                                        sInserir &= ClassComando.Inserir_Info_Estoque(dtKit.Rows(iKit).Item("COD_PRODUTO"), "E", ProdutosDataGridView.Rows(i).Cells("RECEBIDO").Value * dtKit.Rows(iKit).Item("QTA_PEDIDO"), "R", "A", _sCodLoja, ProPublicas.sUser) & vbCrLf
                                        sInserir &= ClassComando.UpdateEstoque(ProdutosDataGridView.Rows(i).Cells("RECEBIDO").Value * dtKit.Rows(iKit).Item("QTA_PEDIDO"), dtKit.Rows(iKit).Item("VALOR_PMU"), sData, _sCodLoja, dtKit.Rows(iKit).Item("COD_PRODUTO"))
                                    Next
                                End If
                            End If
                        End If

                        ' Reduces the pending quantity by the received amount. VerificaLote then
                        ' checks this row's code and order, and its messages collect in sLoteAux
                        ' for logging after the command runs.
                        sInserir &= ClassComando.AtuPend(False, ProdutosDataGridView.Rows(i).Cells("CODIGO").Value, _sCodLoja, ProdutosDataGridView.Rows(i).Cells("RECEBIDO").Value)

                        ' Catalogue prices, package size and margin are rewritten only when
                        ' _bValores is set and the row is flagged ALTERACAD "S".
                        If _bValores AndAlso ProdutosDataGridView.Rows(i).Cells("ALTERACAD").Value IsNot Nothing AndAlso ProdutosDataGridView.Rows(i).Cells("ALTERACAD").Value = "S" Then
                            sInserir &= ClassComando.AtualizaValores(ProdutosDataGridView.Rows(i).Cells("CODIGO").Value, _sCodLoja, ProdutosDataGridView.Rows(i).Cells("COMPRA").Value, ProdutosDataGridView.Rows(i).Cells("VENDA").Value, ProdutosDataGridView.Rows(i).Cells("EMBALAGEM").Value, ProdutosDataGridView.Rows(i).Cells("MARGEM").Value)
                        End If

                        'Verificando lote
                        sLoteAux = sLoteAux & VerificaLote(Trim(ProdutosDataGridView.Rows(i).Cells("CODIGO").Value), Trim(ProdutosDataGridView.Rows(i).Cells("ORDEM").Value), False)


                    End If

                Next

            End If

            ' If bEstoque is True and no row was received, nothing runs and True is returned.
            ' Otherwise the batch is appended to _sAux, followed by _slote, and everything is sent
            ' as a single command.
            If Not bEstoque OrElse sInserir <> String.Empty Then
                _sAux &= sInserir
                _sAux &= _slote
                _oComando.CommandText = _sAux

                ' On failure, the occurrence records the full command text, note, order id and
                ' supplier.
                If Not _oAdo.GenericExecSqlNonQuery(_oComando, True) Then
                    bOk = False

                    Try
                        Call Registra_Ocor("Não Foi Possível Atualizar Estoque !" & vbCrLf & _oComando.CommandText & vbCrLf &
                                       " Nota = " & Trim(NotaTextBox.Text) & " IDE_PEDIDO = " & _drPedido.Item("IDE_PEDIDO") &
                                       " Fornecedor " & CStr(_drFabricante.Item("COD_FABRICANTE").ToString), _oData.DToST(drEmpresa.Item("DTA_FATURAMENTO")), _sCodLoja, "G", NotaTextBox.Text, sUser)
                    Catch ex As Exception
                        ' A failure to log becomes an exception. The outer Catch logs it again and
                        ' rethrows it, so the caller gets an exception instead of False.
                        Throw New Exception("Erro AtualizaEstoque - OcorrenciaNaoNota" & vbCrLf & ex.Message)
                    End Try

                Else

                    ' Runs only after a successful command; the lot messages gathered row by row
                    ' are logged as one occurrence.
                    If sLoteAux <> String.Empty Then

                        Try
                            Call Registra_Ocor("NOTA: " & NotaTextBox.Text & " Fabricante: " & _drFabricante.Item("cod_fabricante").ToString & " " &
                                       sLoteAux, _oData.DToST(drEmpresa.Item("DTA_FATURAMENTO")), _sCodLoja, "G", NotaTextBox.Text, sUser)
                        Catch ex As Exception
                            Throw New Exception("Erro AtualizaEstoque - OcorrenciaNota" & vbCrLf & ex.Message)
                        End Try

                    End If

                    ' A final VerificaLote call with an empty code, 0 and True; any text it
                    ' returns is logged as a separate occurrence.
                    sLoteAux = VerificaLote(String.Empty, 0, True)
                    Try
                        If sLoteAux <> String.Empty Then
                            Call Registra_Ocor("NOTA: " & NotaTextBox.Text & " Fabricante: " & _drFabricante.Item("cod_fabricante").ToString & " " &
                                               sLoteAux, _oData.DToST(drEmpresa.Item("DTA_FATURAMENTO")), _sCodLoja, "G", NotaTextBox.Text, sUser)
                        End If
                    Catch ex As Exception
                        Throw New Exception("Erro AtualizaEstoque - OcorrenciaLote" & vbCrLf & ex.Message)
                    End Try


                End If

            End If

        Catch ex As Exception

            ' Passes _oComando.Connection and uses DToS, unlike the DToST calls above, then
            ' rethrows with sData added to the message.
            Call Registra_Ocor("Erro Atualiza Estoque (" & _bXml & "): " & vbCrLf &
                                       " LOTES: " & _slote & vbCrLf & ex.Message, _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")), ProPublicas.sCodLoja, "G", NotaTextBox.Text, sUser, _oComando.Connection)
            Throw New Exception("Erro AtualizaEstoque (" & sData & ")" & vbCrLf & ex.Message)


        Finally
            ' Closes the alert whether the update succeeded, failed or threw.
            Call FechaShow(_oMsg)
            If oStream IsNot Nothing Then
                oStream.Close()

            End If

        End Try

        Return bOk

    End Function

    ''' <summary>
    ''' Runs when the grid is enabled or when bUltimo forces it. It uses the last row if bUltimo is
    ''' set and rows exist, and otherwise the current cell's row. With no current cell, the
    ''' NullReferenceException ends in the message box.
    ''' </summary>
    Private Sub AtualizaGrid(ByVal bUltimo As Boolean)
        Dim iCont As Integer = -1
        Dim sTipoTrib As String = String.Empty

        Try
            If ProdutosDataGridView.Enabled OrElse bUltimo Then
                Call LimpaInfo()
                ItensLabel.Text = objAUX.FormatDec(_dItens, iCasasQtd, True)

                If bUltimo AndAlso ProdutosDataGridView.RowCount > 0 Then
                    iCont = ProdutosDataGridView.RowCount - 1
                Else
                    iCont = ProdutosDataGridView.CurrentCell.RowIndex
                End If

                With ProdutosDataGridView.Rows(iCont)
                    If .Cells("TRIBUTADO").Value IsNot Nothing Then
                        ' GetCodTab maps TRIBUTADO to a type. "T" fills base, ICMS and IPI; "F"
                        ' fills base and substitution; "I" fills the exempt value. Any other type
                        ' leaves those fields as LimpaInfo left them.
                        sTipoTrib = GetCodTab(.Cells("TRIBUTADO").Value, "TRIBUTACAO")
                    End If

                    If sTipoTrib = "T" Then
                        'Base
                        BaseTextBox.Text = .Cells("LIQUIDO").Value

                        'Percetual
                        PercTextBox.Text = objAUX.FormatDec(.Cells("ICMS").Value, iCasasVlr, True)

                        'Ipi
                        IpiTextBox.Text = objAUX.FormatDec(.Cells("IPI").Value, iCasasVlr, True)

                    ElseIf sTipoTrib = "F" Then
                        'Base
                        BaseTextBox.Text = .Cells("LIQUIDO").Value

                        'Substituição
                        SubstituicaoTextBox.Text = objAUX.FormatDec(.Cells("SUBSTITUICAO").Value, iCasasVlr, True)

                    ElseIf sTipoTrib = "I" Then
                        IsentoTextBox.Text = .Cells("LIQUIDO").Value


                    End If

                    'Aliquota
                    If .Cells("TRIBUTACAO").Value IsNot Nothing Then
                        ' A missing rate shows the literal "0,00%".
                        PercLabel.Text = objAUX.FormatDec(.Cells("TRIBUTACAO").Value, 2, True) & "%"
                    Else
                        PercLabel.Text = "0,00" & "%"
                    End If

                    If .Cells("RECEBIDO").Value IsNot Nothing Then
                        ' Shows the raw received value, while RecebidoTextBox below shows it
                        ' formatted.
                        TotalLabel.Text = .Cells("RECEBIDO").Value
                    End If

                    'Liquido
                    If .Cells("LIQUIDO").Value IsNot Nothing Then
                        ValorLabel.Text = .Cells("LIQUIDO").Value
                    End If

                    'Estoque
                    If .Cells("ESTOQUE").Value IsNot Nothing Then
                        EstoqueLabel.Text = objAUX.FormatDec(.Cells("ESTOQUE").Value.ToString, iCasasQtd, True)
                    End If

                    'Embalagem
                    If .Cells("EMBALAGEM").Value IsNot Nothing Then
                        EmbalagemLabel.Text = objAUX.FormatDec(.Cells("EMBALAGEM").Value, iCasasQtd, True)
                    End If

                    'Produto
                    If .Cells("DESCRICAO").Value IsNot Nothing Then
                        ProdutoTextBox.Text = .Cells("DESCRICAO").Value
                    End If

                    'Qtd do pdv
                    If .Cells("RECEBIDO").Value IsNot Nothing Then
                        RecebidoTextBox.Text = objAUX.FormatDec(.Cells("RECEBIDO").Value, iCasasQtd, True)
                    End If

                    'Ipi do pdv
                    If .Cells("IPI").Value IsNot Nothing Then
                        ' Sets IPI for every tax type, so "F" and "I" rows also show it, and it
                        ' overwrites the value set in the "T" branch.
                        IpiTextBox.Text = objAUX.FormatDec(.Cells("IPI").Value, iCasasVlr, True)
                    End If


                End With

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AtualizaGrid ", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

End Class
