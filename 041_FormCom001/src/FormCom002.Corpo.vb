' Reads fixed-layout body lines into product records, fills the orders grid from a database query,
' and builds that grid's columns. CorpoEntrada appends one DadosProduto to the caller's array on
' each call. It fills that record by routing each layout row, by its IDE_CAMPO, through Formata
' together with the raw line. CarregaPedido adds one grid row per order it finds, passing values
' by position, so the columns created by Desenhar must already exist, in the same order. Each of
' the three methods catches its own exceptions and shows them in a message box.
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares.Publicas
Imports Almevik.ProPublicas

Partial Public Class FormCom002
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when the line was processed, including when drCorpo is Nothing. Returns False
    ''' after showing the error. Repeated calls with the same ByRef array build up one product per
    ''' input line.
    ''' </summary>
    Private Function CorpoEntrada(ByVal slinha As String, ByVal drCorpo As DataRow(), ByRef strProduto As DadosProduto()) As Boolean

        ' cont is declared outside the loop so the Catch block can still read the index of the
        ' layout row being processed.
        Dim cont = 0
        Dim bRetorno As Boolean
        Try

            ' When there is no layout, no element is appended and the result is still True.
            If drCorpo IsNot Nothing Then

                If strProduto Is Nothing Then
                    ReDim strProduto(0)
                Else
                    ' ReDim Preserve to the current Length grows the array by exactly one and
                    ' keeps existing entries. For example, with 3 products, strProduto(3) yields
                    ' indices 0 to 3, and index 3 is the new, empty one.
                    ReDim Preserve strProduto(strProduto.Length())
                End If

                ' Every assignment in the loop goes to the element just appended, never to earlier
                ' products.
                With strProduto(strProduto.Length() - 1)

                    For cont = 0 To drCorpo.Length - 1
                        ' Each layout row describes one field. IDE_CAMPO values that match no Case
                        ' are skipped. If two rows share an IDE_CAMPO, the later row overwrites
                        ' the earlier value.
                        Select Case drCorpo(cont).Item("IDE_CAMPO")
                            Case Corpo_Entrada.CAMPO_FIXO
                                ' Every Case passes Formata the same row settings (start, end,
                                ' size, fill, alignment, decimal places, type and decimal flags,
                                ' description), the whole line and "N". Only the target field and
                                ' the post-processing differ. The codes and the motive are
                                ' trimmed, while the fixed part, identifier, line number and
                                ' status are kept as Formata returns them.
                                .sFixo = Formata(drCorpo(cont).Item("NUM_INICIO"), drCorpo(cont).Item("NUM_FINAL"), drCorpo(cont).Item("NUM_TAMANHO"), drCorpo(cont).Item("FLAG_COMPLETAR"), drCorpo(cont).Item("FLAG_ALINHAR"), drCorpo(cont).Item("QTA_CASAS"), drCorpo(cont).Item("FLAG_TIPO"), drCorpo(cont).Item("FLAG_DECIMAL"), drCorpo(cont).Item("DSC_DESCRICAO"), slinha, "N")
                            Case Corpo_Entrada.CÓDIGO_ALTERNATIVO
                                .sCodAlternativo = Formata(drCorpo(cont).Item("NUM_INICIO"), drCorpo(cont).Item("NUM_FINAL"), drCorpo(cont).Item("NUM_TAMANHO"), drCorpo(cont).Item("FLAG_COMPLETAR"), drCorpo(cont).Item("FLAG_ALINHAR"), drCorpo(cont).Item("QTA_CASAS"), drCorpo(cont).Item("FLAG_TIPO"), drCorpo(cont).Item("FLAG_DECIMAL"), drCorpo(cont).Item("DSC_DESCRICAO"), slinha, "N").Trim
                            Case Corpo_Entrada.CÓDIGO_DO_PRODUTO
                                .sCodProduto = Formata(drCorpo(cont).Item("NUM_INICIO"), drCorpo(cont).Item("NUM_FINAL"), drCorpo(cont).Item("NUM_TAMANHO"), drCorpo(cont).Item("FLAG_COMPLETAR"), drCorpo(cont).Item("FLAG_ALINHAR"), drCorpo(cont).Item("QTA_CASAS"), drCorpo(cont).Item("FLAG_TIPO"), drCorpo(cont).Item("FLAG_DECIMAL"), drCorpo(cont).Item("DSC_DESCRICAO"), slinha, "N").Trim
                            Case Corpo_Entrada.IDENTIFICADOR
                                .sIdentificador = Formata(drCorpo(cont).Item("NUM_INICIO"), drCorpo(cont).Item("NUM_FINAL"), drCorpo(cont).Item("NUM_TAMANHO"), drCorpo(cont).Item("FLAG_COMPLETAR"), drCorpo(cont).Item("FLAG_ALINHAR"), drCorpo(cont).Item("QTA_CASAS"), drCorpo(cont).Item("FLAG_TIPO"), drCorpo(cont).Item("FLAG_DECIMAL"), drCorpo(cont).Item("DSC_DESCRICAO"), slinha, "N")
                            Case Corpo_Entrada.MOTIVO
                                .sMotivo = Formata(drCorpo(cont).Item("NUM_INICIO"), drCorpo(cont).Item("NUM_FINAL"), drCorpo(cont).Item("NUM_TAMANHO"), drCorpo(cont).Item("FLAG_COMPLETAR"), drCorpo(cont).Item("FLAG_ALINHAR"), drCorpo(cont).Item("QTA_CASAS"), drCorpo(cont).Item("FLAG_TIPO"), drCorpo(cont).Item("FLAG_DECIMAL"), drCorpo(cont).Item("DSC_DESCRICAO"), slinha, "N").Trim
                            Case Corpo_Entrada.NÚMERO_DA_LINHA
                                .sNroLinha = Formata(drCorpo(cont).Item("NUM_INICIO"), drCorpo(cont).Item("NUM_FINAL"), drCorpo(cont).Item("NUM_TAMANHO"), drCorpo(cont).Item("FLAG_COMPLETAR"), drCorpo(cont).Item("FLAG_ALINHAR"), drCorpo(cont).Item("QTA_CASAS"), drCorpo(cont).Item("FLAG_TIPO"), drCorpo(cont).Item("FLAG_DECIMAL"), drCorpo(cont).Item("DSC_DESCRICAO"), slinha, "N")
                            Case Corpo_Entrada.PERCENTUAL_DESCONTO
                                ' Numeric fields swap "." for "," before Convert.ToDecimal, which
                                ' parses with the current culture. "12.50" becomes "12,50", which
                                ' gives 12.5 where the comma is the decimal separator. Text that
                                ' cannot be parsed throws and ends in the Catch with False.
                                .dPerDesconto = Convert.ToDecimal(Formata(drCorpo(cont).Item("NUM_INICIO"), drCorpo(cont).Item("NUM_FINAL"), drCorpo(cont).Item("NUM_TAMANHO"), drCorpo(cont).Item("FLAG_COMPLETAR"), drCorpo(cont).Item("FLAG_ALINHAR"), drCorpo(cont).Item("QTA_CASAS"), drCorpo(cont).Item("FLAG_TIPO"), drCorpo(cont).Item("FLAG_DECIMAL"), drCorpo(cont).Item("DSC_DESCRICAO"), slinha, "N").Replace(".", ","))
                            Case Corpo_Entrada.QUANTIDADE_ATENDIDA
                                .dQtdAtendido = Convert.ToDecimal(Formata(drCorpo(cont).Item("NUM_INICIO"), drCorpo(cont).Item("NUM_FINAL"), drCorpo(cont).Item("NUM_TAMANHO"), drCorpo(cont).Item("FLAG_COMPLETAR"), drCorpo(cont).Item("FLAG_ALINHAR"), drCorpo(cont).Item("QTA_CASAS"), drCorpo(cont).Item("FLAG_TIPO"), drCorpo(cont).Item("FLAG_DECIMAL"), drCorpo(cont).Item("DSC_DESCRICAO"), slinha, "N").Replace(".", ","))
                            Case Corpo_Entrada.QUANTIDADE_PEDIDA
                                .dQtdPedido = Convert.ToDecimal(Formata(drCorpo(cont).Item("NUM_INICIO"), drCorpo(cont).Item("NUM_FINAL"), drCorpo(cont).Item("NUM_TAMANHO"), drCorpo(cont).Item("FLAG_COMPLETAR"), drCorpo(cont).Item("FLAG_ALINHAR"), drCorpo(cont).Item("QTA_CASAS"), drCorpo(cont).Item("FLAG_TIPO"), drCorpo(cont).Item("FLAG_DECIMAL"), drCorpo(cont).Item("DSC_DESCRICAO"), slinha, "N").Replace(".", ","))
                            Case Corpo_Entrada.STATUS_PRODUTO
                                .sStatus = Formata(drCorpo(cont).Item("NUM_INICIO"), drCorpo(cont).Item("NUM_FINAL"), drCorpo(cont).Item("NUM_TAMANHO"), drCorpo(cont).Item("FLAG_COMPLETAR"), drCorpo(cont).Item("FLAG_ALINHAR"), drCorpo(cont).Item("QTA_CASAS"), drCorpo(cont).Item("FLAG_TIPO"), drCorpo(cont).Item("FLAG_DECIMAL"), drCorpo(cont).Item("DSC_DESCRICAO"), slinha, "N")
                            Case Corpo_Entrada.VALOR_UNITARIO
                                .dVlrUnitario = Convert.ToDecimal(Formata(drCorpo(cont).Item("NUM_INICIO"), drCorpo(cont).Item("NUM_FINAL"), drCorpo(cont).Item("NUM_TAMANHO"), drCorpo(cont).Item("FLAG_COMPLETAR"), drCorpo(cont).Item("FLAG_ALINHAR"), drCorpo(cont).Item("QTA_CASAS"), drCorpo(cont).Item("FLAG_TIPO"), drCorpo(cont).Item("FLAG_DECIMAL"), drCorpo(cont).Item("DSC_DESCRICAO"), slinha, "N").Replace(".", ","))
                            Case Corpo_Entrada.QUANTIDADE_NÃO_ATENDIDA
                                .dQtdNaoAtendida = Convert.ToDecimal(Formata(drCorpo(cont).Item("NUM_INICIO"), drCorpo(cont).Item("NUM_FINAL"), drCorpo(cont).Item("NUM_TAMANHO"), drCorpo(cont).Item("FLAG_COMPLETAR"), drCorpo(cont).Item("FLAG_ALINHAR"), drCorpo(cont).Item("QTA_CASAS"), drCorpo(cont).Item("FLAG_TIPO"), drCorpo(cont).Item("FLAG_DECIMAL"), drCorpo(cont).Item("DSC_DESCRICAO"), slinha, "N").Replace(".", ","))
                        End Select
                    Next
                End With

            End If

            ' Reached only when the whole loop finished without an exception.
            bRetorno = True


        Catch ex As Exception
            bRetorno = False
            Dim Erro As String = ex.Message

            If drCorpo IsNot Nothing Then
                ' For an error raised inside the loop, cont still points at the failing layout
                ' row, so the message names the field that broke.
                Erro &= vbNewLine & "Campo = " & drCorpo(cont).Item("IDE_CAMPO")
            End If

            MessageBox.Show(Erro, "Erro CorpoEntrada", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return bRetorno
    End Function

    ''' <summary>
    ''' Queries orders for the current manufacturer and store or stores, and appends one grid row
    ''' per result. Rows are appended to whatever the grid already holds. When nothing is found, it
    ''' shows a notice and calls sair.
    ''' </summary>
    Private Sub CarregaPedido()
        Dim dtResult As New Data.DataTable
        Dim sCodLojas As String = String.Empty
        Dim bSearch As Boolean

        Try

            ' bSearch is True only when a specific order number was supplied. It is stored in each
            ' row's SEL check box, so those rows start selected.
            bSearch = (_sNroPedido <> String.Empty)

            _oComando.CommandText = CommandComunicacao.Pedido(_sNroPedido, "G")
            With _oComando.Parameters
                ' _oComando is a shared field reused across queries, so parameters left over from
                ' an earlier command are removed first.
                .Clear()
                .AddWithValue("@CODRELACIONA", _drFabricante.Item("COD_FABRICANTE"))

                ' In multi-store mode, each store code gets its own parameter, and the single
                ' @CODLOJA placeholder in the SQL is replaced by the list. With two codes the text
                ' becomes " @CODLOJA0 , @CODLOJA1 ". With an empty list, the placeholder becomes
                ' an empty string and no store parameter is added.
                If bMultiloja = True Then
                    For i As Integer = 0 To _arrCodLoja.Count - 1
                        sCodLojas &= (" @CODLOJA" & i & " ")
                        .AddWithValue("@CODLOJA" & i, _arrCodLoja.Item(i))
                        If i < _arrCodLoja.Count - 1 Then sCodLojas &= ","
                    Next

                    ' The replacement runs after the loop, once all the parameter names are known.
                    _oComando.CommandText = _oComando.CommandText.Replace("@CODLOJA", sCodLojas)
                Else
                    .AddWithValue("@CODLOJA", sCodLoja)
                End If
            End With

            ' Rows are added only when GenericReadSql reports success and returned at least one
            ' row. A failed read and an empty result both lead to the same notice.
            If _oAdo.GenericReadSql(dtResult, _oComando, "Pedido", Nothing, True) AndAlso dtResult.Rows.Count() > 0 Then

                For Each dr As DataRow In dtResult.Rows
                    ' Values follow Desenhar's column order. The eleventh value, bSearch, fills
                    ' SEL. The emission date appears twice: as DToC text in DATA and as DToST
                    ' output in the hidden DTA_EMISSAO2 column.
                    PedidosDataGridView.Rows.Add(dr("NRO_PEDIDO"), _oData.DToC(dr("DTA_EMISSAO")), objAUX.FormatDec(dr("VLR_BRUTO"), iCasasVlr, True), objAUX.FormatDec(dr("VLR_LIQUIDO"), iCasasVlr, True), dr("FLAG_PEDIDO"), dr("IDE_PEDIDO"), dr("COD_LOJA"), dr("FLAG_RELACIONA"), dr("COD_RELACIONA"), dr("STATUS_PEDIDO"), bSearch, _oData.DToST(dr("DTA_EMISSAO"), False))
                Next
            Else
                MessageBox.Show("Não  Existe Pedido Para Transmissão !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                sair()
            End If

        Catch ex As SqlClient.SqlException
            ' SQL errors get their own caption, so they can be told apart from other failures.
            MessageBox.Show(ex.Message, "Erro CarregaPedido Sql", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CarregaPedido", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the orders grid's columns from scratch. CarregaPedido depends on their order: ten
    ''' data columns, then SEL, then DTA_EMISSAO2.
    ''' </summary>
    Private Sub Desenhar()
        Dim chkSel As New DataGridViewCheckBoxColumn

        Try

            With PedidosDataGridView
                .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

                ' Clearing first lets the method run again without duplicating columns.
                .Columns.Clear()

                .Columns.Add("NRO_PEDIDO", "PEDIDO")
                .Columns.Item("NRO_PEDIDO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

                .Columns.Add("DTA_EMISSAO", "DATA")
                .Columns.Item("DTA_EMISSAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns.Item("DTA_EMISSAO").ValueType = GetType(Date)

                .Columns.Add("VLR_BRUTO", "BRUTO")
                .Columns.Item("VLR_BRUTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("VLR_BRUTO").ValueType = GetType(Decimal)

                .Columns.Add("VLR_LIQUIDO", "LÍQUIDO")
                .Columns.Item("VLR_LIQUIDO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("VLR_LIQUIDO").ValueType = GetType(Decimal)

                .Columns.Add("FLAG_PEDIDO", "S")
                .Columns.Item("FLAG_PEDIDO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

                ' The identifier, relation and status columns are hidden but still hold per-row
                ' data taken from the query.
                .Columns.Add("IDE_PEDIDO", "IDE_PEDIDO")
                .Columns.Item("IDE_PEDIDO").Visible = False

                .Columns.Add("COD_LOJA", "LOJA")
                .Columns.Item("COD_LOJA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                ' The store column is shown only in multi-store mode, matching the store filter
                ' used in CarregaPedido.
                .Columns.Item("COD_LOJA").Visible = bMultiloja

                .Columns.Add("FLAG_RELACIONA", "RELACIONADO")
                .Columns.Item("FLAG_RELACIONA").Visible = False

                .Columns.Add("COD_RELACIONA", "RELACIONADO")
                .Columns.Item("COD_RELACIONA").Visible = False

                .Columns.Add("STATUS_PEDIDO", "STATUS")
                .Columns.Item("STATUS_PEDIDO").Visible = False

                ' The check box column holds True or False, matching the Boolean bSearch placed in
                ' this position by CarregaPedido.
                chkSel.Name = "SEL"
                chkSel.HeaderText = ""
                chkSel.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                chkSel.Width = 30

                chkSel.TrueValue = True 'Valor True 
                chkSel.FalseValue = False 'Valor False 
                .Columns.Add(chkSel)

                ' Added after SEL, so it is the twelfth value position in CarregaPedido.
                .Columns.Add("DTA_EMISSAO2", "DATA2")
                .Columns.Item("DTA_EMISSAO2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns.Item("DTA_EMISSAO2").Visible = False


                ' The visible widths add up to the same total in both modes. Multi-store uses
                ' 95+95+100+100 plus the 80 of LOJA, which is 470. Single-store uses
                ' 100+100+135+135, also 470, because LOJA is hidden.
                If bMultiloja = True Then
                    .Columns.Item("NRO_PEDIDO").Width = 95
                    .Columns.Item("DTA_EMISSAO").Width = 95

                    .Columns.Item("VLR_BRUTO").Width = 100
                    .Columns.Item("VLR_LIQUIDO").Width = 100
                Else
                    .Columns.Item("NRO_PEDIDO").Width = 100
                    .Columns.Item("DTA_EMISSAO").Width = 100

                    .Columns.Item("VLR_BRUTO").Width = 135
                    .Columns.Item("VLR_LIQUIDO").Width = 135
                End If

                ' The store and flag widths are set in both modes. LOJA only shows when
                ' multi-store is on.
                .Columns.Item("COD_LOJA").Width = 80
                .Columns.Item("FLAG_PEDIDO").Width = 30
            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
End Class
