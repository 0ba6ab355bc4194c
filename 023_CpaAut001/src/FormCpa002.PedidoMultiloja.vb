' Writes purchase orders for several stores, and store-to-store transfers, from the rows of
' ProdutosDataGridView. Insert_Multiloja walks the store codes in _arrCodLoja. For each store it
' creates an order through InsertPedMult and then adds that store's items with InsertProdMult,
' which reads the order identifiers from _drPedidoNew. InsertPedUnif writes one order header and
' reads it back into _drPedidoNew. InsertTrans writes a transfer header, reads it back and passes
' it to InsertTransProd, deleting the header when the items fail. The methods share _oComando,
' _oAdo and the progress form _oMsg, and each read-back reuses the parameters bound for the insert
' before it.
Imports System.Windows.Forms
Imports System.Drawing
Imports VB = Microsoft.VisualBasic
Imports System.Text
Imports Conexao
Imports System.Data.SqlClient

Imports Almevik.ProPublicas
Partial Public Class FormCpa002
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one SQL batch and runs it in a single call. For each selected row with a purchase in
    ''' store sLoja, the batch gets an order-item statement and a pending-quantity update.
    ''' _drPedidoNew must already hold the order row, because IDE_PEDIDO and NRO_PEDIDO are read
    ''' from it for every item.
    ''' </summary>
    Private Function InsertProdMult(ByVal sLoja As String) As Boolean

        Dim dtProduto As New DataTable
        Dim sbSql As New StringBuilder

        Try
            ' The progress form is kept in the shared _oMsg field, and the Finally block closes it
            ' however the method exits.
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Gravando Produtos no Pedido !"
            _oMsg.lblMSG.Refresh()
            _oMsg.Show(Me)
            _oMsg.Refresh()


            'varre datagrid pegando valor condição
            'pergunta 1a - haverá início de atendimento no fornecedor para este produto?
            'SELECT * FROM AUT001.PProd WHERE COD_PRODUTO =@CODPRODUTO AND PEDIDO =@PEDIDO
            'se sim
            'UPDATE AUT001.PProd SET COD_LOJA =@CODLOJA,DSC_PRODUTO =@DSCPROD,NRO_SEQUENCIA =@SEQ,VLR_PERDESCONTO =@PERDES,VLR_EMBALAGEM =@VLREMBALAGEM,
            'QTD_COMPRA_EMBALAGEM =@QTDCOMPRAEMBALAGEM,QTD_COMPRA_PRODUTO =@QTDCOMPRAPRODUTO,FLG_TABELA =@FLAGTAB,VLR_TOTAL_PRODUTO =@VLRTOTPRODUTO,
            'VLR_SUBSTITUICAO =@VLRSUBSTITUICAO,VLR_IPI =@VLRIPI,VLR_REPASSE =@VLRREPASSE,VLR_UNITARIO =@VLRUNIT WHERE COD_PRODUTO =@CODPRODUTO AND PEDIDO =@PEDIDO
            'se não:
            'INSERT INTO AUT001.PProd(COD_LOJA,DSC_PRODUTO,NRO_SEQUENCIA,VLR_PERDESCONTO,VLR_EMBALAGEM,QTD_COMPRA_EMBALAGEM,QTD_COMPRA_PRODUTO,FLG_TABELA,
            'VLR_TOTAL_PRODUTO,VLR_SUBSTITUICAO,VLR_IPI,VLR_REPASSE,DTA_ULTCOP,COD_PRODUTO,PEDIDO,VLR_UNITARIO) VALUES (@CODLOJA,@DSCPROD,@SEQ,@PERDES,@VLREMBALAGEM,@QTDCOMPRAEMBALAGEM,@QTDCOMPRAPRODUTO,@FLAGTAB,@VLRTOTPRODUTO,@VLRSUBSTITUICAO,
            '@VLRIPI,@VLRREPASSE,@DTAULTCOP,@CODPRODUTO,@PEDIDO,@VLRUNIT)

            'pergunta 1b - o produto deve ser comprado ?
            'UPDATE AUT001.PEND SET VLR_PEDIDO =@VLRPEDIDO, FLG_CALCULADO_INI =@FLAGCALC WHERE COD_PRODUTO =@CODPRODUTO

            InsertProdMult = False

            For i As Integer = 0 To ProdutosDataGridView.Rows.Count - 1

                ' The progress text counts every grid row, not only the rows written. For example,
                ' the third of ten rows shows "Produto 3 de 10".
                _oMsg.lblMSG.Text = "Produto " & (i + 1) & " de " & ProdutosDataGridView.Rows.Count
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                With ProdutosDataGridView


                    ' CBool of the store's purchase quantity is False for zero, so a ticked row is
                    ' skipped when nothing is bought for this store. Column names depend on sLoja;
                    ' for example, store "02" reads Compra02, Embalagem02 and Unitario02.
                    If CBool(.Item("Sel", i).Value) AndAlso CBool(.Item("Compra" & sLoja, i).Value) Then

                        _oComando.CommandText = String.Empty
                        dtProduto = New DataTable

                        _oComando.CommandText = Almevik.StringConexao.SelecionaPedidoProduto(sLoja, Trim(.Item("CODIGO", i).Value), _drPedidoNew("IDE_PEDIDO"), _drPedidoNew("NRO_PEDIDO"), "1102")

                        ' This branch only decides which statement text is appended. Both builders
                        ' receive the same values: the store's purchase quantity passed twice, the
                        ' flag "G" and several literal zeros. Statements are only collected here;
                        ' nothing runs until the end of the loop.
                        If _oAdo.GenericReadSql(dtProduto, _oComando, "PedProd") AndAlso dtProduto.Rows.Count >= 0 Then
                            sbSql.AppendLine(Almevik.StringConexao.AtualizaPedidoProduo(sLoja, Trim(.Item("Descricao", i).Value), Auxiliares.Publicas.objSTR.PadL(.Item("SEQ", i).Value, 3, "0"), 0, CDec(.Item("Embalagem" & sLoja, i).Value), _
                                                                                           CDec(.Item("Compra" & sLoja, i).Value), CDec(.Item("Compra" & sLoja, i).Value), "G", 0, 0, 0, CDec(.Item("Unitario" & sLoja, i).Value), Trim(.Item("CODIGO", i).Value), _drPedidoNew("IDE_PEDIDO"), _drPedidoNew("NRO_PEDIDO"), "1102"))
                        Else
                            sbSql.AppendLine(Almevik.StringConexao.InserirPedidoProduto(sLoja, Trim(.Item("Descricao", i).Value), Auxiliares.Publicas.objSTR.PadL(.Item("SEQ", i).Value, 3, "0"), 0, CDec(.Item("Embalagem" & sLoja, i).Value), _
                                                                                           CDec(.Item("Compra" & sLoja, i).Value), CDec(.Item("Compra" & sLoja, i).Value), "G", 0, 0, 0, CDec(.Item("Unitario" & sLoja, i).Value), Trim(.Item("CODIGO", i).Value), _drPedidoNew("IDE_PEDIDO"), _drPedidoNew("NRO_PEDIDO"), "1102"))
                        End If

                        ' Each written item is followed in the batch by an AtuPend statement
                        ' carrying the same purchase quantity, so the item and the pending update
                        ' reach the server in the same call.
                        sbSql.AppendLine(Almevik.StringConexao.AtuPend(True, sLoja, Trim(.Item("CODIGO", i).Value), CDec(.Item("Compra" & sLoja, i).Value)))

                    End If

                End With

            Next

            _oComando.CommandText = sbSql.ToString

            ' An empty builder means no row qualified, and then the execute call is skipped
            ' instead of sending empty text.
            If _oComando.CommandText <> String.Empty Then InsertProdMult = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, False)


            Auxiliares.Auxiliar.FechaShow(_oMsg)


            Return True

        Catch ex2 As SqlException
            If ex2.Number = 2627 Then
                MessageBox.Show(Me, "Número de Produto já Existe!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Else
                MessageBox.Show(Me, ex2.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End If
            InsertProdMult = False
            Auxiliares.Auxiliar.FechaShow(_oMsg)

        Catch ex As Exception
            InsertProdMult = False
            MessageBox.Show(Me, ex.Message, "Erro InsertProdMult", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try
    End Function

    ''' <summary>
    ''' Writes the order header for the store code sUnif. It takes the next order number for that
    ''' store and supplier, sums the grid, inserts the header and reads the new row back into
    ''' _drPedidoNew. Returns False when there is nothing to order or the insert fails.
    ''' </summary>
    Private Function InsertPedUnif(ByVal sUnif As String) As Boolean
        Dim sDtAtual As String = String.Empty
        Dim dTotalPedido As Decimal = 0
        Dim sNroPedido As String = String.Empty
        Dim dt As New DataTable
        Dim sPerdes As String = String.Empty

        Try
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Gravando Pedido..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Show(Me)
            _oMsg.Refresh()

            InsertPedUnif = True

            _oComando.CommandText = Almevik.StringConexao.NextPed

            _oComando.Parameters.Clear()
            _oComando.Parameters.AddWithValue("@CODLOJA", sUnif)
            _oComando.Parameters.AddWithValue("@CODFABRICANTE", _drFabricante.Item("COD_FABRICANTE"))

            ' When the next-number query returns no row, numbering starts at 1 for this store and
            ' supplier.
            If _oAdo.GenericReadSql(dt, _oComando, "Pedido") Then
                If sNroPedido = String.Empty Then
                    If dt.Rows.Count > 0 Then
                        sNroPedido = dt.Rows(0).Item("NRO_PEDIDO")
                    Else
                        sNroPedido = 1
                    End If
                End If
            End If

            _oComando.CommandText = Almevik.StringConexao.InsertPedido
            ' Unlike InsertPedido, the emission date comes from the company's DTA_FATURAMENTO
            ' instead of the current date.
            sDtAtual = Auxiliares.Publicas.objDATA.DToST(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"))
            ' _dQtdPedido is a form field that InsertPedido also fills, so it is zeroed before
            ' this store's sums.
            _dQtdPedido = 0

            For i As Integer = 0 To ProdutosDataGridView.Rows.Count - 1
                For ii As Integer = 0 To ProdutosDataGridView.Columns.Count - 1
                    If ProdutosDataGridView.Columns(ii).Name.IndexOf("Compra") >= 0 Then
                        sPerdes = ProdutosDataGridView.Columns(ii).Name.IndexOf("Compra")
                        sPerdes = sPerdes.Replace("Compra", "")
                        dTotalPedido += ProdutosDataGridView.Rows(i).Cells("TOTAL" & sPerdes).Value
                        _dQtdPedido += ProdutosDataGridView.Rows(i).Cells("COMPRA" & sPerdes).Value
                    End If
                Next
            Next

            ' Both the summed value and the summed quantity must be positive. Otherwise the user
            ' is told nothing is selected, and no header is written.
            If CDec(dTotalPedido) > 0 AndAlso _dQtdPedido > 0 Then

                With _oComando.Parameters
                    .Clear()
                    .AddWithValue("@NROPEDIDO", sNroPedido)
                    .AddWithValue("@CODFABRICANTE", _drFabricante.Item("cod_fabricante"))
                    .AddWithValue("@CODUSER", sUser)
                    .AddWithValue("@DTAEMISSAO", sDtAtual)
                    ' Headers written here are marked "COMPRAS\AUTOMATICA", and their delivery
                    ' date and delivery deadline are always null.
                    .AddWithValue("@DSCCABECARIO", "COMPRAS\AUTOMATICA")
                    .AddWithValue("@DTAENTREGA", DBNull.Value)
                    .AddWithValue("@DTAPRAZOENTREGA", DBNull.Value)
                    .AddWithValue("@FLAGTAB", "G")
                    .AddWithValue("@STATUSPEDIDO", "G")
                    .AddWithValue("@PERDESF", 0)
                    .AddWithValue("@PERDES1", 0)
                    .AddWithValue("@PERDES2", 0)
                    .AddWithValue("@PERDES3", 0)
                    .AddWithValue("@VLRFRETE", 0)
                    .AddWithValue("@VLRRETIDO", 0)
                    .AddWithValue("@VLROUTROS", 0)
                    .AddWithValue("@VLRSUBSTITUICAO", 0)
                    .AddWithValue("@VLRBRUTO", CDec(dTotalPedido))
                    .AddWithValue("@VLRLIQUIDO", CDec(dTotalPedido))
                    .AddWithValue("@VLRIPI", 0)
                    .AddWithValue("@VLRREPASSE", 0)
                    .AddWithValue("@VLRDESF", 0)
                    .AddWithValue("@VLRDES1", 0)
                    .AddWithValue("@VLRDES2", 0)
                    .AddWithValue("@VLRDES3", 0)
                    .AddWithValue("@FLAGPEDIDO", "G")
                    .AddWithValue("@CODLOJA", sUnif)
                End With

                If Not _oAdo.GenericExecSqlNonQuery(_oComando, False, False, True) Then
                    Return False
                End If

                ' Filtering by @NROPEDIDO works only because the insert's parameter collection is
                ' left in place. Clearing Parameters before this read would make the query fail.
                _oComando.CommandText = Almevik.StringConexao.Pedido(_drFabricante("COD_FABRICANTE"), "F", sUnif, String.Empty, False)
                _oComando.CommandText &= " AND NRO_PEDIDO = @NROPEDIDO "

                dt = New DataTable
                ' Clearing _drPedidoNew first means that a read-back which finds nothing leaves
                ' Nothing, not the order row of a store handled earlier.
                _drPedidoNew = Nothing

                If _oAdo.GenericReadSql(dt, _oComando, "Pedido") Then
                    If dt.Rows.Count > 0 Then
                        _drPedidoNew = dt.Rows(0)
                    End If
                End If

            Else

                MessageBox.Show(Me, "Não Há Itens Selecionados Para a Geração de Pedido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If

        Catch ex2 As SqlException
            ' Only the duplicate-key error 2627 is reported to the user; any other SQL error
            ' returns False with no message.
            If ex2.Number = 2627 Then
                MessageBox.Show(Me, "Número de Pedido já Existe !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Return False
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro InsertPedUnif", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Finally
            Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try
    End Function


#Region " Função p/Inserir Multiloja "
    ''' <summary>
    ''' Creates an order for each store code in _arrCodLoja, reading _arrDscLoja at the same index
    ''' for the message. The result reflects only the last non-blank store. For stores A then B: A
    ''' succeeding and B failing gives False, while A failing and B succeeding gives True.
    ''' </summary>
    Private Function Insert_Multiloja() As Boolean
        Dim oFrmPrd As New Almevik.FormbrowsePrd

        Dim sUnif As String = String.Empty


        Try

            Insert_Multiloja = False

            For i As Integer = 0 To _arrCodLoja.Count - 1
                sUnif = _arrCodLoja(i)

                ' InsertPedMult is called even for a blank code; only the items and the messages
                ' are skipped when the trimmed code is empty.
                If InsertPedMult(sUnif) Then

                    If sUnif.Trim <> String.Empty Then
                        InsertProdMult(sUnif)
                        ' The order number shown is read from _drPedidoNew after InsertProdMult,
                        ' so it relies on that field still holding this store's order row.
                        MessageBox.Show(Me, "Pedido " & _
                                        _drPedidoNew.Item("NRO_PEDIDO").ToString & _
                                        " Gerado Para a Loja " & _
                                        _arrCodLoja(i) & " - " & _
                                        _arrDscLoja(i), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

                        Insert_Multiloja = True
                    End If
                Else
                    If sUnif.Trim <> String.Empty Then
                        MessageBox.Show(Me, "Não Foi Possivel Gerar Pedido.Entre em Contato com Seu Suporte !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        Insert_Multiloja = False
                    End If

                End If

            Next

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Insert_Multiloja", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Insert_Multiloja = False
        End Try

    End Function
#End Region

    ''' <summary>
    ''' Creates a pending transfer, with flag "P", from sCodLoja to the supplier row's COD_LOJA,
    ''' then adds its items. When the items fail, the header just written is deleted again.
    ''' </summary>
    Private Function InsertTrans() As Boolean
        'Verifica Se Necessita Inserir Transferencia
        Dim sDtAtual As New String(String.Empty)
        Dim dtTrans As New DataTable

        Try
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Gravando Transferência..."
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            ' The same date string is bound as @DTAPEDIDO and is later passed to InsertTransProd
            ' to build its day window, so both use one value.
            sDtAtual = Auxiliares.Publicas.objDATA.DToST(Util.PegaData)

            Dim bTemOK As Boolean = False 'Controle para verificar se tem quantidade para o pedido atual (multiloja)

            InsertTrans = False

            _oComando.CommandText = Almevik.StringConexao.InsertTrans

            With _oComando.Parameters
                .Clear()
                .AddWithValue("@CODLOJAORIGEM", sCodLoja)
                .AddWithValue("@CODLOJADESTINO", _drFabricante.Item("COD_LOJA"))
                .AddWithValue("@DTAPEDIDO", sDtAtual)
                .AddWithValue("@DTAATENDIDO", DBNull.Value)
                .AddWithValue("@DTARECEBIDO", DBNull.Value)
                .AddWithValue("@CODUSUARIOPEDIDO", sUser)
                .AddWithValue("@CODUSUARIOATENDIDO", DBNull.Value)
                .AddWithValue("@CODUSUARIORECEBIDO", DBNull.Value)
                .AddWithValue("@CODENTREGADO", DBNull.Value)
                .AddWithValue("@DSCOBSERVACAO", DBNull.Value)
                .AddWithValue("@FLAGTRANSLOJA", "P")
            End With


            If _oAdo.GenericExecSqlNonQuery(_oComando) Then

                ' Narrows the transfer query to the header just written, matching on destination,
                ' date and user; those parameters are still bound from the insert. The ORDER BY is
                ' removed first and appended again at the end because the extra AND conditions
                ' must come before it.
                _oComando.CommandText = Almevik.StringConexao.Trans(True)
                _oComando.CommandText = _oComando.CommandText.Replace(" ORDER BY DTA_PEDIDO ", "")
                _oComando.CommandText &= " AND COD_LOJA_DESTINO =@CODLOJADESTINO"
                _oComando.CommandText &= " AND  DTA_PEDIDO = @DTAPEDIDO"
                _oComando.CommandText &= " AND  COD_USUARIO_PEDIDO = @CODUSUARIOPEDIDO  "
                _oComando.CommandText &= " ORDER BY DTA_PEDIDO "

                If _oAdo.GenericReadSql(dtTrans, _oComando, "Transferencia") Then

                    ' Exactly one match is required. Any other count, for example two headers with
                    ' the same user, destination and date, writes no items and deletes nothing.
                    If dtTrans.Rows.Count = 1 Then

                        _drTrans = dtTrans.AsEnumerable.ElementAtOrDefault(0)

                        If Not _drTrans Is Nothing Then
                            bTemOK = InsertTransProd(_drTrans, sDtAtual)
                        End If

                        'Se o Produto Tiver Qte de Compra Nao Trnsfere
                        If Not _drTrans Is Nothing AndAlso Not bTemOK Then

                            _oMsg.lblMSG.Text = "Apagando Transferência..."
                            _oMsg.lblMSG.Refresh()
                            _oMsg.Refresh()

                            _oComando.CommandText = Almevik.StringConexao.DeleteTrans

                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@NroTransLoja", _drTrans.Item("NRO_TRANSLOJA"))
                                .AddWithValue("@FLAGTRANSLOJA", "P")
                            End With

                            _oAdo.GenericExecSqlNonQuery(_oComando)

                        End If
                    End If

                End If

            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro InsertTrans", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            InsertTrans = False
        Finally
            Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try
    End Function

    ''' <summary>
    ''' Builds one insert per grid row for the transfer drTrans and runs them all as a single batch,
    ''' returning that batch's result to InsertTrans. Unlike InsertProdMult, rows are not filtered
    ''' by SEL or by purchase quantity.
    ''' </summary>
    Private Function InsertTransProd(ByVal drTrans As DataRow, ByVal sDtAtual As String) As Boolean
        Dim structTransProd As Almevik.ProPublicas.Trans_Prod = Nothing
        Dim dtTransProd As New DataTable
        Dim sFlgPrimeiro As String
        Dim sSqlTransProd As String = String.Empty

        Try
            InsertTransProd = False


            Dim sTamanho = ProdutosDataGridView.RowCount - 1
            _oComando.CommandText = String.Empty
            For i As Integer = 0 To sTamanho

                Dim sDt1 As String
                ' The window keeps the first eight characters of sDtAtual and appends the times
                ' 00:00:00 and 23:59:59, so the check spans that whole day whatever time part
                ' sDtAtual carried.
                sDt1 = sDtAtual.Substring(0, 8) & " 00:00:00"
                Dim sDt2 As String
                sDt2 = sDtAtual.Substring(0, 8) & " 23:59:59"
                _oComando.CommandText = Almevik.StringConexao.VerificaPrimeiro(Almevik.ProPublicas.sCodLoja, Trim(ProdutosDataGridView.Rows(i).Cells("CODIGO").Value), sDt1, sDt2)
                dtTransProd = New DataTable
                sFlgPrimeiro = "N"
                ' sFlgPrimeiro becomes "S" when the check finds no row or a null COD_PRODUTO. It
                ' stays "N" when a product is found or when the read fails.
                If _oAdo.GenericReadSql(dtTransProd, _oComando, "Produto") Then

                    If dtTransProd.Rows.Count > 0 Then
                        If dtTransProd.Rows(0).Item("COD_PRODUTO") IsNot DBNull.Value Then
                            sFlgPrimeiro = "N"
                        Else
                            sFlgPrimeiro = "S" ' Quando o Produto nao foi Negociado Coloca Como Primeiro
                        End If
                    Else
                        sFlgPrimeiro = "S" ' Quando o Produto nao foi Negociado Coloca Como Primeiro
                    End If

                End If

                structTransProd = New Almevik.ProPublicas.Trans_Prod

                With structTransProd
                    ' Only the requested quantity comes from the grid's COMPRA column; the
                    ' attended and received quantities start at zero.
                    .dQtePedido = ProdutosDataGridView.Rows(i).Cells("COMPRA").Value
                    .dQteAtendido = 0
                    .dQteRecebido = 0
                    .sCodProduto = ProdutosDataGridView.Rows(i).Cells("CODIGO").Value
                    .dVlrVenda = CDec(ProdutosDataGridView.Rows(i).Cells("ValorVenda").Value)
                    .dVlrPmu = CDec(ProdutosDataGridView.Rows(i).Cells("PMU").Value)
                    .dVlrCompra = CDec(ProdutosDataGridView.Rows(i).Cells("ValorCompra").Value)
                    .sNroTransLoja = drTrans.Item("NRO_TRANSLOJA")
                    .sFlgPrimeiro = sFlgPrimeiro

                End With

                ' Nothing reaches the database inside the loop; all the item inserts run together
                ' in the single call below.
                sSqlTransProd &= Almevik.StringConexao.InserirTransProd(structTransProd)
            Next

            _oComando.CommandText = sSqlTransProd
            Return _oAdo.GenericExecSqlNonQuery(_oComando)


        Catch ex As Exception
            InsertTransProd = False
            MessageBox.Show(Me, ex.Message, "Erro InsertTransProd", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Function
End Class
