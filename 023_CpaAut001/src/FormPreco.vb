' Compares purchase prices for the products in _dgProduto across the suppliers picked in a dialog,
' then writes purchase orders for the chosen supplier cells. On load the supplier dialog filters
' _dtFab into _drFab. Desenhar builds one column per supplier in both grids, and Preenche fills
' one row per product with each supplier's discounted value, marking the lowest in red. A red cell
' is the only record of a choice: the Enter key moves it, verificaTotais sums red cells into the
' total grid, and the insert methods order only red cells. F12 writes one order per supplier, or
' per supplier and store in multi-store mode. F9, a cancelled dialog or an empty selection close
' the form with _bSair True.
Imports Conexao.ADOSeven
Imports Auxiliares
Imports Almevik

Public Class FormPreco

    ''' <summary>
    ''' Disabling the button while Sair runs means a second trigger, such as the F9 key routed
    ''' through FormPreco_KeyDown, finds Enabled False and does nothing.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled = True Then
                F9Button.Enabled = False
                Sair(True)
                F9Button.Enabled = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

        End Try
    End Sub


    ''' <summary>
    ''' The store mode in ProPublicas.bMultiloja picks the writer. The form closes with _bSair False
    ''' only when the writer reports success; otherwise it stays open with the choices it still has,
    ''' so the user can change them and press F12 again.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim bRet As Boolean = False
        Try
            If F12Button.Enabled = True Then
                F12Button.Enabled = False
                If ProPublicas.bMultiloja = False Then
                    bRet = InsertLoja()
                Else
                    bRet = InsertMultiloja()
                End If

                If bRet = True Then
                    Sair(False)
                End If

                F12Button.Enabled = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

        End Try
    End Sub


    ''' <summary>
    ''' Set only by Sair: True when the form is left without ordering, False after a successful F12.
    ''' It is public so the caller can read it once the form has closed.
    ''' </summary>
    Public _bSair As Boolean = False
    ''' <summary>
    ''' When False, the load path closes without telling the user that no supplier was selected.
    ''' </summary>
    Public _bMsg As Boolean = True
    ''' <summary>
    ''' Source products, read by column name: CODIGO, DESCRICAO, SEQ, plus COMPRA, TOTAL and
    ''' EMBALAGEM in single-store mode. Multi-store mode reads QTDTOTAL and VALORTOTAL, and also
    ''' COMPRA, TOTAL and EMBALAGEM with a store code appended.
    ''' </summary>
    Public _dgProduto As New DataGridView
    ''' <summary>
    ''' One command object shared by every query in the form. Each method overwrites CommandText and
    ''' Parameters, so no two database steps may run at the same time.
    ''' </summary>
    Private _oComando As New Conexao.GenericCommand
    Private _oAdo As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' Supplier list with COD_FORNECEDOR and DSC_FANTASIA. It is handed to the selection dialog and
    ''' filtered into _drFab.
    ''' </summary>
    Public _dtFab As New DataTable
    ''' <summary>
    ''' Progress popup. Each long step replaces it with a new instance and closes it through
    ''' Auxiliar.FechaShow.
    ''' </summary>
    Private _oMsg As New FrmShowAlert
    Private _oData As New Auxiliares.Data
    ''' <summary>
    ''' Parallel to _arrDscLoja: index j gives a store code here and its description there. Used
    ''' only in multi-store mode.
    ''' </summary>
    Public _arrCodLoja As ArrayList
    Public _arrDscLoja As ArrayList
    ''' <summary>
    ''' Selected supplier rows, filled in FormPreco_Load before Desenhar runs. Their order sets the
    ''' order of the supplier columns, and every later method assumes the array is set.
    ''' </summary>
    Private _drFab() As DataRow
    ''' <summary>
    ''' Grid columns are keyed by supplier code plus "FORNECEDOR", so supplier 15 becomes
    ''' "15FORNECEDOR". Every other method finds its cells by building the same key. The three fixed
    ''' columns take indices 0 to 2, which the Enter handler relies on.
    ''' </summary>
    Private Sub Desenhar()
        Dim sCodCol As String = String.Empty
        Try
            With ProdutoDataGridView
                .Rows.Clear()
                .Columns.Clear()

                .Columns.Add("CODIGO", "CÓDIGO")
                .Columns("CODIGO").Width = 120

                .Columns.Add("DESCRICAO", "DESCRIÇÃO")
                .Columns("DESCRICAO").Width = 250

                .Columns.Add("QUANTIDADE", "Quant.")
                .Columns("QUANTIDADE").Width = 80
                .Columns("QUANTIDADE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                For i As Integer = 0 To _drFab.Length - 1
                    sCodCol = _drFab(i).Item("COD_FORNECEDOR") & "FORNECEDOR"
                    .Columns.Add(sCodCol, _drFab(i).Item("DSC_FANTASIA"))
                    .Columns.Item(sCodCol).Width = 100
                    .Columns.Item(sCodCol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                Next

            End With

            ' The total grid holds supplier columns only and one row, index 0, which
            ' verificaTotais fills.
            With TotalDataGridView
                For i As Integer = 0 To _drFab.Length - 1
                    sCodCol = _drFab(i).Item("COD_FORNECEDOR") & "FORNECEDOR"
                    .Columns.Add(sCodCol, _drFab(i).Item("DSC_FANTASIA"))
                    .Columns.Item(sCodCol).Width = 100
                    .Columns.Item(sCodCol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                Next

                .Rows.Add()
            End With

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

        End Try
    End Sub


    Private Sub FormPreco_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim arrCodFabrica As New List(Of String)
        Dim strCodFab As String = String.Empty
        Try
            ' The shared command must have its connection before Preenche runs its discount
            ' queries.
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oBrownser._dtFor = _dtFab
            _oBrownser.ShowDialog(Me)

            ' Selected supplier codes from the dialog. The loop below quotes them for a DataTable
            ' filter.
            arrCodFabrica = _oBrownser._sCodFor

            ' _bF9 True means the dialog was cancelled, and the form then closes without building
            ' anything.
            If _oBrownser._bF9 = False Then
                If arrCodFabrica.Count > 0 Then
                    ' Codes 10 and 22 build "'10','22'", so the filter becomes COD_FORNECEDOR IN (
                    ' '10','22' ).
                    For i As Integer = 0 To arrCodFabrica.Count - 1
                        If i > 0 Then
                            strCodFab += ","
                        End If
                        strCodFab += "'" & arrCodFabrica(i) & "'"
                    Next
                    _drFab = _dtFab.Select("COD_FORNECEDOR IN ( " & strCodFab & " )")
                    ' Desenhar must run first, because Preenche writes into the supplier columns
                    ' it creates.
                    Desenhar()
                    Preenche()
                Else
                    If _bMsg = True Then
                        MessageBox.Show(Me, "É Necessário Selecionar Fornecedor !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    Sair(True)
                End If
            Else
                Sair(True)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPreco_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Supplier selection dialog, shown once from FormPreco_Load.
    ''' </summary>
    Private _oBrownser As New FormFornecedor
    ''' <summary>
    ''' Writes one order per selected supplier in the current store through InsertPedido. Returns
    ''' True when at least one order was written and no supplier failed.
    ''' </summary>
    Private Function InsertLoja() As Boolean
        Dim bRet As Boolean
        Dim drPedido As DataRow = Nothing

        Dim bBruto As Boolean = False
        Dim bFalha As Boolean = False

        Try

            For i As Integer = 0 To _drFab.Length - 1
                ' Messages appear only for suppliers that produced an order (bBruto True). If no
                ' supplier had a chosen product, bRet stays False and F12 leaves the form open.
                ' Any supplier that fails makes the result False. The choices of a supplier whose
                ' order was written are cleared, so a later F12 does not order them again.
                If InsertPedido(_drFab(i).Item("COD_FORNECEDOR"), drPedido, bBruto) Then
                    If bBruto = True Then
                        MessageBox.Show(Me, "Pedido " & drPedido("NRO_PEDIDO").ToString & " Gerado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        bRet = True
                        For Each oRow As DataGridViewRow In ProdutoDataGridView.Rows
                            oRow.Cells(_drFab(i).Item("COD_FORNECEDOR") & "FORNECEDOR").Style.ForeColor = Color.Black
                        Next
                    End If
                Else
                    bFalha = True
                    If bBruto = True Then
                        MessageBox.Show(Me, "Não Foi Possivel Gerar Pedido.Entre em Contato com Seu Suporte !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Next
            If bFalha Then bRet = False
            ' Cells turned black above drop out of the totals, so a supplier that was just ordered
            ' shows zero.
            verificaTotais()

        Catch ex As SqlClient.SqlException
            ' SQL Server error 2627 is a unique key violation, reported here as an order number
            ' that already exists.
            If ex.Number = 2627 Then
                MessageBox.Show(Me, "Numero de Pedido já Existe !" & vbNewLine & _
                               "Mensagem: " & ex.Message & vbNewLine & _
                               "Código De Erro: " & ex.ErrorCode & vbNewLine & _
                               "Linha: " & ex.LineNumber & vbNewLine & _
                               "Status: " & ex.State & vbNewLine & _
                               "Exceção: " & If(ex.InnerException Is Nothing, String.Empty, ex.InnerException.Message), _
                               "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show(Me, "Mensagem: " & ex.Message & vbNewLine & _
                                "Código De Erro: " & ex.ErrorCode & vbNewLine & _
                                "Linha: " & ex.LineNumber & vbNewLine & _
                                "Status: " & ex.State & vbNewLine & _
                                "Exceção: " & If(ex.InnerException Is Nothing, String.Empty, ex.InnerException.Message), _
                                "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            bRet = False

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Insert_Loja", MessageBoxButtons.OK, MessageBoxIcon.Error)
            bRet = False
        Finally

        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Multi-store version of InsertLoja. For each supplier it calls InsertPedMult once per store
    ''' code in _arrCodLoja. InsertPedMult clears the store code it was given when that store had
    ''' nothing to order, and the empty-code checks below then skip every message for that store.
    ''' </summary>
    Private Function InsertMultiloja() As Boolean
        Dim oBrownser As New FormbrowsePrd

        Dim dtLoja As New DataTable
        Dim sLoja As String = String.Empty
        Dim bRet As Boolean
        Dim drPedido As DataRow = Nothing
        Dim bFalha As Boolean = False

        Try
            bRet = False
            For i As Integer = 0 To _drFab.Length - 1
                Dim bFalhaFab As Boolean = False
                For j As Integer = 0 To _arrCodLoja.Count - 1
                    sLoja = _arrCodLoja(j)
                    ' drPedido is filled by InsertPedMult and holds the order just written, which
                    ' the success message below reads.
                    If InsertPedMult(drPedido, sLoja, _drFab(i).Item("COD_FORNECEDOR")) Then
                        If sLoja.Trim <> String.Empty Then
                            MessageBox.Show(Me, "Pedido " & drPedido("NRO_PEDIDO").ToString & " Gerado Para a Loja " & _arrCodLoja(j) & " - " & _arrDscLoja(j), _
                                                "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            bRet = True
                        End If
                    Else
                        If sLoja.Trim <> String.Empty Then
                            MessageBox.Show(Me, "Não Foi Possível Gerar Pedido, Entre em Contato com seu Suporte !", _
                                                        "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            ' A store that failed keeps its supplier's red cells, so a later F12
                            ' tries that supplier again.
                            bFalhaFab = True
                        End If
                    End If
                Next
                ' As in InsertLoja: a supplier whose orders were all written loses its choices.
                If bFalhaFab Then
                    bFalha = True
                Else
                    For Each oRow As DataGridViewRow In ProdutoDataGridView.Rows
                        oRow.Cells(_drFab(i).Item("COD_FORNECEDOR") & "FORNECEDOR").Style.ForeColor = Color.Black
                    Next
                End If
            Next
            ' A failure in any supplier overrides earlier successes, and the form stays open.
            If bFalha Then bRet = False
            verificaTotais()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Insert_Multiloja", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            bRet = False
        Finally

        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Writes one order header for supplier sCodFab in ProPublicas.sCodLoja, then its product lines
    ''' through InsertProdPed. bBruto reports whether an order was actually written. A supplier with
    ''' no chosen products returns True with bBruto False, so the caller treats it as neither
    ''' success nor failure.
    ''' </summary>
    Private Function InsertPedido(ByVal sCodFab As String, ByRef drPedido As DataRow, ByRef bBruto As Boolean) As Boolean
        Dim bRet As Boolean
        Dim sDataEmissao As String = String.Empty
        Dim dValorTotal As Decimal = Decimal.Zero
        Dim dQuantTotal As Decimal = Decimal.Zero
        Dim sNroPedido As New String("")
        Dim sCodCol As New String("")

        Dim dtPedido As New DataTable
        Dim iCol As Integer = -1

        Try
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Gravando Pedido..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Show(Me)
            _oMsg.Refresh()
            bRet = True

            ' NextPed returns the next order number for this store and supplier pair.
            _oComando.CommandText = StringConexao.NextPed
            _oComando.Parameters.Clear()
            _oComando.Parameters.AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
            _oComando.Parameters.AddWithValue("@CODRELACIONA", sCodFab)

            If _oAdo.GenericReadSql(dtPedido, _oComando, "Pedido", Nothing, True) Then
                If sNroPedido = String.Empty Then
                    If dtPedido.Rows.Count > 0 Then
                        sNroPedido = dtPedido.Rows(0).Item("NRO_PEDIDO")
                    Else
                        ' When the query gives no row, numbering starts at 1. If the read itself
                        ' fails, sNroPedido stays empty.
                        sNroPedido = 1
                    End If
                End If
            End If

            _oComando.CommandText = StringConexao.InsertPedido
            ' The emission date is the company's billing date from Publicas.drEmpresa, formatted
            ' by DToST.
            sDataEmissao = _oData.DToST(CDate(Publicas.drEmpresa("DTA_FATURAMENTO")), False)
            dQuantTotal = Decimal.Zero

            sCodCol = sCodFab & "FORNECEDOR"

            ' The lookup throws if the supplier has no column, and the generic handler below then
            ' returns False.
            iCol = ProdutoDataGridView.Columns.Item(sCodCol).Index

            ' Sums the undiscounted TOTAL and COMPRA from _dgProduto for each product whose cell
            ' in this supplier's column is red. Two red products with TOTAL 100 and 50 and COMPRA
            ' 10 and 5 give 150 and 15.
            For i As Integer = 0 To ProdutoDataGridView.Rows.Count - 1

                If ProdutoDataGridView.Rows(i).Cells(iCol).Style.ForeColor = Color.Red Then

                    For x As Integer = 0 To _dgProduto.Rows.Count - 1
                        If _dgProduto.Rows(x).Cells("CODIGO").Value = ProdutoDataGridView.Rows(i).Cells("CODIGO").Value Then
                            dValorTotal += _dgProduto.Rows(x).Cells("TOTAL").Value
                            dQuantTotal += _dgProduto.Rows(x).Cells("COMPRA").Value
                        End If
                    Next

                End If

            Next

            ' Both sums must be positive, or no header is written.
            If dValorTotal > 0 AndAlso dQuantTotal > 0 Then
                With _oComando.Parameters
                    .Clear()
                    .AddWithValue("@NROPEDIDO", sNroPedido)
                    .AddWithValue("@CODRELACIONA", sCodFab)
                    .AddWithValue("@CODUSER", ProPublicas.sUser)
                    .AddWithValue("@DTAEMISSAO", sDataEmissao)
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
                    ' Gross and net are both the undiscounted sum, since every discount field is
                    ' sent as zero.
                    .AddWithValue("@VLRBRUTO", dValorTotal)
                    .AddWithValue("@VLRLIQUIDO", dValorTotal)
                    .AddWithValue("@VLRIPI", 0)
                    .AddWithValue("@VLRREPASSE", 0)
                    .AddWithValue("@VLRDESF", 0)
                    .AddWithValue("@VLRDES1", 0)
                    .AddWithValue("@VLRDES2", 0)
                    .AddWithValue("@VLRDES3", 0)
                    .AddWithValue("@FLAGPEDIDO", "G")
                    .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                    .AddWithValue("@FLAGRELACIONA", "F")
                End With

                ' The order is read back by number to obtain IDE_PEDIDO, which the product lines
                ' need.
                If _oAdo.GenericExecSqlNonQuery(_oComando, False, False, True, True) Then
                    ' The @NROPEDIDO parameter left over from the insert is still in the
                    ' collection and feeds the filter added on the next line.
                    _oComando.CommandText = StringConexao.Pedido(sCodFab, "F", ProPublicas.sCodLoja, String.Empty, False)
                    _oComando.CommandText &= " AND NRO_PEDIDO = @NROPEDIDO "
                    dtPedido = New DataTable

                    If _oAdo.GenericReadSql(dtPedido, _oComando, "Pedido", Nothing, True) Then
                        If dtPedido.Rows.Count > 0 Then
                            drPedido = dtPedido.Rows(0)
                            ' The popup is closed before InsertProdPed opens its own.
                            Auxiliar.FechaShow(_oMsg)
                            bRet = InsertProdPed(drPedido, sCodFab)
                            ' bBruto is True even when the product lines failed, and bRet then
                            ' carries that failure.
                            bBruto = True
                        End If
                    End If

                Else
                    bRet = False
                End If
            Else
                ' Nothing was chosen for this supplier, which counts as success with no order.
                bBruto = False
                bRet = True
            End If

        Catch ex As SqlClient.SqlException
            If ex.Number = 2627 Then
                MessageBox.Show(Me, "Número de Pedido já Existe !" & vbNewLine & _
                                "Mensagem: " & ex.Message & vbNewLine & _
                                "Código De Erro: " & ex.ErrorCode & vbNewLine & _
                                "Linha: " & ex.LineNumber & vbNewLine & _
                                "Status: " & ex.State & vbNewLine & _
                                "Exceção: " & If(ex.InnerException Is Nothing, String.Empty, ex.InnerException.Message), _
                                "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show(Me, "Mensagem: " & ex.Message & vbNewLine & _
                                "Código De Erro: " & ex.ErrorCode & vbNewLine & _
                                "Linha: " & ex.LineNumber & vbNewLine & _
                                "Status: " & ex.State & vbNewLine & _
                                "Exceção: " & If(ex.InnerException Is Nothing, String.Empty, ex.InnerException.Message), _
                                "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            bRet = False

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Insert Pedido", MessageBoxButtons.OK, MessageBoxIcon.Error)
            bRet = False

        Finally
            ' Runs on every exit path, so the popup never outlives the call.
            Auxiliar.FechaShow(_oMsg)
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Writes one order line per red product in this supplier's column. The command joins
    ''' InsertPedidoProduto with AtuPend(True), so each execution runs both statements.
    ''' </summary>
    Private Function InsertProdPed(ByVal drPedido As DataRow, ByVal sCodFab As String) As Boolean
        Dim bRet As Boolean
        Dim sCodCol As String = String.Empty
        Dim iColFor As Integer = 0
        Dim dValor As Decimal

        Try
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Gravando Produtos no Pedido..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Show(Me)
            _oMsg.Refresh()
            _oComando.CommandText = StringConexao.InsertPedidoProduto & StringConexao.AtuPend(True)

            sCodCol = sCodFab & "FORNECEDOR"
            iColFor = ProdutoDataGridView.Columns.Item(sCodCol).Index

            ' Rows whose cell in this supplier's column is not red are skipped.
            For i As Integer = 0 To ProdutoDataGridView.Rows.Count - 1

                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                If ProdutoDataGridView.Rows(i).Cells(iColFor).Style.ForeColor = Color.Red Then
                    dValor = Decimal.Zero
                    For x As Integer = 0 To _dgProduto.RowCount - 1
                        If _dgProduto.Rows(x).Cells("CODIGO").Value = ProdutoDataGridView.Rows(i).Cells("CODIGO").Value Then
                            ' The grid holds the discounted line value, so dividing by COMPRA
                            ' gives the unit price. For example 90.00 over 10 units gives 9.00.
                            dValor = ProdutoDataGridView.Rows(i).Cells(sCodFab & "FORNECEDOR").Value
                            dValor = dValor / _dgProduto.Rows(x).Cells("COMPRA").Value
                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODPRODUTO", Trim(_dgProduto.Rows(x).Cells("CODIGO").Value))
                                .AddWithValue("@DSCPRODUTO", Trim(_dgProduto.Rows(x).Cells("DESCRICAO").Value))
                                ' SEQ is padded left with zeros to three characters, so 7 becomes
                                ' "007".
                                .AddWithValue("@NROLINDT", Publicas.objSTR.PadL(_dgProduto.Rows(x).Cells("SEQ").Value, 3, "0"c))
                                .AddWithValue("@IDEPEDIDO", drPedido("IDE_PEDIDO"))
                                .AddWithValue("@QTAATENDIDA", 0)
                                .AddWithValue("@QTAEMBALAGEM", _dgProduto.Rows(x).Cells("EMBALAGEM").Value)
                                .AddWithValue("@QTAPEDIDA", _dgProduto.Rows(x).Cells("COMPRA").Value)
                                .AddWithValue("@QTAPENDENTE", _dgProduto.Rows(x).Cells("COMPRA").Value)
                                .AddWithValue("@QTAPEND", _dgProduto.Rows(x).Cells("COMPRA").Value)
                                .AddWithValue("@STATUSPEDIDOPRODUTO", "G")
                                .AddWithValue("@VLRDESC1", 0)
                                .AddWithValue("@VLRDES2", 0)
                                .AddWithValue("@VLRDES3", 0)
                                .AddWithValue("@VLRVENDA", dValor)
                                .AddWithValue("@NROPEDIDO", drPedido("NRO_PEDIDO"))
                                .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                                .AddWithValue("@NROCFOP", "1102")
                            End With

                            ' Only the first _dgProduto row with a matching code is written. A
                            ' failed execution returns False at once, and Finally still closes the
                            ' popup.
                            If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                                Exit For
                            Else
                                Return False
                            End If
                        End If
                    Next
                End If
            Next

            bRet = True

        Catch ex As SqlClient.SqlException
            If ex.Number = 2627 Then
                MessageBox.Show(Me, "Número de Pedido já Existe !" & vbNewLine & _
                                    "Mensagem: " & ex.Message & vbNewLine & _
                                    "Código De Erro: " & ex.ErrorCode & vbNewLine & _
                                    "Linha: " & ex.LineNumber & vbNewLine & _
                                    "Status: " & ex.State & vbNewLine & _
                                    "Exceção: " & If(ex.InnerException Is Nothing, String.Empty, ex.InnerException.Message), _
                                    "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show(Me, "Mensagem: " & ex.Message & vbNewLine & _
                                    "Código De Erro: " & ex.ErrorCode & vbNewLine & _
                                    "Linha: " & ex.LineNumber & vbNewLine & _
                                    "Status: " & ex.State & vbNewLine & _
                                    "Exceção: " & If(ex.InnerException Is Nothing, String.Empty, ex.InnerException.Message), _
                                    "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            bRet = False

        Catch ex As Exception
            bRet = False
            MessageBox.Show(Me, ex.Message, "Erro InsertProdPed", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            Auxiliar.FechaShow(_oMsg)
        End Try

        Return bRet
    End Function


    ''' <summary>
    ''' Like InsertPedido, but for store sLoja. Quantity and value come from columns carrying the
    ''' store code, so store "02" reads COMPRA02 and TOTAL02. sLoja is passed ByRef and cleared when
    ''' the store had nothing to order, which tells InsertMultiloja to show no message.
    ''' </summary>
    Private Function InsertPedMult(ByRef drPedido As DataRow, ByRef sLoja As String, ByVal sCodFab As String) As Boolean
        Dim bRet As Boolean
        Dim sDataEmissao As String = String.Empty
        Dim dValorTotal As Decimal = Decimal.Zero
        Dim dQuantTotal As Decimal = Decimal.Zero
        Dim sNroPedido As New String("")
        Dim sCodCol As New String("")

        Dim dtPedido As New DataTable
        Dim iCol As Integer = -1

        Try

            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Gravando Pedido..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Show(Me)
            _oMsg.Refresh()
            bRet = True

            _oComando.CommandText = StringConexao.NextPed
            _oComando.Parameters.Clear()
            _oComando.Parameters.AddWithValue("@CODLOJA", sLoja)
            _oComando.Parameters.AddWithValue("@CODRELACIONA", sCodFab)

            If _oAdo.GenericReadSql(dtPedido, _oComando, "Pedido", Nothing, False) Then
                If sNroPedido = String.Empty Then
                    If dtPedido.Rows.Count > 0 Then
                        sNroPedido = dtPedido.Rows(0).Item("NRO_PEDIDO")
                    Else
                        sNroPedido = 1
                    End If
                End If
            End If

            _oComando.CommandText = StringConexao.InsertPedido
            sDataEmissao = _oData.DToST(CDate(Publicas.drEmpresa("DTA_FATURAMENTO")), False)
            dQuantTotal = Decimal.Zero

            sCodCol = sCodFab & "FORNECEDOR"

            iCol = ProdutoDataGridView.Columns.Item(sCodCol).Index

            For i As Integer = 0 To ProdutoDataGridView.Rows.Count - 1

                If ProdutoDataGridView.Rows(i).Cells(iCol).Style.ForeColor = Color.Red Then

                    For x As Integer = 0 To _dgProduto.Rows.Count - 1
                        If _dgProduto.Rows(x).Cells("CODIGO").Value = ProdutoDataGridView.Rows(i).Cells("CODIGO").Value Then
                            dValorTotal += _dgProduto.Rows(x).Cells("TOTAL" & sLoja).Value
                            dQuantTotal += _dgProduto.Rows(x).Cells("COMPRA" & sLoja).Value
                        End If
                    Next

                End If

            Next

            ' A store with no positive quantity or value for this supplier's red products gets no
            ' order.
            If dValorTotal > 0 AndAlso dQuantTotal > 0 Then
                With _oComando.Parameters
                    .Clear()
                    .AddWithValue("@NROPEDIDO", sNroPedido)
                    .AddWithValue("@CODRELACIONA", sCodFab)
                    .AddWithValue("@CODUSER", ProPublicas.sUser)
                    .AddWithValue("@DTAEMISSAO", sDataEmissao)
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
                    .AddWithValue("@VLRBRUTO", dValorTotal)
                    .AddWithValue("@VLRLIQUIDO", dValorTotal)
                    .AddWithValue("@VLRIPI", 0)
                    .AddWithValue("@VLRREPASSE", 0)
                    .AddWithValue("@VLRDESF", 0)
                    .AddWithValue("@VLRDES1", 0)
                    .AddWithValue("@VLRDES2", 0)
                    .AddWithValue("@VLRDES3", 0)
                    .AddWithValue("@FLAGPEDIDO", "G")
                    .AddWithValue("@CODLOJA", sLoja)
                    .AddWithValue("@FLAGRELACIONA", "F")
                End With

                If _oAdo.GenericExecSqlNonQuery(_oComando, False, False, False, True) Then
                    ' As in InsertPedido, the read-back filter uses the @NROPEDIDO parameter left
                    ' from the insert.
                    _oComando.CommandText = StringConexao.Pedido(sCodFab, "F", sLoja, String.Empty, False)
                    _oComando.CommandText &= " AND NRO_PEDIDO = @NROPEDIDO "
                    dtPedido = New DataTable

                    If _oAdo.GenericReadSql(dtPedido, _oComando, "Pedido", Nothing, False) Then
                        If dtPedido.Rows.Count > 0 Then
                            drPedido = dtPedido.Rows(0)
                            Auxiliar.FechaShow(_oMsg)
                            ' The header's result is replaced by the result of writing its lines.
                            bRet = InsertProdMult(drPedido, sLoja, sCodFab)
                        End If
                    End If

                Else
                    bRet = False
                End If
            Else
                bRet = True
                ' Signals to the caller that this store produced no order.
                sLoja = String.Empty
            End If

        Catch ex As SqlClient.SqlException
            ' A SqlException other than 2627 shows no message here and only returns False.
            If ex.Number = 2627 Then
                MessageBox.Show(Me, "Numero de Pedido já Existe !", _
                                "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            bRet = False

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro InsertPedMult", MessageBoxButtons.OK, MessageBoxIcon.Error)
            bRet = False

        Finally
            Auxiliar.FechaShow(_oMsg)
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Writes order lines for one store. A product is written only when its cell in this supplier's
    ''' column is red and its quantity for this store is above zero.
    ''' </summary>
    Private Function InsertProdMult(ByVal drPedido As DataRow, ByVal sLoja As String, ByVal sCodFab As String) As Boolean
        Dim bRet As Boolean
        Dim sCodCol As String = String.Empty
        Dim iColFor As Integer = -1
        Dim dValor As Decimal

        Try
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Gravando Produtos no Pedido..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Show(Me)
            _oMsg.Refresh()
            _oComando.CommandText = StringConexao.InsertPedidoProduto & StringConexao.AtuPend(True)

            sCodCol = sCodFab & "FORNECEDOR"
            iColFor = ProdutoDataGridView.Columns.Item(sCodCol).Index

            For i As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                If ProdutoDataGridView.Rows(i).Cells(iColFor).Style.ForeColor = Color.Red Then

                    For x As Integer = 0 To _dgProduto.RowCount - 1
                        If _dgProduto.Rows(x).Cells("CODIGO").Value = ProdutoDataGridView.Rows(i).Cells("CODIGO").Value AndAlso Convert.ToDecimal(_dgProduto.Rows(x).Cells("COMPRA" & sLoja).Value) > 0 Then
                            ' The progress counter is the row's position in _dgProduto, not a
                            ' count of the lines written.
                            _oMsg.lblMSG.Text = "Produto " & x + 1 & " de " & _dgProduto.Rows.Count
                            _oMsg.lblMSG.Refresh()
                            _oMsg.Refresh()

                            dValor = ProdutoDataGridView.Rows(i).Cells(sCodFab & "FORNECEDOR").Value
                            ' The grid value covers all stores together, so it is divided by the combined quantity.
                            dValor = dValor / Convert.ToDecimal(ProdutoDataGridView.Rows(i).Cells("QUANTIDADE").Value)
                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODPRODUTO", Trim(_dgProduto.Rows(x).Cells("CODIGO").Value))
                                .AddWithValue("@DSCPRODUTO", Trim(_dgProduto.Rows(x).Cells("DESCRICAO").Value))
                                .AddWithValue("@NROLINDT", Publicas.objSTR.PadL(_dgProduto.Rows(x).Cells("SEQ").Value, 3, "0"c))
                                .AddWithValue("@IDEPEDIDO", drPedido("IDE_PEDIDO"))
                                .AddWithValue("@QTAATENDIDA", 0)
                                .AddWithValue("@QTAEMBALAGEM", Convert.ToDecimal(_dgProduto.Rows(x).Cells("EMBALAGEM" & sLoja).Value))
                                .AddWithValue("@QTAPEDIDA", Convert.ToDecimal(_dgProduto.Rows(x).Cells("COMPRA" & sLoja).Value))
                                .AddWithValue("@QTAPENDENTE", Convert.ToDecimal(_dgProduto.Rows(x).Cells("COMPRA" & sLoja).Value))
                                .AddWithValue("@QTAPEND", Convert.ToDecimal(_dgProduto.Rows(x).Cells("COMPRA" & sLoja).Value))
                                .AddWithValue("@STATUSPEDIDOPRODUTO", "G")
                                .AddWithValue("@VLRDESC1", 0)
                                .AddWithValue("@VLRDES2", 0)
                                .AddWithValue("@VLRDES3", 0)
                                .AddWithValue("@VLRVENDA", dValor)
                                .AddWithValue("@NROPEDIDO", drPedido("NRO_PEDIDO"))
                                .AddWithValue("@CODLOJA", sLoja)
                                .AddWithValue("@NROCFOP", "1102")
                            End With

                            ' Unlike InsertProdPed there is no Exit For, so every _dgProduto row
                            ' that matches the code and has a positive store quantity becomes a
                            ' line.
                            If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, False, True) = False Then
                                Return False
                            End If
                        End If
                    Next

                End If

            Next

            Auxiliar.FechaShow(_oMsg)

            bRet = True

        Catch ex As SqlClient.SqlException
            If ex.Number = 2627 Then
                MessageBox.Show(Me, "Numero de Produto já Existe !", _
                                "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show(Me, ex.Message, _
                                "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            bRet = False

        Catch ex As Exception
            bRet = False
            MessageBox.Show(Me, ex.Message, "Erro InsertProdMult", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            Auxiliar.FechaShow(_oMsg)
        End Try

        Return bRet
    End Function


    ''' <summary>
    ''' Adds one grid row per _dgProduto product with a positive quantity. For each selected
    ''' supplier it stores the value after that supplier's discount, rounded to
    ''' ProPublicas.iCasasVlr places, and marks the cheapest cell red as the default choice. The
    ''' first pass of Enter, F12 and the totals all depend on that red mark.
    ''' </summary>
    Private Sub Preenche()
        Dim dValor, dMenor As Decimal
        Dim iRow, iCol As Integer
        Dim sCodCol As String = New String("")
        Dim sCodCampo As String = New String("")
        Dim sCodColValor As String = New String("")

        Try
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Verificando Condições Comerciais"
            _oMsg.Show(Me)
            _oMsg.Refresh()
            For i As Integer = 0 To _dgProduto.Rows.Count - 1
                _oMsg.Refresh()
                _oMsg.lblMSG.Refresh()
                With _dgProduto.Rows(i)

                    ' Multi-store mode compares the totals for all stores together, and
                    ' single-store mode compares the purchase quantity and value.
                    If ProPublicas.bMultiloja = True Then
                        sCodCampo = "QTDTOTAL"
                        sCodColValor = "VALORTOTAL"
                    Else
                        sCodCampo = "COMPRA"
                        sCodColValor = "TOTAL"
                    End If

                    ' Products with zero or negative quantity get no row, and therefore never
                    ' reach an order.
                    If .Cells(sCodCampo).Value > 0 Then
                        ProdutoDataGridView.Rows.Add(.Cells("CODIGO").Value, .Cells("DESCRICAO").Value, .Cells(sCodCampo).Value)
                        iRow = ProdutoDataGridView.Rows.Count - 1
                        For x As Integer = 0 To _drFab.Length - 1
                            sCodCol = _drFab(x).Item("COD_FORNECEDOR") & "FORNECEDOR"
                            dValor = VerificaFornecedor(.Cells("CODIGO").Value, _drFab(x).Item("COD_FORNECEDOR"), .Cells(sCodColValor).Value, .Cells("DESCRICAO").Value)

                            ProdutoDataGridView.Rows(iRow).Cells(sCodCol).Value = Convert.ToDecimal(Publicas.objAUX.FormatDec(dValor, ProPublicas.iCasasVlr, True))

                            ' Only a strictly lower value replaces the current minimum, so on a
                            ' tie the earlier supplier wins. Values 100, 95 and 95 mark the second
                            ' supplier.
                            If x = 0 Then
                                dMenor = dValor
                                iCol = ProdutoDataGridView.Columns.Item(sCodCol).Index
                            Else
                                If dMenor > dValor Then
                                    dMenor = dValor
                                    iCol = ProdutoDataGridView.Columns.Item(sCodCol).Index
                                End If
                            End If

                        Next

                        ' Exactly one supplier cell per row starts red.
                        ProdutoDataGridView.Rows(iRow).Cells(iCol).Style.ForeColor = Color.Red
                    End If

                End With
            Next

            Call verificaTotais()

            ProdutoDataGridView.Select()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Preenche", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShow(_oMsg)
        End Try

    End Sub

    ''' <summary>
    ''' The caller reads _bSair after the form closes, so it is set before Close is called.
    ''' </summary>
    Private Sub Sair(ByVal bExit As Boolean)
        Try
            _bSair = bExit
            Me.Close()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Returns dValor after the largest applicable discount for this product and supplier. Rules
    ''' are grouped by which of COD_FABRICANTE, COD_LINHA_PRODUTO and COD_ATRIBUTO_1 are filled. The
    ''' eight null patterns are tried in a fixed order, from all three filled to none, and the first
    ''' pattern that has rows is used.
    ''' </summary>
    Private Function VerificaFornecedor(ByVal sCodProd As String, ByVal sCodFab As String, ByVal dValor As String, ByVal sFab As String) As Decimal
        Dim dRet, dDesc As Decimal
        dDesc = Decimal.Zero

        Dim dtFornecedor As New DataTable
        Dim arrLinhas() As DataRow

        Try
            dRet = Decimal.Zero
            dtFornecedor = New DataTable

            ' Writes to the popup that Preenche opened, so _oMsg must already be shown.
            _oMsg.lblMSG.Text = String.Concat("Calculando Desconto Para o Forncedor ", sFab)
            _oComando.CommandText = CommandAutomatico.Fornecedor_Desconto(sCodProd, sCodFab)
            ' When the query fails or finds no rule, the value comes back without a discount.
            If _oAdo.GenericReadSql(dtFornecedor, _oComando, "Fornecedor", Nothing, True) AndAlso dtFornecedor.Rows.Count > 0 Then
                arrLinhas = dtFornecedor.Select("COD_FABRICANTE IS NOT NULL AND COD_LINHA_PRODUTO IS NOT NULL AND COD_ATRIBUTO_1 IS NOT NULL")
                If arrLinhas.Length = 0 Then
                    arrLinhas = dtFornecedor.Select("COD_FABRICANTE IS NOT NULL AND COD_LINHA_PRODUTO IS NOT NULL AND COD_ATRIBUTO_1 IS NULL")
                End If
                If arrLinhas.Length = 0 Then
                    arrLinhas = dtFornecedor.Select("COD_FABRICANTE IS NOT NULL AND COD_LINHA_PRODUTO IS NULL AND COD_ATRIBUTO_1 IS NOT NULL")
                End If
                If arrLinhas.Length = 0 Then
                    arrLinhas = dtFornecedor.Select("COD_FABRICANTE IS NULL AND COD_LINHA_PRODUTO IS NOT NULL AND COD_ATRIBUTO_1 IS NOT NULL")
                End If
                If arrLinhas.Length = 0 Then
                    arrLinhas = dtFornecedor.Select("COD_FABRICANTE IS NOT NULL AND COD_LINHA_PRODUTO IS NULL AND COD_ATRIBUTO_1 IS NULL")
                End If
                If arrLinhas.Length = 0 Then
                    arrLinhas = dtFornecedor.Select("COD_FABRICANTE IS NULL AND COD_LINHA_PRODUTO IS NOT NULL AND COD_ATRIBUTO_1 IS NULL")
                End If
                If arrLinhas.Length = 0 Then
                    arrLinhas = dtFornecedor.Select("COD_FABRICANTE IS NULL AND COD_LINHA_PRODUTO IS NULL AND COD_ATRIBUTO_1 IS NOT NULL")
                End If
                If arrLinhas.Length = 0 Then
                    arrLinhas = dtFornecedor.Select("COD_FABRICANTE IS NULL AND COD_LINHA_PRODUTO IS NULL AND COD_ATRIBUTO_1 IS NULL")
                End If
                ' Among the rows of the chosen pattern, the highest PER_DESCONTO is used.
                For i As Integer = 0 To arrLinhas.Length - 1
                    If i = 0 Then
                        dDesc = arrLinhas(i)("PER_DESCONTO")
                    Else
                        If dDesc < arrLinhas(i)("PER_DESCONTO") Then
                            dDesc = arrLinhas(i)("PER_DESCONTO")
                        End If
                    End If
                Next

                ' A value of 200 with a 5 percent discount gives 200 - 10 = 190.
                dRet = CDbl(dValor) - (CDbl(dValor) * dDesc / 100)

            Else
                dRet = dValor
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificaFornecedor", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' The rethrow after the message ends Preenche's loop through its own handler, so the
            ' remaining products are not filled.
            Throw
        Finally

        End Try

        Return dRet
    End Function

    ''' <summary>
    ''' For each supplier column, sums the red cells and writes the sum to row 0 of the total grid.
    ''' It must run after any change to the red marks, so it is called after filling, after Enter
    ''' and after the inserts.
    ''' </summary>
    Private Sub verificaTotais()
        Dim dValor As Decimal
        Dim sCodCol As String

        Try


            For i As Integer = 0 To _drFab.Length - 1
                dValor = Decimal.Zero
                sCodCol = _drFab(i).Item("COD_FORNECEDOR") & "FORNECEDOR"
                For j As Integer = 0 To ProdutoDataGridView.RowCount - 1
                    If ProdutoDataGridView.Rows(j).Cells(sCodCol).Style.ForeColor = Color.Red Then
                        dValor += ProdutoDataGridView.Rows(j).Cells(sCodCol).Value
                    End If
                Next
                TotalDataGridView.Rows(0).Cells(sCodCol).Value = Convert.ToDecimal(Publicas.objAUX.FormatDec(dValor, ProPublicas.iCasasVlr, True))
            Next

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro verificaTotais", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormPreco_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try

            ' The keys call the button handlers directly, so their Enabled guards apply here too.
            Select Case e.KeyData
                Case Keys.F9
                    F9Button_Click(sender, New System.EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New System.EventArgs)
            End Select


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPreco_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enter on a supplier cell makes it the row's only red cell, choosing that supplier for the
    ''' product. It then moves to the next supplier column, wrapping to column 3 after the last one.
    ''' Enter on the three fixed columns only recalculates the totals.
    ''' </summary>
    Private Sub ProdutoDataGridView_KeyDown(sender As Object, e As KeyEventArgs) Handles ProdutoDataGridView.KeyDown
        Try
            Dim iCurRow As Integer = -1
            Dim iCurCol As Integer = -1
            If e.KeyValue = Keys.Enter Then
                If ProdutoDataGridView.Rows.Count > 0 Then
                    iCurRow = ProdutoDataGridView.CurrentRow.Index
                    iCurCol = ProdutoDataGridView.CurrentCell.ColumnIndex
                    If iCurCol > 2 Then

                        If ProdutoDataGridView.Columns.Item(iCurCol).Name.IndexOf("FORNECEDOR") >= 0 Then
                            ProdutoDataGridView.Rows.Item(iCurRow).Cells(iCurCol).Style.ForeColor = Color.Red
                        End If

                        ' With n suppliers the grid has n + 3 columns, so i runs from 0 to n - 1
                        ' and covers indices 3 to n + 2. For example, 2 suppliers cover columns 3
                        ' and 4.
                        For i As Integer = 0 To ProdutoDataGridView.Columns.Count - 4
                            If (i + 3) <> iCurCol Then
                                ProdutoDataGridView.Rows.Item(iCurRow).Cells(i + 3).Style.ForeColor = Color.Black
                            End If
                        Next

                        If iCurCol = ProdutoDataGridView.Columns.Count - 1 Then
                            ProdutoDataGridView.CurrentCell = ProdutoDataGridView.Rows.Item(iCurRow).Cells(3)
                            ProdutoDataGridView.Rows.Item(iCurRow).Cells(3).Selected = True
                        Else
                            ProdutoDataGridView.CurrentCell = ProdutoDataGridView.Rows.Item(iCurRow).Cells(iCurCol + 1)
                            ProdutoDataGridView.Rows.Item(iCurRow).Cells(iCurCol + 1).Selected = True
                        End If
                        ProdutoDataGridView.Refresh()
                    End If
                    verificaTotais()
                    ' Marking the key handled stops the grid's default Enter move to the next row.
                    e.Handled = True
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPreco_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

        End Try
    End Sub

End Class
