' Shows the store-specific details of the product under the grid's current cell, and turns the
' grid's purchase quantities into a saved order. Grid_Multiloja reads the current column's name to
' find a store suffix, then fills the detail labels from that store's columns in the current row.
' Insert_Loja drives the save. It calls InsertPedido, which gets the next order number, writes the
' header and loads it back into _drPedidoNew. It then calls InsertProdPed and, depending on flags
' in the supplier rows, GeraTxt. Both save steps share the _oComando command, its connection and
' the fields _drFabricante and sCodLoja.
Imports System.Data.SqlClient
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Almevik
Imports Almevik.ProPublicas
Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.Util

Partial Public Class FormCpa002
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the detail panel only when the current cell is in a column whose upper-cased name
    ''' starts with COMPRA. For example, a column "Compra02" gives sCod "02", so the row's
    ''' "EMBALAGEM02", "PENDENTE02", "ESTOQUE02" and similar cells are read. A missing column or a
    ''' value that cannot be converted throws, and the catch shows the error in a message box.
    ''' </summary>
    Private Sub Grid_Multiloja()

        Dim iRow As Integer = -1
        Dim iCol As Integer = -1
        Dim sCod As String = String.Empty
        Dim dTOTAL As Decimal = 0

        Try

            If ProdutosDataGridView.RowCount > 0 Then
                iRow = ProdutosDataGridView.CurrentRow.Index
                iCol = ProdutosDataGridView.CurrentCell.ColumnIndex
            Else
                ' With an empty grid the labels keep whatever they showed before.
                Exit Try
            End If

            '--pega total de produtos selecionados --------------------------------------------------------

            If iRow >= 0 AndAlso iCol >= 0 Then

                If ProdutosDataGridView.Columns(iCol).Name.ToUpper.StartsWith("COMPRA") Then

                    sCod = ProdutosDataGridView.Columns(iCol).Name
                    ' The name is upper-cased before "COMPRA" is stripped, so the suffix comes out
                    ' upper-case. It is then appended to every per-store column name below.
                    sCod = sCod.ToUpper.Replace("COMPRA", "")

                    ' The total adds VALORTOTAL for every row whose SEL box is checked, across the
                    ' whole grid and not only the current row. A SEL cell holding Nothing counts
                    ' as unchecked.
                    For i As Integer = 0 To ProdutosDataGridView.Rows.Count - 1
                        If CBool(ProdutosDataGridView.Rows(i).Cells("SEL").Value) Then
                            dTOTAL += ProdutosDataGridView.Rows(i).Cells("VALORTOTAL").Value
                        End If
                    Next


                    '--exibe totais do produto ----------------------------------------------------------------

                    If iRow >= 0 AndAlso sCod <> String.Empty Then

                        '--exibe o que esta em EDICAO itens do Grid-----------------------------------------

                        EmbalagemLabel.Text = objAUX.FormatDEC(CStr(ProdutosDataGridView.Rows(iRow).Cells("EMBALAGEM" & sCod).Value), iCasasQtd, True)
                        SugestaoLabel.Text = objAUX.FormatDEC(CStr(ProdutosDataGridView.Rows(iRow).Cells("PENDENTE" & sCod).Value), iCasasQtd, True)
                        ' When CALCSUG is Nothing, zero is shown, written with a comma as the
                        ' decimal separator.
                        If ProdutosDataGridView.Rows(iRow).Cells("CALCSUG" & sCod).Value IsNot Nothing Then
                            CalcSugLabel.Text = objAUX.FormatDEC(CStr(ProdutosDataGridView.Rows(iRow).Cells("CALCSUG" & sCod).Value), iCasasQtd, True)
                        Else
                            CalcSugLabel.Text = objAUX.FormatDEC("0,00", iCasasQtd, True)
                        End If

                        LinhaLabel.Text = CStr(ProdutosDataGridView.Rows(iRow).Cells("LINHA").Value)
                        FabricanteLabel.Text = CStr(ProdutosDataGridView.Rows(iRow).Cells("FABRICANTE").Value)
                        MargemLabel.Text = objAUX.FormatDEC(CStr(ProdutosDataGridView.Rows(iRow).Cells("MARGEM" & sCod).Value), 4, True)
                        Atributo1Label.Text = CStr(ProdutosDataGridView.Rows(iRow).Cells("ATRIBUTO1").Value)

                        ' Shows the store's sales and quote values as one "venda/orcamento" pair,
                        ' for example "12/3".
                        VdaOrcLabel.Text = CStr(ProdutosDataGridView.Rows(iRow).Cells("venda" & sCod).Value & "/" & ProdutosDataGridView.Rows(iRow).Cells("orcamento" & sCod).Value)

                        AbcQLabel.Text = CStr(ProdutosDataGridView.Rows(iRow).Cells("ABCQTD" & sCod).Value)
                        RankQLabel.Text = CStr(ProdutosDataGridView.Rows(iRow).Cells("RANKQTD" & sCod).Value)

                        ' Date cells that are DBNull show as blank instead of being passed to
                        ' CStr.
                        If ProdutosDataGridView.Rows(iRow).Cells("DTCOMPRA" & sCod).Value IsNot System.DBNull.Value Then
                            dtCompraLabel.Text = CStr(ProdutosDataGridView.Rows(iRow).Cells("DTCOMPRA" & sCod).Value)
                        Else
                            dtCompraLabel.Text = String.Empty
                        End If

                        CompraLabel.Text = objAUX.FormatDEC(CStr(ProdutosDataGridView.Rows(iRow).Cells("VCOMPRA" & sCod).Value), iCasasVLR, True)
                        AbcVLabel.Text = CStr(ProdutosDataGridView.Rows(iRow).Cells("ABCVALOR" & sCod).Value)
                        RankVLabel.Text = CStr(ProdutosDataGridView.Rows(iRow).Cells("RANKVALOR" & sCod).Value)

                        If ProdutosDataGridView.Rows(iRow).Cells("DTVENDA" & sCod).Value IsNot System.DBNull.Value Then
                            dtVendaLabel.Text = CStr(ProdutosDataGridView.Rows(iRow).Cells("DTVENDA" & sCod).Value)
                        Else
                            dtVendaLabel.Text = String.Empty
                        End If

                        VendaLabel.Text = objAUX.FormatDEC(CStr(ProdutosDataGridView.Rows(iRow).Cells("VVENDA" & sCod).Value), iCasasVLR, True)

                        ' This is the daily demand for the store. Each value derived from it below
                        ' divides by it.
                        Dim dVendIndvDia As Decimal = CDec(ProdutosDataGridView.Rows(iRow).Cells("CALCULADA" & sCod & "DIA").Value)

                        ' With zero demand, days of stock and coverage after purchase cannot be
                        ' computed, so both show "*" instead of dividing by zero.
                        If dVendIndvDia = 0 Then
                            DiasEstoqueLabel.Text = "*"
                            CompraDemLabel.Text = "*"
                        Else
                            ' Days of stock are stock divided by daily demand, rounded up. For
                            ' example, stock 10 and demand 3 per day give 3.33, shown as 4.
                            Dim dDias As Decimal = Math.Ceiling(CDec(ProdutosDataGridView.Rows(iRow).Cells("ESTOQUE" & sCod).Value / dVendIndvDia))
                            DiasEstoqueLabel.Text = objAUX.FormatDEC(CStr(dDias), 0, True)
                            ' Coverage after buying adds the purchase quantity times the pack size
                            ' to the stock, then divides by daily demand. For example, stock 10,
                            ' purchase 2, pack 6 and demand 3 give (10 + 12) / 3 = 7.33.
                            Dim dVendDemanda As Decimal = (ProdutosDataGridView.Rows(iRow).Cells("ESTOQUE" & sCod).Value + (ProdutosDataGridView.Rows(iRow).Cells("COMPRA" & sCod).Value * ProdutosDataGridView.Rows(iRow).Cells("EMBALAGEM" & sCod).Value)) / dVendIndvDia
                            CompraDemLabel.Text = objAUX.FormatDEC(CStr(dVendDemanda), 0, True)
                        End If

                        DemDiaLabel.Text = objAUX.FormatDEC(CStr(ProdutosDataGridView.Rows(iRow).Cells("CALCULADA" & sCod & "DIA").Value), 4, True)
                        ' Demand over the period is daily demand multiplied by the row's DIAS
                        ' value. For example, 3 per day over 15 days gives 45.
                        DemMultLabel.Text = objAUX.FormatDEC(CStr(ProdutosDataGridView.Rows(iRow).Cells("CALCULADA" & sCod & "DIA").Value * ProdutosDataGridView.Rows(iRow).Cells("DIAS").Value), 4, True)
                        InformadaLabel.Text = objAUX.FormatDEC(CStr(ProdutosDataGridView.Rows(iRow).Cells("INFORMADA" & sCod & "DIA").Value), 4, True)
                        MinimoLabel.Text = objAUX.FormatDEC(CStr(ProdutosDataGridView.Rows(iRow).Cells("QTAESTOQUEMINIMO" & sCod).Value), 4, True)
                        EstoqueLabel.Text = objAUX.FormatDEC(CStr(ProdutosDataGridView.Rows(iRow).Cells("ESTOQUE" & sCod).Value), iCasasQtd, True)
                        QtdGridLabel.Text = objAUX.FormatDEC(CStr(ProdutosDataGridView.Rows(iRow).Cells("COMPRA" & sCod).Value), iCasasQtd, True)
                        QtdLabel.Text = objAUX.FormatDEC(CStr(ProdutosDataGridView.Rows(iRow).Cells("TOTAL" & sCod).Value), iCasasQtd, True)
                        ' The selected-rows total from the loop above is formatted with the value
                        ' decimal places.
                        TotalLabel.Text = objAUX.FormatDEC(objAUX.FormatDEC(CStr(dTOTAL), iCasasVLR, True), iCasasVLR, True)

                        ProdutoTextBox.Text = CStr(ProdutosDataGridView.Rows(iRow).Cells("DESCRICAO").Value)
                        CodigoLabel.Text = CStr(ProdutosDataGridView.Rows(iRow).Cells("CODIGO").Value)
                    End If

                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message,
                               "Erro Grid_Multiloja",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only when InsertPedido and InsertProdPed both succeed and _drPedidoNew holds a
    ''' non-empty order number. Every other outcome shows a message and returns False.
    ''' </summary>
    Private Function Insert_Loja() As Boolean

        Dim dtpedido As New DataTable
        ' Used only to look up the COTEFACIL supplier row on the same connection as _oComando.
        Dim cmGeraNroPE As New GenericCommand

        Try

            If Me.InsertPedido Then

                If Me.InsertProdPed Then

                    If Not _drPedidoNew Is Nothing AndAlso _drPedidoNew("NRO_PEDIDO").ToString <> String.Empty Then

                        MessageBox.Show(Me, "Pedido " & _drPedidoNew("NRO_PEDIDO").ToString & " Gerado !",
                                       "Atenção",
                                       MessageBoxButtons.OK,
                                       MessageBoxIcon.Information)

                        ' When the current supplier's FLAG_PEDIDO_TXT is "S", GeraTxt is called
                        ' for the new order with Nothing as its second argument.
                        If _drFabricante("FLAG_PEDIDO_TXT").ToString.Trim.ToUpper = "S" Then
                            Me.GeraTxt(_drPedidoNew("NRO_PEDIDO").ToString, Nothing)
                        End If

                        '--se coteFacil só gera texto, senão vai gerar o pedido para o COTEFACIL ----------------------------
                        If _drFabricante("DSC_FANTASIA").ToString.ToUpper <> "COTEFACIL" Then

                            ' This block runs only for suppliers other than COTEFACIL. It reads
                            ' the COTEFACIL supplier row, and if that row's flag is "S" it asks
                            ' the user, with No as the default. A Yes answer calls GeraTxt again,
                            ' passing that row.
                            cmGeraNroPE.Connection = _oComando.Connection
                            cmGeraNroPE.CommandText = StringConexao.FabFantasia("COTEFACIL")
                            If _oAdo.GenericReadSql(dtpedido, cmGeraNroPE, "COTEFACIL", Nothing, True) AndAlso dtpedido.Rows.Count >= 1 Then
                                If dtpedido.Rows(0)("FLAG_PEDIDO_TXT").ToString.Trim.ToUpper = "S" Then
                                    Dim dgRemSearch As DialogResult = MessageBox.Show(Me,
                                               "Gera Pedido COTEFACIL ?",
                                               "Atenção",
                                               MessageBoxButtons.YesNo,
                                               MessageBoxIcon.Information,
                                               MessageBoxDefaultButton.Button2)
                                    If dgRemSearch = Windows.Forms.DialogResult.Yes Then
                                        Me.GeraTxt(_drPedidoNew("NRO_PEDIDO").ToString, dtpedido.Rows(0))
                                    End If
                                End If

                            End If

                        End If
                        ' The result is True whether or not the optional GeraTxt calls ran.
                        Return True

                    Else
                        ' Both inserts reported success, but no order row with a number was loaded
                        ' back.
                        MessageBox.Show(Me, "Não Foi Possivel Gerar Pedido, Entre em Contato com Seu Suporte !",
                                 "Atenção",
                                 MessageBoxButtons.OK,
                                 MessageBoxIcon.Information)
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If

        Catch ex As SqlException
            ' The inner exception message is added to the error text when there is one, otherwise
            ' it is left blank.
            Dim sInterna As String = If(ex.InnerException Is Nothing, String.Empty, ex.InnerException.Message)
            ' 2627 is SQL Server's error number for a duplicate key, shown here as an order number
            ' that already exists.
            If ex.Number = 2627 Then
                MessageBox.Show(Me, "Numero de Pedido já Existente !" & vbCrLf &
                                     "Mensagem: " & ex.Message & vbCrLf &
                                     "Código De Erro: " & ex.ErrorCode & vbCrLf &
                                     "Linha: " & ex.LineNumber & vbCrLf &
                                     "Status: " & ex.State & vbCrLf &
                                     "Exceção: " & sInterna,
                                     "Atenção",
                                     MessageBoxButtons.OK,
                                     MessageBoxIcon.Error)
            Else
                MessageBox.Show(Me, "Mensagem: " & ex.Message & vbCrLf &
                                     "Código De Erro: " & ex.ErrorCode & vbCrLf &
                                     "Linha: " & ex.LineNumber & vbCrLf &
                                     "Status: " & ex.State & vbCrLf &
                                     "Exceção: " & sInterna,
                                     "Atenção",
                                     MessageBoxButtons.OK,
                                     MessageBoxIcon.Error)
            End If
            Return False

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message,
                                "Insert_Loja",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Shows a "Gravando Pedido..." alert, gets the next order number for the store and supplier,
    ''' and sums TOTAL and COMPRA over the grid. When both sums are positive, it inserts the order
    ''' header and reads it back into _drPedidoNew. It returns False, after a message, when there is
    ''' nothing to order or a step fails.
    ''' </summary>
    Private Function InsertPedido() As Boolean

        Dim sData As String = String.Empty
        Dim dTOTAL As Decimal = 0
        Dim sNumeroPEDIDO As String = String.Empty
        Dim dt As New DataTable

        Try

            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Gravando Pedido..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Show(Me)
            _oMsg.Refresh()

            ' Sets the return value in advance, so reaching the end of the method without a Return
            ' gives True.
            InsertPedido = True

            _oComando.CommandText = StringConexao.NextPed
            _oComando.Parameters.Clear()
            _oComando.Parameters.AddWithValue("@CODLOJA", sCodLoja)
            _oComando.Parameters.AddWithValue("@CODRELACIONA", _drFabricante("COD_FABRICANTE"))

            ' The emptiness check always passes here, because the number was just initialised. If
            ' the query returns no rows, the order number becomes "1".
            If _oAdo.GenericReadSql(dt, _oComando, "Pedido", Nothing, True) AndAlso sNumeroPEDIDO = String.Empty Then
                If dt.Rows.Count > 0 Then
                    sNumeroPEDIDO = dt.Rows(0)("NRO_PEDIDO")
                Else
                    sNumeroPEDIDO = 1
                End If
            End If

            _oComando.CommandText = StringConexao.InsertPedido
            ' The emission date is passed to the insert as a string built from PegaData.
            sData = objDATA.DToST(PegaData, False)

            ' _dQtdPedido is reset before summing. Unlike the panel total in Grid_Multiloja, both
            ' sums cover every row whether or not SEL is checked. For example, rows with TOTAL 50
            ' and 0 and COMPRA 5 and 0 give 50 and 5.
            _dQtdPedido = 0
            For i As Integer = 0 To ProdutosDataGridView.Rows.Count - 1
                dTOTAL += ProdutosDataGridView.Rows(i).Cells("TOTAL").Value
                _dQtdPedido += ProdutosDataGridView.Rows(i).Cells("COMPRA").Value
            Next

            ' Both the value and the quantity must be positive, otherwise no header is written.
            If dTOTAL > 0 AndAlso _dQtdPedido > 0 Then
                With _oComando.Parameters
                    .Clear()
                    .AddWithValue("@NROPEDIDO", sNumeroPEDIDO)
                    .AddWithValue("@CODRELACIONA", _drFabricante("cod_fabricante"))
                    .AddWithValue("@CODUSER", ProPublicas.sUser)
                    .AddWithValue("@DTAEMISSAO", sData)
                    .AddWithValue("@DSCCABECARIO", "COMPRA")
                    ' The delivery date is always left null. The delivery deadline is null unless
                    ' _sDtEntrega holds a value.
                    .AddWithValue("@DTAENTREGA", DBNull.Value)
                    If _sDtEntrega = String.Empty Then
                        .AddWithValue("@DTAPRAZOENTREGA", DBNull.Value)
                    Else
                        .AddWithValue("@DTAPRAZOENTREGA", _sDtEntrega)
                    End If
                    ' New orders get "G" in the table, status and order flags, and "F" as the
                    ' relation flag.
                    .AddWithValue("@FLAGTAB", "G")
                    .AddWithValue("@STATUSPEDIDO", "G")
                    ' All discounts, freight, withheld, substitution, IPI and pass-through amounts
                    ' start at zero. So the gross and net values below are both the grid total.
                    .AddWithValue("@PERDESF", 0)
                    .AddWithValue("@PERDES1", 0)
                    .AddWithValue("@PERDES2", 0)
                    .AddWithValue("@PERDES3", 0)
                    .AddWithValue("@VLRFRETE", 0)
                    .AddWithValue("@VLRRETIDO", 0)
                    .AddWithValue("@VLROUTROS", 0)
                    .AddWithValue("@VLRSUBSTITUICAO", 0)
                    .AddWithValue("@VLRBRUTO", dTOTAL)
                    .AddWithValue("@VLRLIQUIDO", dTOTAL)
                    .AddWithValue("@VLRIPI", 0)
                    .AddWithValue("@VLRREPASSE", 0)
                    .AddWithValue("@VLRDESF", 0)
                    .AddWithValue("@VLRDES1", 0)
                    .AddWithValue("@VLRDES2", 0)
                    .AddWithValue("@VLRDES3", 0)
                    .AddWithValue("@FLAGPEDIDO", "G")
                    .AddWithValue("@CODLOJA", sCodLoja)
                    .AddWithValue("@FLAGRELACIONA", "F")
                End With


                ' If the insert fails, the method returns False without loading _drPedidoNew.
                If Not _oAdo.GenericExecSqlNonQuery(_oComando, False, False, True, True) Then
                    Return False
                Else
                    ' _oComando keeps the insert's parameters, so the appended filter binds
                    ' @NROPEDIDO to the number just inserted.
                    _oComando.CommandText = StringConexao.Pedido(CStr(_drFabricante("COD_FABRICANTE")), "F", sCodLoja, String.Empty, False)
                    _oComando.CommandText &= " AND NRO_PEDIDO = @NROPEDIDO "
                    dt = New DataTable
                    If _oAdo.GenericReadSql(dt, _oComando, "Pedido", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                        ' _drPedidoNew is assigned only when the reload finds a row. Insert_Loja
                        ' checks it before reporting success.
                        _drPedidoNew = dt.Rows(0)
                    End If

                End If
            Else
                ' Reached when the grid's value or quantity sum is zero or less.
                MessageBox.Show(Me, "Não Há Itens Selecionados Para a Geração de Pedido !",
                        "Atenção",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Error)
                Return False
            End If

        Catch ex As SqlException
            Dim sInterna As String = If(ex.InnerException Is Nothing, String.Empty, ex.InnerException.Message)
            ' Same duplicate-key handling as in Insert_Loja, so the user sees the cause before the
            ' method returns False.
            If ex.Number = 2627 Then
                MessageBox.Show(Me, "Número de Pedido Já Existente !" & vbCrLf &
                                     "Mensagem: " & ex.Message & vbCrLf &
                                     "Código De Erro: " & ex.ErrorCode & vbCrLf &
                                     "Linha: " & ex.LineNumber & vbCrLf &
                                     "Status: " & ex.State & vbCrLf &
                                     "Exceção: " & sInterna,
                                     "Atenção",
                                     MessageBoxButtons.OK,
                                     MessageBoxIcon.Error)
            Else
                MessageBox.Show(Me, "Mensagem: " & ex.Message & vbCrLf &
                                     "Código De Erro: " & ex.ErrorCode & vbCrLf &
                                     "Linha: " & ex.LineNumber & vbCrLf &
                                     "Status: " & ex.State & vbCrLf &
                                     "Exceção: " & sInterna,
                                     "Atenção",
                                     MessageBoxButtons.OK,
                                     MessageBoxIcon.Error)
            End If
            Return False

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message,
                                "Erro Insert Pedido",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error)
            Return False
        Finally
            ' Closes the alert on every exit, including the early returns and the error paths.
            FechaShow(_oMsg)
        End Try

    End Function
End Class
