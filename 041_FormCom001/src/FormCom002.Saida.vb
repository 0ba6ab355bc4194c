' Builds the text of an order file for one row of the orders grid, following a layout table whose
' rows each describe one output field. Produto loads the order's products with a parameterized
' query, checks the layout for the FTP file record and passes both tables to MontaSaida.
' MontaSaida first asks the user for supplier terms in a modal FormTabela. It then writes the
' header records, one line per product and the footer records, placing each value through Formata
' with that layout row's position, size, fill and alignment settings. Errors are shown in a
' message box, and MontaSaida returns an empty string when either table is empty or an exception
' occurs.
Imports Conexao.ADOSeven
Imports System.Text

Partial Public Class FormCom002
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the whole file text for the grid row iRow. Header ('C'), product ('P') and footer
    ''' ('R') layout rows are written in that order, and a CrLf separates the lines. The text is
    ''' built by appending to the function's own return variable.
    ''' </summary>
    Private Function MontaSaida(ByVal dtLayout As DataTable, ByVal dtProduto As DataTable, ByVal iRow As Integer) As String
        Dim sCampo As String = New String(CType(String.Empty, Char()))
        Dim sLinha As String = New String(CType(String.Empty, Char()))
        Dim sInfo As String = New String(CType(String.Empty, Char()))
        Dim strSaida As String = New String(CType(String.Empty, Char()))

        Try
            ' Starts the return value empty, so an empty product or layout table yields an empty
            ' string.
            MontaSaida = String.Empty
            ' One timestamp is taken here, so every date field in the header uses the same moment.
            _dtGeracao = Date.Now

            Dim drCabecalho() As DataRow
            Dim drProduto() As DataRow
            Dim drRodape() As DataRow
            Dim iValida As Integer
            Dim iRegistro As Integer
            Dim sbRetornoEAN As StringBuilder
            Dim decQtdProduto, decQtdPedido, decTotalPedido As Decimal

            ' These totals are filled while the product lines are written and are read only by the
            ' footer fields.
            decQtdPedido = 0
            decQtdProduto = 0
            decTotalPedido = 0
            ' Any FormTabela left from an earlier call is disposed, so each file gets a fresh
            ' dialog with fresh answers.
            If _frmTabela IsNot Nothing Then
                _frmTabela.Dispose()
            End If
            _frmTabela = New FormTabela()

            If dtProduto.Rows.Count > 0 AndAlso dtLayout.Rows.Count > 0 Then
                ' Counts output lines from 1. Every header record change, product line and footer
                ' record change adds one, and NÚMERO_DA_LINHA fields print the current count.
                iRegistro = 1

                ' -1 marks "no record started yet", so the first header record does not open with
                ' a CrLf.
                iValida = -1

                _frmTabela.sCodLoja = PedidosDataGridView.Rows(iRow).Cells("COD_LOJA").Value
                _frmTabela.sNroPedido = PedidosDataGridView.Rows(iRow).Cells("NRO_PEDIDO").Value()
                _frmTabela.sDtPedido = PedidosDataGridView.Rows(iRow).Cells("DTA_EMISSAO2").Value()

                ' The manufacturer code shown in the dialog comes from the CoteFacil row when one
                ' is set, otherwise from the manufacturer row.
                If _drCoteFacil IsNot Nothing Then
                    _frmTabela.sCodFab = _drCoteFacil("COD_FABRICANTE")
                Else
                    _frmTabela.sCodFab = _drFabricante("COD_FABRICANTE")
                End If

                _frmTabela.sTipo = "A"

                ' Blocks until the user closes the dialog. Its strInfo values are read by the
                ' header cases below, so this call must come before the header loop.
                _frmTabela.ShowDialog(Me)

                ' Each set is sorted by QTA_REGISTRO, so fields that share a record number end up
                ' on the same output line.
                drCabecalho = dtLayout.Select("FLAG_REGISTRO = 'C'", "QTA_REGISTRO")

                drProduto = dtLayout.Select("FLAG_REGISTRO = 'P'", "QTA_REGISTRO")

                drRodape = dtLayout.Select("FLAG_REGISTRO = 'R'", "QTA_REGISTRO")

                For iD As Integer = 0 To drCabecalho.Length - 1
                    If iValida <> drCabecalho(iD)("QTA_REGISTRO") Then
                        If iValida >= 0 Then
                            MontaSaida &= ControlChars.CrLf

                            iRegistro += 1
                        End If

                        iValida = CType(drCabecalho(iD)("QTA_REGISTRO"), Integer)
                    End If

                    sInfo = String.Empty

                    Select Case drCabecalho(iD)("IDE_CAMPO")
                        Case Cabecalho.CAMPO_FIXO
                            sInfo = drCabecalho(iD)("DSC_DESCRICAO")

                            If drCabecalho(iD)("FLG_ESPACO") = "S" Then
                                sInfo = sInfo.Trim()
                            End If
                        Case Cabecalho.NÚMERO_DA_LINHA
                            sInfo = iRegistro
                        Case Cabecalho.CNPJ_CLIENTE
                            ' In multi-store mode the CNPJ comes from the first product row, but
                            ' only when the product query returned an NRO_CNPJ column. Otherwise
                            ' it comes from the store row.
                            If Almevik.ProPublicas.bMultiloja AndAlso dtProduto.Rows.Count > 0 AndAlso dtProduto.Columns.IndexOf("NRO_CNPJ") >= 0 Then
                                sInfo = dtProduto.Rows(0)("NRO_CNPJ")
                            Else
                                sInfo = _drLoja("NRO_CNPJ")
                            End If
                            If drCabecalho(iD)("FLG_ESPACO") = "S" Then
                                sInfo = sInfo.Trim
                            End If
                        Case Cabecalho.DATA_DA_GERAÇÃO
                            sInfo = _oData.DToST(_dtGeracao, False)
                        Case Cabecalho.HORA_DO_PEDIDO
                            sInfo = _oData.DToST(_dtGeracao, False)
                        Case Cabecalho.NÚMERO_DO_PEDIDO
                            sInfo = PedidosDataGridView.Rows(iRow).Cells("NRO_PEDIDO").Value
                        Case Cabecalho.CÓDIGO_NO_FORNECEDOR
                            sInfo = _frmTabela.strInfo.sCodigo
                        Case Cabecalho.PROMOÇÃO_TABELA_CONDIÇÃO
                            sInfo = _frmTabela.strInfo.sTabela
                        Case Cabecalho.PAGAMENTO_FATURAMENTO
                            sInfo = _frmTabela.strInfo.sPagamento
                        Case Cabecalho.VENCIMENTO_PAGAMENTO
                            sInfo = _frmTabela.strInfo.sVencimento
                        Case Cabecalho.RETIRADA
                            sInfo = _frmTabela.strInfo.sRetirada
                        Case Cabecalho.ESTADUAL_INTERESTADUAL
                            sInfo = _frmTabela.strInfo.sEstadual
                        Case Cabecalho.IDENTIFICADOR
                            sInfo = drCabecalho(iD)("DSC_DESCRICAO")
                    End Select

                    ' Formata receives the layout row's start, end, size, fill, alignment, decimal
                    ' places, type and decimal flag together with the value, and its result is
                    ' appended to the current line.
                    MontaSaida &= Formata(CType(drCabecalho(iD)("NUM_INICIO"), Integer), CType(drCabecalho(iD)("NUM_FINAL"), Integer), CType(drCabecalho(iD)("NUM_TAMANHO"), Integer), CType(drCabecalho(iD)("FLAG_COMPLETAR"), String), CType(drCabecalho(iD)("FLAG_ALINHAR"), String), CType(drCabecalho(iD)("QTA_CASAS"), Integer), CType(drCabecalho(iD)("FLAG_TIPO"), String), CType(drCabecalho(iD)("FLAG_DECIMAL"), String), CType(drCabecalho(iD)("DSC_DESCRICAO"), String), sInfo, CType(drCabecalho(iD)("FLG_ESPACO"), String))
                Next

                ' Collects the products rejected for an invalid EAN so they can be listed after
                ' the file is built.
                sbRetornoEAN = New StringBuilder

                For iDP As Integer = 0 To dtProduto.Rows.Count - 1
                    ' The EAN check runs only for CoteFacil orders. A product that fails it gets
                    ' no line in the file and does not advance iRegistro.
                    If _drCoteFacil IsNot Nothing AndAlso Not Auxiliares.Auxiliar.ValidaEAN(dtProduto.Rows(iDP).Item("cod_produto").ToString()) Then
                        ' Code padded to 15, description to 50, and manufacturer padded to 30 then
                        ' cut to its first 20 characters. The Substring cannot fail, because the
                        ' padding guarantees at least 20 characters.
                        sbRetornoEAN.AppendLine(dtProduto.Rows(iDP).Item("cod_produto").ToString().Trim.PadRight(15) & " " & dtProduto.Rows(iDP).Item("dsc_produto").ToString().Trim.PadRight(50) & " " & dtProduto.Rows(iDP).Item("dsc_fabricante").ToString().Trim.PadRight(30).Substring(0, 20))
                    Else
                        ' Every product that is not rejected begins with a CrLf and takes the next
                        ' line number, even when it is the first line of the text.
                        MontaSaida &= ControlChars.CrLf

                        iRegistro += 1

                        ' Resets for each product, so its quantity and value are added to the
                        ' totals only once, even if the layout has several quantity fields.
                        Dim bContado As Boolean = False

                        With dtProduto.Rows(iDP)
                            For iD As Integer = 0 To drProduto.Length - 1
                                sInfo = String.Empty

                                Select Case drProduto(iD)("IDE_CAMPO")
                                    Case Corpo_Saida.CAMPO_FIXO
                                        sInfo = drProduto(iD)("DSC_DESCRICAO")

                                        If drProduto(iD)("FLG_ESPACO") = "S" Then
                                            sInfo = sInfo.Trim()
                                        End If
                                    Case Corpo_Saida.CÓDIGO_ALTERNATIVO
                                        sInfo = .Item("COD_ALTERNATIVO").ToString
                                        If drProduto(iD)("FLG_ESPACO") = "S" Then
                                            sInfo = sInfo.Trim()
                                        End If
                                    Case Corpo_Saida.CÓDIGO_DO_PRODUTO
                                        ' For CoteFacil orders a non-empty alternate CoteFacil
                                        ' code replaces the product code. An empty one falls back
                                        ' to COD_PRODUTO.
                                        If _drCoteFacil IsNot Nothing Then
                                            If .Item("COD_ALTERNATIVO_COTEFACIL").ToString() <> String.Empty Then
                                                sInfo = .Item("COD_ALTERNATIVO_COTEFACIL").ToString
                                            Else
                                                sInfo = .Item("COD_PRODUTO").ToString
                                            End If
                                        Else
                                            sInfo = .Item("COD_PRODUTO").ToString
                                        End If
                                        If drProduto(iD)("FLG_ESPACO") = "S" Then
                                            sInfo = sInfo.Trim()
                                        End If
                                    Case Corpo_Saida.Identificador
                                        sInfo = drProduto(iD)("DSC_DESCRICAO")

                                        If drProduto(iD)("FLG_ESPACO") = "S" Then
                                            sInfo = sInfo.Trim()
                                        End If
                                    Case Corpo_Saida.NÚMERO_DA_LINHA
                                        sInfo = iRegistro
                                    Case Corpo_Saida.QUANTIDADE_PEDIDA
                                        sInfo = .Item("QTA_PEDIDA")
                                        ' Totals advance only when the layout has a quantity
                                        ' field. For example, a product with QTA_PEDIDA 3 and
                                        ' VLR_VENDA 2.50 adds 1 to the product count, 3 to the
                                        ' quantity and 7.50 to the order value.
                                        If Not bContado Then
                                            decQtdProduto += 1
                                            decQtdPedido += .Item("QTA_PEDIDA")
                                            decTotalPedido += .Item("QTA_PEDIDA") * .Item("VLR_VENDA")
                                            bContado = True
                                        End If
                                    Case Corpo_Saida.DESCRICAO_PRODUTO
                                        sInfo = .Item("DSC_PRODUTO").ToString
                                        If drProduto(iD)("FLG_ESPACO") = "S" Then
                                            sInfo = sInfo.Trim()
                                        End If
                                    Case Corpo_Saida.FABRICANTE
                                        sInfo = .Item("DSC_FABRICANTE").ToString
                                        If drProduto(iD)("FLG_ESPACO") = "S" Then
                                            sInfo = sInfo.Trim()
                                        End If
                                End Select

                                MontaSaida &= Formata(CType(drProduto(iD)("NUM_INICIO"), Integer), CType(drProduto(iD)("NUM_FINAL"), Integer), CType(drProduto(iD)("NUM_TAMANHO"), Integer), CType(drProduto(iD)("FLAG_COMPLETAR"), String), CType(drProduto(iD)("FLAG_ALINHAR"), String), CType(drProduto(iD)("QTA_CASAS"), Integer), CType(drProduto(iD)("FLAG_TIPO"), String), CType(drProduto(iD)("FLAG_DECIMAL"), String), CType(drProduto(iD)("DSC_DESCRICAO"), String), sInfo, CType(drProduto(iD)("FLG_ESPACO"), String))
                            Next
                        End With
                    End If
                Next

                ' The footer reads iValida as the header loop left it, so a footer record number
                ' equal to the last header's only stays on one line past its first field.
                For iD As Integer = 0 To drRodape.Length - 1
                    ' The first footer field always opens a new line when text was already built,
                    ' since the last product or header line ends there.
                    If iD = 0 OrElse iValida <> drRodape(iD)("QTA_REGISTRO") Then
                        ' When the text is empty and no header record was written, the footer's
                        ' first line gets no leading CrLf and keeps the current line number.
                        If iValida >= 0 OrElse MontaSaida <> String.Empty Then
                            MontaSaida &= ControlChars.CrLf

                            iRegistro += 1
                        End If

                        iValida = CType(drRodape(iD)("QTA_REGISTRO"), Integer)
                    End If

                    sInfo = String.Empty

                    Select Case drRodape(iD)("IDE_CAMPO")
                        Case Rodape_Saida.CAMPO_FIXO
                            sInfo = drRodape(iD)("DSC_DESCRICAO")

                            If drRodape(iD)("FLG_ESPACO") = "S" Then
                                sInfo = sInfo.Trim()
                            End If
                        Case Rodape_Saida.NÚMERO_DA_LINHA
                            sInfo = iRegistro
                        Case Rodape_Saida.QUANTIDADE_DE_PRODUTO
                            ' The counts and value accumulated in the product loop are written
                            ' here, as formatted by Formata.
                            sInfo = decQtdProduto
                        Case Rodape_Saida.QUANTIDADE_ITENS_PEDIDO
                            sInfo = decQtdPedido
                        Case Rodape_Saida.VALOR_DO_PEDIDO
                            sInfo = decTotalPedido
                        Case Rodape_Saida.NÚMERO_DO_PEDIDO
                            sInfo = PedidosDataGridView.Rows(iRow).Cells("NRO_PEDIDO").Value
                            If drRodape(iD)("FLG_ESPACO") = "S" Then
                                sInfo = sInfo.Trim()
                            End If
                        Case Cabecalho.IDENTIFICADOR
                            sInfo = drRodape(iD)("DSC_DESCRICAO")
                            If drRodape(iD)("FLG_ESPACO") = "S" Then
                                sInfo = sInfo.Trim()
                            End If
                    End Select

                    MontaSaida &= Formata(CType(drRodape(iD)("NUM_INICIO"), Integer), CType(drRodape(iD)("NUM_FINAL"), Integer), CType(drRodape(iD)("NUM_TAMANHO"), Integer), CType(drRodape(iD)("FLAG_COMPLETAR"), String), CType(drRodape(iD)("FLAG_ALINHAR"), String), CType(drRodape(iD)("QTA_CASAS"), Integer), CType(drRodape(iD)("FLAG_TIPO"), String), CType(drRodape(iD)("FLAG_DECIMAL"), String), CType(drRodape(iD)("DSC_DESCRICAO"), String), sInfo, CType(drRodape(iD)("FLG_ESPACO"), String))
                Next

                ' The rejected products are shown only after the file text is complete. The text
                ' is still returned even when some products were left out.
                If sbRetornoEAN IsNot Nothing AndAlso sbRetornoEAN.ToString.Trim() <> String.Empty Then
                    Dim frmMsg As New FormMsg
                    ' The ruler is 87 characters wide, matching a listing row: 15 for the code, 1
                    ' space, 50 for the description, 1 space and 20 for the manufacturer.
                    Dim sTexto As String = String.Empty.PadLeft(87, "="c)

                    sTexto &= ControlChars.CrLf
                    sTexto &= "EAN INVÁLIDOS"
                    sTexto &= ControlChars.CrLf
                    sTexto &= String.Empty.PadLeft(87, "="c)
                    sTexto &= ControlChars.CrLf
                    sTexto &= "Código".PadRight(15) & " "
                    sTexto &= "Descrição".PadRight(50) & " "
                    sTexto &= "Fabricante".PadRight(20)
                    sTexto &= ControlChars.CrLf
                    sTexto &= String.Empty.PadLeft(87, "="c)
                    sTexto &= ControlChars.CrLf
                    sTexto &= sbRetornoEAN.ToString()

                    frmMsg.rtMensagem.Text = sTexto
                    frmMsg.ShowDialog(Me)
                    frmMsg.Dispose()
                End If

            End If
        Catch ex As Exception
            ' Any failure discards the partial text, so the caller gets an empty string rather
            ' than an incomplete file.
            MontaSaida = String.Empty
            MessageBox.Show(ex.Message, "Erro MontaSaida", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Returns the file text for the order in grid row iRow, using the layout selected by drFtp's
    ''' IDE_ARQUIVO_FTP. It returns an empty string when no products are found or when the layout
    ''' check does not pass.
    ''' </summary>
    Private Function Produto(ByVal iRow As Integer, ByVal drFtp As DataRow) As String
        Dim dtProduto As New DataTable
        Dim dtLayout As New DataTable

        Try
            Produto = String.Empty
            With _oComando
                .CommandText = CommandComunicacao.Produtos()
                Dim oSqlParams As Conexao.GenericParameter = .Parameters
                With oSqlParams
                    .Clear()
                    ' Every filter value comes from the selected grid row, except the manufacturer
                    ' code, which comes from the current manufacturer row.
                    .AddWithValue("@FLAGRELACIONA", PedidosDataGridView.Rows(iRow).Cells("FLAG_RELACIONA").Value)
                    .AddWithValue("@STATUSPEDIDO", PedidosDataGridView.Rows(iRow).Cells("STATUS_PEDIDO").Value)
                    .AddWithValue("@NROPEDIDO", PedidosDataGridView.Rows(iRow).Cells("NRO_PEDIDO").Value)
                    .AddWithValue("@IDEPEDIDO", PedidosDataGridView.Rows(iRow).Cells("IDE_PEDIDO").Value)
                    .AddWithValue("@CODLOJA", PedidosDataGridView.Rows(iRow).Cells("COD_LOJA").Value)
                    .AddWithValue("@CODRELACIONA", _drFabricante("COD_FABRICANTE"))
                    ' Without a CoteFacil row, the CoteFacil parameter is sent as a database null
                    ' instead of a code.
                    If _drCoteFacil IsNot Nothing Then
                        .AddWithValue("@CODCOTEFACIL", _drCoteFacil("COD_FABRICANTE"))
                    Else
                        .AddWithValue("@CODCOTEFACIL", DBNull.Value)
                    End If
                End With
            End With

            ' Reaching the layout check requires both a successful read and at least one product
            ' row. Otherwise the user is told the order's products were not found.
            If _oAdo.GenericReadSql(dtProduto, _oComando, "Produto") AndAlso dtProduto.Rows.Count > 0 Then

                ' VerificaLayout fills dtLayout. The text is built only when it returns True, and
                ' a False result leaves the return value empty with no message from this function.
                If VerificaLayout(iRow, dtLayout, True, drFtp("IDE_ARQUIVO_FTP")) Then
                    Produto = MontaSaida(dtLayout, dtProduto, iRow)
                End If
            Else
                MessageBox.Show("Produto do Pedido " & PedidosDataGridView.Rows(iRow).Cells("NRO_PEDIDO").Value & " Não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            Produto = CType(False, String)
            ' The exception's message is shown under the "Erro Produto" title, so the user can
            ' tell this failure from one raised inside MontaSaida.
            MessageBox.Show(ex.Message, "Erro Produto", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

End Class
