' Builds and stores inventory movement data for this form. A transfer entry note is read from the
' order's stored note data plus the form's company row; a CFOP is resolved for each item, and
' everything is inserted through one command. Lot entry dialogs are opened for the current
' product, and the lots they return are merged into the shared _dsLote dataset. A grid scan sums
' returned quantities of earlier rows with the same product code, and a product search hands a
' found row to CarregaProd. All database work goes through the form's shared _oComando and _oAdo,
' so each step sets CommandText and parameters right before executing, and the lot dialogs read
' COD_PRODUTO from the _drProduto row that the search sets.
Imports Conexao
Imports Auxiliares

Partial Public Class FormInv006
    Inherits System.Windows.Forms.Form

#Region "Declarações"

#End Region

#Region "Functions"

#Region "Metodos Privados"

    ''' <summary>
    ''' Returns True only when the final insert reports success; a failed note read or a result with
    ''' no tables leaves the default False. It exits with False when a product's fiscal lookup
    ''' returns a row with an empty COD_CFOP. sIdePedido selects the stored note, sNroTrans is
    ''' copied onto every item, and sFlgOperacao becomes the note's FLAG_SITUACAO. Any exception is
    ''' rethrown with the method name prefixed, including CDec on a null column.
    ''' </summary>
    Private Function Nota_Transf(ByVal sIdePedido As String, ByVal sNroTrans As String, ByVal sFlgOperacao As String) As Boolean

        ' Filled from the first row of result table 0 and marked with flag "L"; its fields stay at
        ' their defaults when that table has no rows.
        Dim _oNota As New ClassNota.Nota.NotaCliente          'Dados Cliente
        ' Filled from the form's already loaded _drEmpresa row rather than from the note query.
        Dim _oEmpresa As New ClassNota.Nota.NotaCliente          'Dados Empresa
        ' Starts with a single element and is resized to one slot per item row when table 2 has
        ' rows; otherwise the single default element is what goes to the insert.
        Dim _oProdutos(0) As ClassNota.Nota.NotaProduto        'Produtos

        ' Receives the header values from table 1; when that table is empty its fields keep their
        ' defaults.
        Dim _oVenda As CommandMovimentacao.Nota                 'Dados da Nota

        Dim dsNota As New DataSet
        Dim sCfop As String = String.Empty
        Dim sCfopDe As String = String.Empty
        Dim sCfopPara As String = String.Empty

        Dim dtProduto As New DataTable
        Dim dQtde As Decimal = 0

        ' @PRODUTO is replaced with the item description before the warning is shown.
        Dim sProdutoSemCFOP As String = "Produto @PRODUTO Sem Operação Fiscal Cadastrada."

        Try

            ' SelectNota builds the whole command from the order id; the code then expects table 0
            ' for the store data, table 1 for the note header and table 2 for the items.
            _oComando.CommandText = CommandMovimentacao.SelectNota(sIdePedido)
            If _oAdo.GenericReadSql(dsNota, _oComando, "Nota") Then

                If dsNota.Tables.Count > 0 Then
                    '----------------------------------------------------
                    '-                Dados da Empresa                  -
                    '----------------------------------------------------
                    _oEmpresa.sCodCliente = Trim(_drEmpresa.Item("COD_LOJA").ToString)
                    _oEmpresa.sBairro = Trim(_drEmpresa.Item("DSC_BAIRRO").ToString)
                    _oEmpresa.sComplemento = Trim(_drEmpresa.Item("DSC_COMPLEMENTO").ToString)
                    _oEmpresa.sDscEndereco = Trim(_drEmpresa.Item("DSC_ENDERECO").ToString)
                    _oEmpresa.sDscEstadual = Trim(_drEmpresa.Item("DSC_INSCRICAO_ESTADUAL").ToString)
                    _oEmpresa.sDscRazao = Trim(_drEmpresa.Item("DSC_RAZAO_SOCIAL").ToString)
                    ' Email, DDD and property number are set empty for the company because
                    ' _drEmpresa is not read for them.
                    _oEmpresa.sEmail = String.Empty
                    _oEmpresa.sMunicipio = Trim(_drEmpresa.Item("DSC_MUNICIPIO").ToString)
                    _oEmpresa.sNroCep = Trim(_drEmpresa.Item("NRO_CEP").ToString)
                    _oEmpresa.sNroCnpj = Trim(_drEmpresa.Item("NRO_CNPJ").ToString)
                    _oEmpresa.sNroDDD = String.Empty
                    _oEmpresa.sNroImovel = String.Empty
                    _oEmpresa.sNroTel = Trim(_drEmpresa.Item("NRO_TELEFONE").ToString)
                    _oEmpresa.sUF = Trim(_drEmpresa.Item("UF").ToString).ToUpper

                    '----------------------------------------------------
                    '-                 Dados do Cliente                 -
                    '----------------------------------------------------
                    If dsNota.Tables(0).Rows.Count > 0 Then
                        _oNota.sCodCliente = Trim(dsNota.Tables(0).Rows(0).Item("COD_LOJA").ToString)
                        _oNota.sBairro = Trim(dsNota.Tables(0).Rows(0).Item("DSC_BAIRRO").ToString)
                        _oNota.sDscEndereco = Trim(dsNota.Tables(0).Rows(0).Item("DSC_ENDERECO").ToString)
                        _oNota.sDscEstadual = Trim(dsNota.Tables(0).Rows(0).Item("DSC_INSCRICAO_ESTADUAL").ToString)
                        _oNota.sDscRazao = Trim(dsNota.Tables(0).Rows(0).Item("DSC_RAZAO_SOCIAL").ToString)
                        _oNota.sMunicipio = Trim(dsNota.Tables(0).Rows(0).Item("DSC_MUNICIPIO").ToString)
                        _oNota.sNroCep = Trim(dsNota.Tables(0).Rows(0).Item("NRO_CEP").ToString)
                        _oNota.sNroCnpj = Trim(dsNota.Tables(0).Rows(0).Item("NRO_CNPJ").ToString)
                        _oNota.sNroDDD = Trim(dsNota.Tables(0).Rows(0).Item("NRO_DDD").ToString)
                        _oNota.sNroImovel = Trim(dsNota.Tables(0).Rows(0).Item("NRO_IMOVEL").ToString)
                        _oNota.sNroTel = Trim(dsNota.Tables(0).Rows(0).Item("NRO_TELEFONE").ToString)
                        _oNota.sUF = Trim(dsNota.Tables(0).Rows(0).Item("UF").ToString).ToUpper
                        _oNota.sFlagCliente = "L"
                    End If

                    '----------------------------------------------------
                    '-                Dados da Nota                     -
                    '----------------------------------------------------
                    If dsNota.Tables(1).Rows.Count > 0 Then
                        _oVenda.sCOD_FRETE = dsNota.Tables(1).Rows(0).Item("COD_FRETE").ToString
                        _oVenda.sDSC_ADICIONAL = dsNota.Tables(1).Rows(0).Item("DSC_ADICIONAL").ToString
                        ' Dates pass through _oData.DToST to become strings; the due date is
                        ' converted only when the column is not null, otherwise sDTA_VENCIMENTO
                        ' keeps its default.
                        _oVenda.sDTA_EMISSAO = _oData.DToST(dsNota.Tables(1).Rows(0).Item("DTA_EMISSAO"))
                        _oVenda.sDTA_HRA_NOTA = _oData.DToST(dsNota.Tables(1).Rows(0).Item("DATA"))
                        If dsNota.Tables(1).Rows(0).Item("DTA_VENCIMENTO") IsNot DBNull.Value Then
                            _oVenda.sDTA_VENCIMENTO = _oData.DToST(dsNota.Tables(1).Rows(0).Item("DTA_VENCIMENTO"))
                        End If
                        _oVenda.sFLAG_RELACIONA = "L"
                        ' The caller's operation flag is stored as the note's situation.
                        _oVenda.sFLAG_SITUACAO = sFlgOperacao
                        _oVenda.sKEY_ELETRONICA = dsNota.Tables(1).Rows(0).Item("KEY_ELETRONICA").ToString
                        _oVenda.sKEY_VALIDACAO = dsNota.Tables(1).Rows(0).Item("KEY_VALIDACAO").ToString
                        _oVenda.sNRO_MODELO = dsNota.Tables(1).Rows(0).Item("NRO_MODELO").ToString
                        _oVenda.sNRO_NOTA = dsNota.Tables(1).Rows(0).Item("NRO_NOTA").ToString
                        _oVenda.sNRO_SERIE = dsNota.Tables(1).Rows(0).Item("NRO_SERIE").ToString
                        ' Every amount goes through CDec, so a null in any of these columns raises
                        ' an exception that ends in the rethrow at the bottom.
                        _oVenda.dVLR_BASE = CDec(dsNota.Tables(1).Rows(0).Item("VLR_BASE"))
                        _oVenda.dVLR_BASE_RETIDA = CDec(dsNota.Tables(1).Rows(0).Item("VLR_BASE_RETIDA"))
                        _oVenda.dVLR_BRUTO = CDec(dsNota.Tables(1).Rows(0).Item("VLR_BRUTO"))
                        _oVenda.dVLR_DESCONTO = CDec(dsNota.Tables(1).Rows(0).Item("VLR_DESCONTO"))
                        _oVenda.dVLR_DESCONTO_GERAL = CDec(dsNota.Tables(1).Rows(0).Item("VLR_DESCONTO_GERAL"))
                        _oVenda.dVLR_DESPESAS = CDec(dsNota.Tables(1).Rows(0).Item("VLR_DESPESAS"))
                        _oVenda.dVLR_FRETE = CDec(dsNota.Tables(1).Rows(0).Item("VLR_FRETE"))
                        _oVenda.dVLR_FRETE_TRANS = CDec(dsNota.Tables(1).Rows(0).Item("VLR_FRETE_TRANS"))
                        _oVenda.dVLR_ICMS = CDec(dsNota.Tables(1).Rows(0).Item("VLR_ICMS"))
                        _oVenda.dVLR_IPI = CDec(dsNota.Tables(1).Rows(0).Item("VLR_IPI"))
                        _oVenda.dVLR_ISENTO = CDec(dsNota.Tables(1).Rows(0).Item("VLR_ISENTO"))
                        _oVenda.dVLR_LIQUIDO = CDec(dsNota.Tables(1).Rows(0).Item("VLR_LIQUIDO"))
                        _oVenda.dVLR_NOTA = CDec(dsNota.Tables(1).Rows(0).Item("VLR_NOTA"))
                        _oVenda.dVLR_OUTROS = CDec(dsNota.Tables(1).Rows(0).Item("VLR_OUTROS"))
                        _oVenda.dVLR_PARCELA = CDec(dsNota.Tables(1).Rows(0).Item("VLR_PARCELA"))
                        _oVenda.dVLR_REPASSE = CDec(dsNota.Tables(1).Rows(0).Item("VLR_REPASSE"))
                        _oVenda.dVLR_SEGU = CDec(dsNota.Tables(1).Rows(0).Item("VLR_SEGU"))
                        _oVenda.dVLR_SUBSTITUICAO = CDec(dsNota.Tables(1).Rows(0).Item("VLR_SUBSTITUICAO"))
                        _oVenda.dVLR_SUBSTITUIDO = CDec(dsNota.Tables(1).Rows(0).Item("VLR_SUBSTITUIDO"))

                        _oVenda.dQTA_PRODUTO = CDec(dsNota.Tables(1).Rows(0).Item("QTA_PRODUTO"))
                        _oVenda.dQTA_ITENS = CDec(dsNota.Tables(1).Rows(0).Item("QTA_ITENS"))
                    End If

                    If _oNota.sUF <> _drEmpresa.Item("UF") Then
                    End If

                    Dim iTag As Integer = _oNota.sNroCnpj.ToString.Length

                    '----------------------------------------------------
                    '-                 Dados do Produto                 -
                    '----------------------------------------------------
                    If dsNota.Tables(2).Rows.Count > 0 Then
                        ' ReDim without Preserve gives one fresh element per item row, indexed
                        ' like the rows.
                        ReDim _oProdutos(dsNota.Tables(2).Rows.Count - 1)

                        For iLinha As Integer = 0 To dsNota.Tables(2).Rows.Count - 1

                            ' Clearing the CFOP on every pass makes the lookup below run for each
                            ' item, so no CFOP carries over from the previous product.
                            sCfop = String.Empty
                            '-----------------------------------------------
                            '-            Recupera CFOP do Produto         -
                            '-----------------------------------------------
                            If sCfop = String.Empty Then
                                ' Queries the product's fiscal setup for this store with movement
                                ' "T" and operation "E", the entry side of a transfer.
                                _oComando.CommandText = CommandMovimentacao.SelectDados()
                                With _oComando.Parameters
                                    .Clear()
                                    .AddWithValue("@CODPRODUTO", dsNota.Tables(2).Rows(iLinha).Item("COD_PRODUTO").ToString)
                                    .AddWithValue("@CODLOJA", _sLoja)
                                    .AddWithValue("@FLGMOVIMENTACAO", "T") 'V-Venda/ N-Nota /P-Pedido /T-Tranf
                                    .AddWithValue("@FLGOPERACAO", "E")     'E-Entrada / S-Saida
                                End With

                                ' A new table on each pass means dtProduto holds only the current
                                ' product's lookup, which the later branch on its row count relies
                                ' on.
                                dtProduto = New DataTable
                                ' Three outcomes: a row with a CFOP continues; a row with an empty
                                ' CFOP shows the warning and aborts the whole note with False; no
                                ' row or a failed read shows the same warning but continues with
                                ' NRO_CFOP from the order item.
                                If _oAdo.GenericReadSql(dtProduto, _oComando, "Produto") AndAlso dtProduto.Rows.Count > 0 Then
                                    sCfop = dtProduto.Rows(0).Item("COD_CFOP").ToString
                                    If sCfop = String.Empty Then
                                        MessageBox.Show(Me, sProdutoSemCFOP.Replace("@PRODUTO", dsNota.Tables(2).Rows(iLinha).Item("DSC_PRODUTO").ToString), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Nota_Transf = False
                                        Exit Function
                                    End If
                                Else
                                    MessageBox.Show(Me, sProdutoSemCFOP.Replace("@PRODUTO", dsNota.Tables(2).Rows(iLinha).Item("DSC_PRODUTO").ToString), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    ' In this fallback the item's fiscal fields below are also
                                    ' taken from the order data, because dtProduto has no rows.
                                    sCfop = dsNota.Tables(2).Rows(iLinha).Item("NRO_CFOP")
                                End If
                            End If

                            ' QTD_PEDIDO is the quantity put on the note for this item.
                            dQtde = CDec(dsNota.Tables(2).Rows(iLinha).Item("QTD_PEDIDO"))

                            ' Discounts are zeroed for every item. COD_PRODUTO fills both the
                            ' product code and the bar code, and VLR_ITEM fills both dVlrVda and
                            ' dVlPro.
                            With _oProdutos(iLinha)
                                .dDesc1 = 0
                                .dDesc2 = 0
                                .dDesc3 = 0
                                .dDescCx = 0
                                .dQtde = dQtde
                                .dVlrCpa = CDec(dsNota.Tables(2).Rows(iLinha).Item("VLR_COMPRA"))
                                .dVlrVda = CDec(dsNota.Tables(2).Rows(iLinha).Item("VLR_ITEM"))
                                .sCfop = sCfop
                                .sCodProduto = dsNota.Tables(2).Rows(iLinha).Item("COD_PRODUTO")
                                .sCodBarra = dsNota.Tables(2).Rows(iLinha).Item("COD_PRODUTO")
                                .sDscProduto = dsNota.Tables(2).Rows(iLinha).Item("DSC_PRODUTO").ToString
                                .sNroVenda = sNroTrans
                                .dVlPro = CDec(dsNota.Tables(2).Rows(iLinha).Item("VLR_ITEM"))
                                .sCdUnidade = dsNota.Tables(2).Rows(iLinha).Item("COD_UNIDADE").ToString
                                .sOperacao = "Transferencia Entrada"
                                If .sDscClassificacao = String.Empty Then
                                    .sDscClassificacao = "Transferencia"
                                End If

                                '-----------------------------------------------
                                '-                Dados Tabela de Produtos     -
                                '-----------------------------------------------
                                If dtProduto.Rows.Count > 0 Then
                                    .dTributacao = CDec(dtProduto.Rows(0).Item("PER_TRIBUTACAO"))
                                    .sDscCfop = dtProduto.Rows(0).Item("DSC_CFOP").ToString
                                    .sCodClassificacao = dtProduto.Rows(0).Item("COD_CLASSIFICACAO")
                                    .sDscClassificacao = dtProduto.Rows(0).Item("DSC_CLASSIFICACAO").ToString
                                    .sTributado = dtProduto.Rows(0).Item("COD_TRIBUTACAO").ToString
                                    .dVlrIpi = dtProduto.Rows(0).Item("VLR_IPI")
                                    .sCodSituacao = dtProduto.Rows(0).Item("COD_SITUACAO").ToString
                                    .sCdOrigem = dtProduto.Rows(0).Item("COD_ORIGEM").ToString
                                Else
                                    '-----------------------------------------------
                                    '-                Dados Tabela de Pedidos      -
                                    '-----------------------------------------------
                                    .dTributacao = CDec(dsNota.Tables(2).Rows(iLinha).Item("PER_TRIBUTACAO"))
                                    .sDscCfop = dsNota.Tables(2).Rows(iLinha).Item("NRO_CFOP").ToString
                                    .sCodClassificacao = String.Empty
                                    .sDscClassificacao = dsNota.Tables(2).Rows(iLinha).Item("DSC_CLASSIFICACAO").ToString
                                    .sTributado = dsNota.Tables(2).Rows(iLinha).Item("COD_TRIBUTACAO").ToString
                                    .dVlrIpi = dsNota.Tables(2).Rows(iLinha).Item("VLR_IPI")
                                    .sCodSituacao = dsNota.Tables(2).Rows(iLinha).Item("COD_SITUACAO").ToString
                                    .sCdOrigem = String.Empty
                                End If
                            End With

                        Next
                    End If

                    ' InsertTransfNota turns the header, both parties and all items into one
                    ' command text; the method's result is whatever GenericExecSqlNonQuery
                    ' reports.
                    _oComando.CommandText = CommandMovimentacao.InsertTransfNota(_oVenda, _oNota, _oEmpresa, _oProdutos)
                    Nota_Transf = _oAdo.GenericExecSqlNonQuery(_oComando)

                End If

            End If

        Catch ex As Exception
            Throw New Exception("Nota_Transf -" & vbCrLf & ex.Message)

        End Try

    End Function

    ''' <summary>
    ''' Opens the FormPrVcto lot dialog for the current product and merges the lots it returns into
    ''' _dsLote, matched by the dialog table's name. Errors are shown in a message box instead of
    ''' being rethrown, and Finally disposes the dialog even on the early exits.
    ''' </summary>
    Private Sub PreencheGridE()

        Dim dQtd As Decimal = 0

        Dim _Fproduto As New Almevik.FormPrVcto

        Try
            ' The text goes to Decimal and then to Int32, which rounds half to even: 2.5 becomes
            ' 2, 3.5 becomes 4, and 0.4 becomes 0, which exits before the dialog opens.
            ' Non-numeric text throws and ends in the message box.
            dQtd = CDec(QtdeTextBox.Text)
            _Fproduto.dQtd = Convert.ToInt32(dQtd)

            If _Fproduto.dQtd <= 0 Then
                Exit Sub
            End If

            _Fproduto.sCodProd = _drProduto.Item("COD_PRODUTO").ToString
            ' The dialog receives a reference to the form's own _dsLote, not a separate set.
            _Fproduto.dsLote = _dsLote

            If _Fproduto.dQtd <= 0 Then
                Exit Sub
            End If

            _Fproduto.Lote1TextBox.Text = LoteTextBox.Text.Trim
            ' ShowDialog blocks until the dialog closes; dtLote then holds the lots chosen there.
            _Fproduto.ShowDialog(Me)

            ' IndexOf gives -1 when _dsLote has no table with the dialog table's name.
            Dim iTabela As Integer = _dsLote.Tables.IndexOf(_Fproduto.dtLote.TableName)

            ' Lots returned and a table already present: each lot replaces any row with the same
            ' LOTE. Lots returned and no table: the dialog's table itself is added. No lots: the
            ' existing table of that name is removed. Example: existing A=5 and C=1, dialog
            ' returns A=3 and B=2; the result is C=1, A=3, B=2, since A is removed and re-added at
            ' the end.
            If _Fproduto.dtLote.Rows.Count > 0 Then
                If iTabela >= 0 Then
                    Dim iPosExiste As Integer

                    For iLinha As Integer = 0 To _Fproduto.dtLote.Rows.Count - 1 Step 1
                        iPosExiste = -1
                        With _Fproduto.dtLote.Rows(iLinha)

                            ' Linear search that stops at the first row with the same LOTE.
                            For iCorre As Integer = 0 To _dsLote.Tables(iTabela).Rows.Count - 1 Step 1
                                If .Item("LOTE").ToString = _dsLote.Tables(iTabela).Rows(iCorre).Item("LOTE") Then
                                    iPosExiste = iCorre
                                    Exit For
                                End If
                            Next

                            If iPosExiste >= 0 Then
                                _dsLote.Tables(iTabela).Rows.RemoveAt(iPosExiste)
                            End If

                            ' Values are passed by position, so the target table's first columns
                            ' are expected in the order QTD, LOTE.
                            _dsLote.Tables(iTabela).Rows.Add(_Fproduto.dtLote.Rows(iLinha).Item("QTD"),
                                                             _Fproduto.dtLote.Rows(iLinha).Item("LOTE"))
                        End With
                    Next

                Else
                    _dsLote.Tables.Add(_Fproduto.dtLote)
                End If
            Else
                If iTabela >= 0 Then
                    _dsLote.Tables.RemoveAt(iTabela)
                End If
            End If


        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro PreencheGridE", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            _Fproduto.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same flow as PreencheGridE but uses FormPrLote, which also receives the store
    ''' code. The merged rows also carry VENCIMENTO and FABRICACAO.
    ''' </summary>
    Private Sub PreencheGridS()

        Dim dQtd As Decimal = 0

        Dim _Fproduto As New FormPrLote
        Try
            _Fproduto._sLoja = _sLoja
            dQtd = CDec(QtdeTextBox.Text)
            ' Same Int32 rounding as in PreencheGridE: a quantity of 0.5 or less becomes 0 and
            ' exits before the dialog opens.
            _Fproduto.dQtd = Convert.ToInt32(dQtd)

            If _Fproduto.dQtd <= 0 Then
                Exit Sub
            End If

            _Fproduto.sCodProd = _drProduto.Item("COD_PRODUTO").ToString
            _Fproduto.dsLote = _dsLote

            If _Fproduto.dQtd <= 0 Then
                Exit Sub
            End If

            _Fproduto.Lote1TextBox.Text = LoteTextBox.Text.Trim
            _Fproduto.ShowDialog(Me)

            Dim iTabela As Integer = _dsLote.Tables.IndexOf(_Fproduto.dtLote.TableName)

            If _Fproduto.dtLote.Rows.Count > 0 Then
                If iTabela >= 0 Then
                    Dim iPosExiste As Integer

                    For iLinha As Integer = 0 To _Fproduto.dtLote.Rows.Count - 1 Step 1
                        iPosExiste = -1
                        With _Fproduto.dtLote.Rows(iLinha)

                            For iCorre As Integer = 0 To _dsLote.Tables(iTabela).Rows.Count - 1 Step 1
                                If .Item("LOTE").ToString = _dsLote.Tables(iTabela).Rows(iCorre).Item("LOTE") Then
                                    iPosExiste = iCorre
                                    Exit For
                                End If
                            Next

                            If iPosExiste >= 0 Then
                                _dsLote.Tables(iTabela).Rows.RemoveAt(iPosExiste)
                            End If

                            ' Positional values: the target table's columns are expected in the
                            ' order QTD, LOTE, VENCIMENTO, FABRICACAO.
                            _dsLote.Tables(iTabela).Rows.Add(_Fproduto.dtLote.Rows(iLinha).Item("QTD"),
                                                             _Fproduto.dtLote.Rows(iLinha).Item("LOTE"),
                                                             _Fproduto.dtLote.Rows(iLinha).Item("VENCIMENTO"),
                                                             _Fproduto.dtLote.Rows(iLinha).Item("FABRICACAO")
                                                             )
                        End With
                    Next

                Else
                    _dsLote.Tables.Add(_Fproduto.dtLote)
                End If
            Else
                If iTabela >= 0 Then
                    ' No lots returned means the product's lot table is dropped from _dsLote
                    ' entirely.
                    _dsLote.Tables.RemoveAt(iTabela)
                End If
            End If


        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro PreencheGridS", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            _Fproduto.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when a row before iPosAtual in ProdMovDataGridView has the same CODIGO, and
    ''' sets dExiste to the sum of DEVOLVIDO over those earlier rows. No return type is declared, so
    ''' the Boolean comes back as Object. An empty grid gives False and 0, and errors are rethrown
    ''' with the method name.
    ''' </summary>
    Private Function ProdExiste(ByVal iPosAtual As Integer, ByRef dExiste As Decimal)

        Dim sCodigo As String = String.Empty

        Try
            ProdExiste = False
            dExiste = 0
            If ProdMovDataGridView.RowCount > 0 Then

                sCodigo = ProdMovDataGridView.Rows(iPosAtual).Cells("CODIGO").Value
                ' The loop ends at the first row after iPosAtual whatever its code, so only
                ' earlier rows are summed. Example: codes X, X, Y, X with iPosAtual 3 adds rows 0
                ' and 1 and returns True; with iPosAtual 1 it adds row 0 and stops at row 2.
                For i As Integer = 0 To ProdMovDataGridView.Rows.Count - 1 Step 1
                    If sCodigo = ProdMovDataGridView.Rows(i).Cells("CODIGO").Value Then
                        If i <> iPosAtual Then
                            If i < iPosAtual Then
                                ProdExiste = True
                                dExiste = dExiste + ProdMovDataGridView.Rows(i).Cells("DEVOLVIDO").Value
                            Else
                                Exit For
                            End If
                        End If
                    Else
                        If iPosAtual < i Then
                            Exit For
                        End If
                    End If
                Next

            End If

        Catch ex As Exception
            Throw New Exception("Erro ProdExiste" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Searches for a product by description, and also by code for transfer occurrences, then loads
    ''' the found row through CarregaProd, which receives bSair by reference. On any exception the
    ''' wait alert is closed and the error is rethrown with the method name.
    ''' </summary>
    Private Sub Produto(ByRef bSair As Boolean)

        Dim bTecnica As Boolean
        Dim sCodProduto As String = String.Empty

        Try

            If Trim(DescricaoTextBox.Text) = String.Empty Then
                ' An empty description asks for confirmation with No as the default button;
                ' answering No ends the method before any search.
                If MessageBox.Show("Sem Informações a Pesquisa Pode Demorar, Continua Mesmo Assim ?", "Atenção!", MessageBoxButtons.YesNo, MessageBoxIcon.Information,
                                   MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                    Exit Sub
                End If
            End If


            ' The alert is shown modeless and refreshed explicitly so "Aguarde..." is painted
            ' before the search blocks the UI thread.
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            '---------------------------------------------------------------
            '-            Não Precisa Desbloquear o Produto                -
            '---------------------------------------------------------------
            _drProduto = Nothing

            ' The typed code is passed to the search only when the current occurrence's
            ' FLAG_OPERACAO is "T"; otherwise the code argument is empty.
            If _drOcor.Item("FLAG_OPERACAO").ToString = "T" Then
                sCodProduto = CodigoTextBox.Text.Trim
            Else
                sCodProduto = String.Empty
            End If

            Almevik.ProPublicas.PsqProdutoMov(Trim(DescricaoTextBox.Text), String.Empty, "A", _oComando, _drProduto, _sLoja, 1, bTecnica, _bTecnica, "P", False, sCodProduto)

            ' The alert is closed only if it is still visible. If the search throws, the Catch
            ' below closes it.
            If _oMsg.Visible Then
                _oMsg.Close()
            End If

            ' _drProduto was cleared before the search, so Nothing here means no product came
            ' back; the not-found message is skipped when bTecnica is True.
            If _drProduto Is Nothing Then
                If bTecnica = False Then
                    MessageBox.Show(Me, "Produto Não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                ' The description is cleared and focused so a new search can be typed.
                DescricaoTextBox.Text = String.Empty
                DescricaoTextBox.Select()
            Else
                CarregaProd(bSair, _drProduto)
            End If

        Catch ex As Exception

            ' _oMsg is checked for Nothing because the failure can occur before the alert is
            ' created.
            If _oMsg IsNot Nothing AndAlso _oMsg.Visible Then
                _oMsg.Close()
            End If
            Throw New Exception("Erro Produto" & vbCrLf _
                                & ex.Message)

        End Try

    End Sub

#End Region

#End Region

End Class
