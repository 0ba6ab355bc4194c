' Builds SQL text for the store's point-of-sale screens: lookups for quotes, sales awaiting
' delivery settlement, settlement movements, terminal use, seller and client commission, and
' alternative product codes, plus insert statements and a quote-locking batch. Each Shared
' function returns a command string and runs nothing itself; the caller executes it on its own
' connection. Most functions splice values into quoted literals after doubling every single quote,
' so a value such as O'B becomes 'O''B' and stays inside its literal. InsertOrcamentos is the one
' builder that uses named parameters, which the caller must supply. ScriptTravarOrcamento is meant
' to run after a quote is chosen from the PesquisaOrcamento results, so that only one terminal can
' take that quote at a time.
Imports Conexao.ConectaClass
Imports System.Data.SqlClient
Imports ClassImpressoraFiscal.ClassNFCe
Imports Almevik.ClassEstrutura
Imports Almevik.ProPublicas
Imports Almevik.ClassRegistry
Imports ClassPrint.ClassTermica
Imports ClassImpressoraFiscal
Imports Almevik.ClassUtilitarios
Partial Public Class ComandoClass
    ''' <summary>
    ''' With no As clause the function returns Object. The text holds two SELECT statements in one
    ''' batch, so running it gives two result sets in order. The first has one row per matching sale
    ''' and the second has one row per payment of those sales.
    ''' </summary>
    Shared Function VerificaEntrega(ByVal sCodLoja As String, ByVal sCodCaixa As String, ByVal sDtInicio As String, ByVal sDtFinal As String)
        Try
            ' Both statements share the same filter: the store, the cash register, the date range,
            ' released (COD_USUARIO_LIBERADO set) and not yet received (COD_USUARIO_RECEBIDO
            ' empty).
            VerificaEntrega = " SELECT " + vbCrLf
            VerificaEntrega += " V.COD_LOJA, " + vbCrLf
            VerificaEntrega += " V.NRO_VENDA, " + vbCrLf
            VerificaEntrega += " V.DTA_HRA_VENDA, " + vbCrLf
            ' Style 102 formats the date as yyyy.mm.dd text, with no time part, for grouping or
            ' display by day.
            VerificaEntrega += " CONVERT(VARCHAR,V.DTA_HRA_VENDA,102) AS DTA_VENDA, " + vbCrLf
            VerificaEntrega += " V.VLR_VENDA, " + vbCrLf
            VerificaEntrega += " V.COD_CAIXA, " + vbCrLf
            ' When the sale has no 'SANGRIA ENTREGA' cash movement, the left join yields NULL and
            ' this returns an empty string, so the caller can test for '' rather than NULL.
            VerificaEntrega += " ISNULL(C.DSC_MOVCAIXA,'') AS DSC_MOVCAIXA " + vbCrLf
            VerificaEntrega += " FROM TB_VENDAS V (NOLOCK) " + vbCrLf
            VerificaEntrega += " LEFT OUTER JOIN TB_ENTREGAS E (NOLOCK) On " + vbCrLf
            VerificaEntrega += " E.NRO_ORCAMENTO = V.NRO_ORCAMENTO And " + vbCrLf
            VerificaEntrega += " E.DTA_ORCAMENTO = V.DTA_ORCAMENTO " + vbCrLf
            VerificaEntrega += " LEFT OUTER JOIN TB_CAIXA C (NOLOCK) ON " + vbCrLf
            VerificaEntrega += " C.COD_LOJA = V.COD_LOJA And " + vbCrLf
            VerificaEntrega += " C.NRO_MOVCAIXA = V.NRO_VENDA AND " + vbCrLf
            VerificaEntrega += " C.DTA_HRA_VENDA = V.DTA_HRA_VENDA AND " + vbCrLf
            VerificaEntrega += " C.DSC_MOVCAIXA = 'SANGRIA ENTREGA' AND " + vbCrLf
            ' The TOP 1 subquery has no ORDER BY, so if a sale has cash movements in several
            ' payment methods, which method is matched is not fixed. The join then keeps only
            ' movements in that one method.
            VerificaEntrega += " C.COD_MEIO_PAGAMENTO = (SELECT TOP 1 COD_MEIO_PAGAMENTO FROM TB_CAIXA WHERE COD_LOJA = V.COD_LOJA AND NRO_MOVCAIXA = V.NRO_VENDA AND DTA_HRA_VENDA = V.DTA_HRA_VENDA AND DSC_MOVCAIXA = 'SANGRIA ENTREGA') " + vbCrLf
            VerificaEntrega += " WHERE " + vbCrLf
            VerificaEntrega += " V.COD_LOJA = '" + Replace(sCodLoja, "'", "''") + "' AND " + vbCrLf
            VerificaEntrega += " V.COD_CAIXA = '" + Replace(sCodCaixa, "'", "''") + "' AND " + vbCrLf
            ' The start bound is compared as given, so a bare date means midnight at the start of
            ' that day.
            VerificaEntrega += " V.DTA_HRA_VENDA >= '" + Replace(sDtInicio, "'", "''") + "' AND " + vbCrLf
            ' Appending 23:59:59 to the end date makes the whole final day count. For a final date
            ' d the bound becomes 'd 23:59:59'.
            VerificaEntrega += " V.DTA_HRA_VENDA <= '" + Replace(sDtFinal, "'", "''") + " 23:59:59' AND " + vbCrLf
            VerificaEntrega += " V.COD_USUARIO_LIBERADO IS NOT NULL AND " + vbCrLf
            VerificaEntrega += " V.COD_USUARIO_RECEBIDO IS NULL " + vbCrLf
            VerificaEntrega += " ORDER BY V.DTA_HRA_VENDA " + vbCrLf

            ' The second result set is not ordered, so the caller must match payments to sales by
            ' store, sale number and sale time, not by row position.
            VerificaEntrega += " SELECT " + vbCrLf
            VerificaEntrega += " V.COD_LOJA, " + vbCrLf
            VerificaEntrega += " V.NRO_VENDA, " + vbCrLf
            VerificaEntrega += " V.DTA_HRA_VENDA, " + vbCrLf
            VerificaEntrega += " CONVERT(VARCHAR,DTA_HRA_VENDA,102) AS DTA_VENDA, " + vbCrLf
            VerificaEntrega += " V.VLR_VENDA, " + vbCrLf
            VerificaEntrega += " V.COD_CAIXA, " + vbCrLf
            VerificaEntrega += " P.NRO_PAGAMENTO, " + vbCrLf
            VerificaEntrega += " P.DTA_HRA_MOVIMENTACAO, " + vbCrLf
            VerificaEntrega += " P.COD_MEIO_PAGAMENTO, " + vbCrLf
            VerificaEntrega += " MP.COD_WEB, " + vbCrLf
            VerificaEntrega += " P.VLR_PAGAMENTO, " + vbCrLf
            VerificaEntrega += " PC.DSC_PLANO_CONTAS " + vbCrLf
            VerificaEntrega += " FROM TB_VENDAS V (NOLOCK) " + vbCrLf
            VerificaEntrega += " LEFT OUTER JOIN TB_ENTREGAS E (NOLOCK) On " + vbCrLf
            VerificaEntrega += " E.NRO_ORCAMENTO = V.NRO_ORCAMENTO And " + vbCrLf
            VerificaEntrega += " E.DTA_ORCAMENTO = V.DTA_ORCAMENTO " + vbCrLf
            ' Payments are tied to a sale through NRO_PAGAMENTO equal to the sale number and the
            ' movement time equal to the sale time. A sale with no payment still returns one row
            ' with NULL payment columns.
            VerificaEntrega += " LEFT OUTER JOIN TB_PAGAMENTOS P (NOLOCK) ON " + vbCrLf
            VerificaEntrega += " P.NRO_PAGAMENTO = V.NRO_VENDA AND " + vbCrLf
            VerificaEntrega += " P.DTA_HRA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " + vbCrLf
            VerificaEntrega += " P.COD_LOJA = V.COD_LOJA " + vbCrLf
            VerificaEntrega += " LEFT OUTER JOIN TB_MEIOS_PAGTO MP (NOLOCK) ON " + vbCrLf
            VerificaEntrega += " MP.COD_MEIO_PAGTO = P.COD_MEIO_PAGAMENTO " + vbCrLf
            ' The chart-of-accounts row is found through the payment method's COD_WEB. The TOP 1
            ' subquery picks a single account per COD_WEB, so the join adds at most one
            ' description per payment.
            VerificaEntrega += " LEFT OUTER JOIN TB_PLANO_CONTAS PC (NOLOCK) ON " + vbCrLf
            VerificaEntrega += " PC.COD_TIPO_PLANO_CONTAS = MP.COD_WEB AND  " + vbCrLf
            VerificaEntrega += " PC.COD_PLANO_CONTAS = (SELECT TOP 1 COD_PLANO_CONTAS FROM TB_PLANO_CONTAS WHERE COD_TIPO_PLANO_CONTAS = MP.COD_WEB) " + vbCrLf
            VerificaEntrega += " WHERE " + vbCrLf
            VerificaEntrega += " V.COD_LOJA = '" + Replace(sCodLoja, "'", "''") + "' AND " + vbCrLf
            VerificaEntrega += " V.COD_CAIXA = '" + Replace(sCodCaixa, "'", "''") + "' AND " + vbCrLf
            VerificaEntrega += " V.DTA_HRA_VENDA >= '" + Replace(sDtInicio, "'", "''") + "' AND " + vbCrLf
            VerificaEntrega += " V.DTA_HRA_VENDA <= '" + Replace(sDtFinal, "'", "''") + " 23:59:59' AND " + vbCrLf
            VerificaEntrega += " V.COD_USUARIO_LIBERADO IS NOT NULL AND " + vbCrLf
            VerificaEntrega += " V.COD_USUARIO_RECEBIDO IS NULL " + vbCrLf
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Returns Object because there is no As clause, and unlike its neighbours it has no Try. It
    ''' lists every cash movement of type 'Q' for one client on one calendar day.
    ''' </summary>
    Shared Function VerificaQuitacao(ByVal sCodCLiente As String, ByVal sDtaFatat As String)
        VerificaQuitacao = " SELECT " + vbCrLf
        VerificaQuitacao += " COD_LOJA, " + vbCrLf
        VerificaQuitacao += " DTA_HRA_VENDA, " + vbCrLf
        VerificaQuitacao += " DTA_HRA_MOVCAIXA, " + vbCrLf
        VerificaQuitacao += " NRO_MOVCAIXA, " + vbCrLf
        VerificaQuitacao += " COD_CAIXA, " + vbCrLf
        VerificaQuitacao += " COD_CLIENTE, " + vbCrLf
        VerificaQuitacao += " DSC_MOVCAIXA, " + vbCrLf
        VerificaQuitacao += " TIPO_MOVCAIXA, " + vbCrLf
        ' A NULL amount comes back as 0, so a caller summing the rows does not need to handle
        ' DBNull.
        VerificaQuitacao += " ISNULL(VLR_MOVCAIXA,0) AS VLR_MOVCAIXA, " + vbCrLf
        VerificaQuitacao += " COD_MEIO_PAGAMENTO " + vbCrLf
        VerificaQuitacao += " FROM TB_CAIXA " + vbCrLf
        VerificaQuitacao += " WHERE " + vbCrLf
        VerificaQuitacao += " TIPO_MOVCAIXA = 'Q' AND " + vbCrLf
        VerificaQuitacao += " COD_CLIENTE = '" + Replace(sCodCLiente, "'", "''") + "' AND " + vbCrLf
        ' Style 112 renders the movement time as yyyymmdd, so sDtaFatat must be eight digits in
        ' that exact form. Any other form, such as one with separators or a time, matches no row.
        VerificaQuitacao += " CONVERT(VARCHAR,DTA_HRA_MOVCAIXA,112) = '" + Replace(sDtaFatat, "'", "''") + "' " + vbCrLf
    End Function
    ''' <summary>
    ''' Returns the users whose cash record on this terminal and store has status 'A' or 'U'. If a
    ''' string error occurs while the text is built, it returns an empty string instead.
    ''' </summary>
    Shared Function VerificaTerminalUso(ByVal sLoja As String,
                                    ByVal sTerminal As String,
                                    ByVal sCaixa As String) As String
        Try
            VerificaTerminalUso = " SELECT " + vbCrLf
            VerificaTerminalUso += " COD_USUARIO_SISTEMA " + vbCrLf
            VerificaTerminalUso += " FROM TB_DADOS_CAIXA  " + vbCrLf
            VerificaTerminalUso += " WHERE " + vbCrLf
            VerificaTerminalUso += " COD_TERMINAL='" + Replace(sTerminal, "'", "''") + "' AND " + vbCrLf
            VerificaTerminalUso += " COD_LOJA='" + Replace(sLoja, "'", "''") + "' AND " + vbCrLf
            VerificaTerminalUso += " (STS_CAIXA='A' OR STS_CAIXA='U') " + vbCrLf

            ' In VB a Nothing string compares equal to String.Empty, so both skip this filter.
            ' When a user is given, excluding that user means any row returned shows the terminal
            ' is held by someone else.
            If sCaixa <> String.Empty Then
                VerificaTerminalUso += " AND COD_USUARIO_SISTEMA <> '" + Replace(sCaixa, "'", "''") + "' "
            End If
        Catch ex As Exception
            VerificaTerminalUso = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns one row for each commission line of the seller's commission group. LIM_DESC_DIGITADO
    ''' and PER_LIMITADOR fall back to 0 when NULL.
    ''' </summary>
    Shared Function DescVendedor(ByVal sCodVendedor As String, ByVal sCodLoja As String) As String
        DescVendedor = " SELECT " + vbCrLf
        DescVendedor += " U.COD_USUARIO_SISTEMA, " + vbCrLf
        DescVendedor += " U.COD_GRUPO_COMISSAO, " + vbCrLf
        DescVendedor += " ISNULL(U.LIM_DESC_DIGITADO,0) LIM_DESC_DIGITADO, " + vbCrLf
        DescVendedor += " ISNULL(L.PER_LIMITADOR,0) AS PER_LIMITADOR, " + vbCrLf
        DescVendedor += " L.VL_PERC_COMISSAO, " + vbCrLf
        DescVendedor += " L.COD_LINHA_PRODUTO " + vbCrLf
        DescVendedor += " FROM TB_USUARIO_SISTEMA U " + vbCrLf
        DescVendedor += " LEFT OUTER JOIN TB_GRUPO_COMISSAO_LINHA L  ON " + vbCrLf
        DescVendedor += " L.COD_GRUPO_COMISSAO = U.COD_GRUPO_COMISSAO " + vbCrLf
        DescVendedor += " WHERE " + vbCrLf
        ' Because the store filter on L is in WHERE, a seller whose group has no commission line
        ' for this store returns no row at all, despite the left join.
        DescVendedor += " L.COD_LOJA = '" + Replace(sCodLoja, "'", "''") + "' AND " + vbCrLf
        DescVendedor += " U.COD_USUARIO_SISTEMA = '" + Replace(sCodVendedor, "'", "''") + "' " + vbCrLf

    End Function
    ''' <summary>
    ''' Arguments come in the order store, manufacturer, product, but the WHERE clause uses them in
    ''' the order store, product, manufacturer. Callers must pass them by position accordingly.
    ''' </summary>
    Shared Function CodigoAlternativo(ByVal sCodLoja As String, ByVal sCodFor As String, ByVal sCodProd As String) As String
        CodigoAlternativo = " SELECT" + vbCrLf
        CodigoAlternativo += " COD_LOJA," + vbCrLf
        CodigoAlternativo += " COD_PRODUTO," + vbCrLf
        CodigoAlternativo += " COD_ALTERNATIVO," + vbCrLf
        CodigoAlternativo += " DSC_ALTERNATIVO," + vbCrLf
        CodigoAlternativo += " COD_FABRICANTE," + vbCrLf
        CodigoAlternativo += " STATUS_ALTERNATIVO" + vbCrLf
        CodigoAlternativo += " FROM TB_CODIGO_ALTERNATIVO" + vbCrLf
        CodigoAlternativo += " WHERE" + vbCrLf
        CodigoAlternativo += " COD_LOJA = '" + Replace(sCodLoja, "'", "''") + "' AND" + vbCrLf
        CodigoAlternativo += " COD_PRODUTO = '" + Replace(sCodProd, "'", "''") + "' AND" + vbCrLf
        CodigoAlternativo += " COD_FABRICANTE = '" + Replace(sCodFor, "'", "''") + "'" + vbCrLf
    End Function
    Shared Function InsertOrcamentos()
        Try
            InsertOrcamentos = "INSERT INTO TB_ORCAMENTOS( " + vbCrLf
            InsertOrcamentos += " NRO_ORCAMENTO,  DTA_ORCAMENTO, " + vbCrLf
            InsertOrcamentos += " COD_LOJA,  STS_ORCAMENTO, " + vbCrLf
            InsertOrcamentos += " COD_ATENDENTE,  VLR_ORCAMENTO, " + vbCrLf
            InsertOrcamentos += " DTA_ULT_ALTERACAO, " + vbCrLf
            InsertOrcamentos += " DSC_MAQUINA)" + vbCrLf
            InsertOrcamentos += " VALUES( " + vbCrLf
            InsertOrcamentos += " @NROORCAMENTO,  @DTAORCAMENTO, " + vbCrLf
            InsertOrcamentos += " @CODLOJA,  @STSORCAMENTO, " + vbCrLf
            InsertOrcamentos += " @CODATENDENTE,  @VLRORCAMENTO, " + vbCrLf
            ' The last-change time comes from the database server's clock, not from the client
            ' machine.
            InsertOrcamentos += " GETDATE(), " + vbCrLf
            InsertOrcamentos += " @DSCMAQUINA" +
                                ") " + vbCrLf
        Catch ex As Exception
            InsertOrcamentos = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Rewrites each text field of strCaixa into its SQL literal form, then concatenates those
    ''' fields into the VALUES list. Any exception returns an empty string, so the caller should
    ''' check for that before executing.
    ''' </summary>
    Shared Function InsertMovimentacaoCaixa(ByVal strCaixa As TB_CAIXA) As String
        Try
            ' Every text field follows the same rule: Nothing or empty becomes the bare keyword
            ' NULL, and any other value is quoted with its quotes doubled. For example, AB'C
            ' becomes 'AB''C'.
            If strCaixa.sCOD_CAIXA Is Nothing OrElse
        strCaixa.sCOD_CAIXA = String.Empty Then
                strCaixa.sCOD_CAIXA = "NULL"
            Else
                strCaixa.sCOD_CAIXA = "'" + Replace(strCaixa.sCOD_CAIXA, "'", "''") + "'"
            End If
            If strCaixa.sCOD_CLIENTE Is Nothing OrElse
        strCaixa.sCOD_CLIENTE = String.Empty Then
                strCaixa.sCOD_CLIENTE = "NULL"
            Else
                strCaixa.sCOD_CLIENTE = "'" + Replace(strCaixa.sCOD_CLIENTE, "'", "''") + "'"
            End If
            If strCaixa.sCOD_LOJA Is Nothing OrElse
        strCaixa.sCOD_LOJA = String.Empty Then
                strCaixa.sCOD_LOJA = "NULL"
            Else
                strCaixa.sCOD_LOJA = "'" + Replace(strCaixa.sCOD_LOJA, "'", "''") + "'"
            End If
            If strCaixa.sCOD_MEIO_PAGAMENTO Is Nothing OrElse
        strCaixa.sCOD_MEIO_PAGAMENTO = String.Empty Then
                strCaixa.sCOD_MEIO_PAGAMENTO = "NULL"
            Else
                strCaixa.sCOD_MEIO_PAGAMENTO = "'" + Replace(strCaixa.sCOD_MEIO_PAGAMENTO, "'", "''") + "'"
            End If
            If strCaixa.sDSC_MOVCAIXA Is Nothing OrElse
        strCaixa.sDSC_MOVCAIXA = String.Empty Then
                strCaixa.sDSC_MOVCAIXA = "NULL"
            Else
                strCaixa.sDSC_MOVCAIXA = "'" + Replace(strCaixa.sDSC_MOVCAIXA, "'", "''") + "'"
            End If
            If strCaixa.sDTA_HRA_MOVCAIXA Is Nothing OrElse
        strCaixa.sDTA_HRA_MOVCAIXA = String.Empty Then
                strCaixa.sDTA_HRA_MOVCAIXA = "NULL"
            Else
                strCaixa.sDTA_HRA_MOVCAIXA = "'" + Replace(strCaixa.sDTA_HRA_MOVCAIXA, "'", "''") + "'"
            End If
            If strCaixa.sDTA_HRA_VENDA Is Nothing OrElse
        strCaixa.sDTA_HRA_VENDA = String.Empty Then
                strCaixa.sDTA_HRA_VENDA = "NULL"
            Else
                strCaixa.sDTA_HRA_VENDA = "'" + Replace(strCaixa.sDTA_HRA_VENDA, "'", "''") + "'"
            End If
            If strCaixa.sNRO_MOVCAIXA Is Nothing OrElse
        strCaixa.sNRO_MOVCAIXA = String.Empty Then
                strCaixa.sNRO_MOVCAIXA = "NULL"
            Else
                strCaixa.sNRO_MOVCAIXA = "'" + Replace(strCaixa.sNRO_MOVCAIXA, "'", "''") + "'"
            End If
            If strCaixa.sTIPO_MOVCAIXA Is Nothing OrElse
        strCaixa.sTIPO_MOVCAIXA = String.Empty Then
                strCaixa.sTIPO_MOVCAIXA = "NULL"
            Else
                strCaixa.sTIPO_MOVCAIXA = "'" + Replace(strCaixa.sTIPO_MOVCAIXA, "'", "''") + "'"
            End If
            ' FLG_RELACIONADO alone decides both related columns. With an empty flag,
            ' COD_RELACIONADO is written as NULL even if it holds a value. With a flag set,
            ' COD_RELACIONADO is quoted whatever it holds.
            If strCaixa.sFLG_RELACIONADO Is Nothing OrElse
           strCaixa.sFLG_RELACIONADO = String.Empty Then
                strCaixa.sCOD_RELACIONADO = "NULL"
                strCaixa.sFLG_RELACIONADO = "NULL"
            Else
                strCaixa.sCOD_RELACIONADO = "'" + Replace(strCaixa.sCOD_RELACIONADO, "'", "''") + "'"
                strCaixa.sFLG_RELACIONADO = "'" + Replace(strCaixa.sFLG_RELACIONADO, "'", "''") + "'"
            End If

            InsertMovimentacaoCaixa = " INSERT INTO TB_CAIXA (" + vbCrLf
            InsertMovimentacaoCaixa += " COD_CAIXA, " + vbCrLf
            InsertMovimentacaoCaixa += " COD_CLIENTE, " + vbCrLf
            InsertMovimentacaoCaixa += " COD_LOJA, " + vbCrLf
            InsertMovimentacaoCaixa += " COD_MEIO_PAGAMENTO, " + vbCrLf
            InsertMovimentacaoCaixa += " DSC_MOVCAIXA, " + vbCrLf
            InsertMovimentacaoCaixa += " DTA_HRA_MOVCAIXA, " + vbCrLf
            InsertMovimentacaoCaixa += " DTA_HRA_VENDA, " + vbCrLf
            InsertMovimentacaoCaixa += " NRO_MOVCAIXA, " + vbCrLf
            InsertMovimentacaoCaixa += " TIPO_MOVCAIXA, " + vbCrLf
            InsertMovimentacaoCaixa += " VLR_MOVCAIXA," + vbCrLf
            InsertMovimentacaoCaixa += " COD_RELACIONADO, " + vbCrLf
            InsertMovimentacaoCaixa += " FLG_RELACIONADO)" + vbCrLf
            InsertMovimentacaoCaixa += " VALUES(" + vbCrLf
            InsertMovimentacaoCaixa += strCaixa.sCOD_CAIXA + ", " + vbCrLf
            InsertMovimentacaoCaixa += strCaixa.sCOD_CLIENTE + ", " + vbCrLf
            InsertMovimentacaoCaixa += strCaixa.sCOD_LOJA + ", " + vbCrLf
            InsertMovimentacaoCaixa += strCaixa.sCOD_MEIO_PAGAMENTO + ", " + vbCrLf
            InsertMovimentacaoCaixa += strCaixa.sDSC_MOVCAIXA + ", " + vbCrLf
            InsertMovimentacaoCaixa += strCaixa.sDTA_HRA_MOVCAIXA + ", " + vbCrLf
            InsertMovimentacaoCaixa += strCaixa.sDTA_HRA_VENDA + ", " + vbCrLf
            InsertMovimentacaoCaixa += strCaixa.sNRO_MOVCAIXA + ", " + vbCrLf
            InsertMovimentacaoCaixa += strCaixa.sTIPO_MOVCAIXA + ", " + vbCrLf
            ' The amount is not quoted. Its ToString text has commas turned into dots, so under a
            ' culture that writes 1234,56 the SQL receives 1234.56. A culture that already uses a
            ' dot is left unchanged.
            InsertMovimentacaoCaixa += strCaixa.dVLR_MOVCAIXA.ToString.Replace(",", ".") + "," + vbCrLf
            InsertMovimentacaoCaixa += strCaixa.sCOD_RELACIONADO + "," + vbCrLf
            InsertMovimentacaoCaixa += strCaixa.sFLG_RELACIONADO + ")" + vbCrLf
        Catch ex As Exception
            InsertMovimentacaoCaixa = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Builds the quote search used for listing and reopening quotes. Optional filters are appended
    ''' only when their argument is non-empty, bF3 switches between the open-quote picker and a
    ''' search by date, and bPbm decides whether authorised quotes are shown. Any exception returns
    ''' an empty string.
    ''' </summary>
    Shared Function PesquisaOrcamento(ByVal sCodloja As String,
            ByVal sCodClien As String,
            ByVal sVendedor As String,
            ByVal sOrcamento As String,
            ByVal sData As String,
            ByVal bF3 As Boolean,
            ByVal sPbm As String,
            ByVal bPbm As Boolean,
            Optional ByVal bAberto As Boolean = True) As String

        Try
            PesquisaOrcamento = " SELECT " + vbCrLf
            PesquisaOrcamento += " O.COD_LOJA, " + vbCrLf
            PesquisaOrcamento += " O.STS_ORCAMENTO, " + vbCrLf
            PesquisaOrcamento += " O.NRO_ORCAMENTO, " + vbCrLf
            PesquisaOrcamento += " O.COD_CLIENTE, " + vbCrLf
            PesquisaOrcamento += " O.COD_ATENDENTE, " + vbCrLf
            PesquisaOrcamento += " C.NOME_FANTASIA, " + vbCrLf
            PesquisaOrcamento += " O.COD_DEPENDENTE AS COD_CONSUMIDOR, " + vbCrLf
            PesquisaOrcamento += " ISNULL(D.NOME_CONSUMIDOR,'') AS NOME_CONSUMIDOR, " + vbCrLf
            PesquisaOrcamento += " O.COD_ATENDENTE AS COD_VENDEDOR, " + vbCrLf
            PesquisaOrcamento += " ISNULL(O.FLG_EXPEDICAO, '') AS FLG_EXPEDICAO, " + vbCrLf
            PesquisaOrcamento += " ISNULL(O.FLG_IMPRESSAO, 'N') AS FLG_IMPRESSAO, " + vbCrLf
            PesquisaOrcamento += " US.DSC_USUARIO_SISTEMA, " + vbCrLf
            PesquisaOrcamento += " O.DTA_ORCAMENTO, " + vbCrLf
            ' Style 103 gives dd/mm/yyyy and style 114 gives hh:mi:ss:mmm, which CHAR(8) cuts to
            ' hh:mi:ss. A quote made at 14:05:09.123 shows its date followed by 14:05:09.
            PesquisaOrcamento += " (CONVERT(VARCHAR,O.DTA_ORCAMENTO,103) + ' ' + CONVERT(CHAR(8),O.DTA_ORCAMENTO,114)) AS HORAS, " + vbCrLf
            PesquisaOrcamento += " CONVERT(CHAR(8),O.DTA_ORCAMENTO,114) AS HORAS1, " + vbCrLf
            ' The scale is taken from iCasasVlr when the text is built. If iCasasVlr is 2, the
            ' value is returned as DECIMAL(10,2), for example 125.50.
            PesquisaOrcamento += " CONVERT(DECIMAL(10," & iCasasVlr & "), " + vbCrLf
            PesquisaOrcamento += " ISNULL(O.VLR_ORCAMENTO,0)) AS VLR_VENDA, " + vbCrLf
            PesquisaOrcamento += " ISNULL(O.VLR_TROCA, 0) AS VLR_TROCA," + vbCrLf
            PesquisaOrcamento += " O.COD_TIPO_DESCONTO, " + vbCrLf
            PesquisaOrcamento += " O.DSC_OBSERVACAO, " + vbCrLf
            PesquisaOrcamento += " O.COD_ENTREGADOR, " + vbCrLf
            PesquisaOrcamento += " ISNULL(O.PER_DESCONTO,0) AS PER_DESCONTO," + vbCrLf
            PesquisaOrcamento += " O.COD_PBM," + vbCrLf
            PesquisaOrcamento += " O.NRO_AUTORIZACAO, " + vbCrLf
            PesquisaOrcamento += " O.NRO_CARTAO AS NRO_CARTAO_PBM, " + vbCrLf
            PesquisaOrcamento += " ISNULL(O.FLG_USO,'') AS FLG_USO, " + vbCrLf
            PesquisaOrcamento += " ISNULL(O.COD_USO,'') AS COD_USO, " + vbCrLf
            PesquisaOrcamento += " ISNULL(US1.DSC_USUARIO_SISTEMA,'') AS DSC_USUARIO_USO, " + vbCrLf
            PesquisaOrcamento += " OP.FLG_FIDELIDADE, " + vbCrLf
            PesquisaOrcamento += " OP.FLG_PROGRAMA, " + vbCrLf
            PesquisaOrcamento += " OP.FLG_SENHA, " + vbCrLf
            PesquisaOrcamento += " OP.COD_CONVENIO, " + vbCrLf
            PesquisaOrcamento += " ISNULL(O.PER_SERVICO,0) AS PER_SERVICO, " + vbCrLf
            PesquisaOrcamento += " ISNULL(O.VLR_SERVICO,0) AS VLR_SERVICO, " + vbCrLf
            PesquisaOrcamento += " ISNULL(O.FLG_TIPO_SERVICO,'') AS FLG_TIPO_SERVICO, " + vbCrLf
            PesquisaOrcamento += " ISNULL(O.COD_TIPO_FRETE,'') AS COD_TIPO_FRETE , " + vbCrLf
            PesquisaOrcamento += " ISNULL(TF.DSC_TIPO_FRETE,'') AS DSC_TIPO_FRETE, " + vbCrLf
            PesquisaOrcamento += " ISNULL(OP.QTD_PONTOS,0) AS QTD_PONTOS, " + vbCrLf
            PesquisaOrcamento += " ISNULL(O.VLR_FRETE, 0) AS VLR_FRETE, " + vbCrLf
            PesquisaOrcamento += " ISNULL(ECOMC.NRO_ECOMMERCE, '') AS NRO_ECOMMERCE, " + vbCrLf
            PesquisaOrcamento += " ISNULL(ECOMC.IDE_PEDIDO, '') AS IDE_PEDIDO, " + vbCrLf
            PesquisaOrcamento += " ISNULL(ECOMD.DSC_TRANSPORTADORA, '') AS DSC_TRANSPORTADORA, " + vbCrLf
            PesquisaOrcamento += " ISNULL(O.NRO_DIAS_PRAZO,0) AS NRO_DIAS_PRAZO, " + vbCrLf
            PesquisaOrcamento += " ISNULL(O.NRO_DIAS_ENTREGA,0) AS NRO_DIAS_ENTREGA, " + vbCrLf
            PesquisaOrcamento += " ISNULL(V.COD_CAIXA,'') AS COD_CAIXA, " + vbCrLf
            PesquisaOrcamento += " ISNULL(O.TRA_QVOL, 0) AS TRA_QVOL, " + vbCrLf
            PesquisaOrcamento += " ISNULL(O.TRA_NVOL, '') AS TRA_NVOL, " + vbCrLf
            PesquisaOrcamento += " ISNULL(O.TRA_PESOL, 0) AS TRA_PESOL, " + vbCrLf
            PesquisaOrcamento += " ISNULL(O.TRA_PESOB, 0) AS TRA_PESOB, " + vbCrLf
            ' With no auxiliary row, FLG_BAIXA_ESTOQUE defaults to 'S' and the NF-e message
            ' defaults to an empty string.
            PesquisaOrcamento += " ISNULL(OA.FLG_BAIXA_ESTOQUE, 'S') AS FLG_BAIXA_ESTOQUE," + vbCrLf +
                                 " ISNULL(OA.DSC_NFE_MENSAGEM, '') AS DSC_NFE_MENSAGEM, " + vbCrLf
            PesquisaOrcamento += " ISNULL(CONVERT(VARCHAR,DTA_ENTREGA,103),'') AS DTA_ENTREGA " + vbCrLf
            PesquisaOrcamento += " FROM TB_ORCAMENTOS O (NOLOCK) " + vbCrLf
            PesquisaOrcamento += " LEFT OUTER JOIN TB_ORCAMENTO_AUXILIAR OA (NOLOCK) ON " + vbCrLf
            PesquisaOrcamento += " OA.COD_LOJA = O.COD_LOJA AND " + vbCrLf
            PesquisaOrcamento += " OA.DTA_ORCAMENTO = O.DTA_ORCAMENTO AND " + vbCrLf
            PesquisaOrcamento += " OA.NRO_ORCAMENTO = O.NRO_ORCAMENTO " + vbCrLf
            PesquisaOrcamento += " LEFT OUTER JOIN TB_CLIENTE C (NOLOCK) " + vbCrLf
            PesquisaOrcamento += " ON  C.COD_CLIENTE = O.COD_CLIENTE " + vbCrLf
            PesquisaOrcamento += " LEFT OUTER JOIN TB_CONSUMIDOR_SEC D (NOLOCK) ON " + vbCrLf
            PesquisaOrcamento += " D.COD_CLIENTE = C.COD_CLIENTE AND " + vbCrLf
            PesquisaOrcamento += " D.COD_DEPENDENTE = O.COD_DEPENDENTE AND " + vbCrLf
            ' The TOP 1 subquery allows only one consumer record per client and dependent, so
            ' several consumer rows cannot repeat the quote in the result.
            PesquisaOrcamento += " D.COD_CONSUMIDOR = (SELECT TOP 1 COD_CONSUMIDOR FROM TB_CONSUMIDOR_SEC WHERE COD_CLIENTE = C.COD_CLIENTE AND COD_DEPENDENTE = O.COD_DEPENDENTE)" + vbCrLf
            PesquisaOrcamento += " LEFT OUTER JOIN TB_USUARIO_SISTEMA US (NOLOCK) " + vbCrLf
            PesquisaOrcamento += " ON US.COD_USUARIO_SISTEMA = O.COD_ATENDENTE " + vbCrLf
            PesquisaOrcamento += " LEFT OUTER JOIN TB_USUARIO_SISTEMA US1 (NOLOCK) ON " + vbCrLf
            PesquisaOrcamento += " US1.COD_USUARIO_SISTEMA = O.COD_USO " + vbCrLf

            ' The sale is joined by quote number, quote date and store. Its COD_CAIXA and
            ' STS_VENDA show whether the quote has already been through a register.
            PesquisaOrcamento += " LEFT OUTER JOIN TB_VENDAS V (NOLOCK) ON " + vbCrLf
            PesquisaOrcamento += " V.NRO_ORCAMENTO = O.NRO_ORCAMENTO AND " + vbCrLf
            PesquisaOrcamento += " V.DTA_ORCAMENTO = O.DTA_ORCAMENTO AND " + vbCrLf
            PesquisaOrcamento += " V.COD_LOJA = O.COD_LOJA " + vbCrLf
            PesquisaOrcamento += " LEFT OUTER JOIN TB_ENTREGAS EN (NOLOCK) ON " + vbCrLf
            PesquisaOrcamento += " EN.COD_LOJA = O.COD_LOJA AND " + vbCrLf
            PesquisaOrcamento += " EN.NRO_ORCAMENTO = O.NRO_ORCAMENTO AND " + vbCrLf
            PesquisaOrcamento += " EN.DTA_ORCAMENTO = O.DTA_ORCAMENTO " + vbCrLf
            PesquisaOrcamento += " LEFT OUTER JOIN TB_ORCAMENTO_PBM OP (NOLOCK) ON " + vbCrLf
            PesquisaOrcamento += " OP.NRO_ORCAMENTO = O.NRO_ORCAMENTO AND " + vbCrLf
            PesquisaOrcamento += " OP.DTA_ORCAMENTO = O.DTA_ORCAMENTO AND " + vbCrLf
            PesquisaOrcamento += " OP.COD_LOJA = O.COD_LOJA " + vbCrLf
            PesquisaOrcamento += " LEFT OUTER JOIN TB_ECOMC ECOMC (NOLOCK) ON " + vbCrLf
            PesquisaOrcamento += " ECOMC.NRO_ORCAMENTO = O.NRO_ORCAMENTO AND " + vbCrLf
            PesquisaOrcamento += " ECOMC.DTA_ORCAMENTO = O.DTA_ORCAMENTO AND " + vbCrLf
            PesquisaOrcamento += " ECOMC.COD_LOJA = O.COD_LOJA " + vbCrLf
            PesquisaOrcamento += " LEFT OUTER JOIN TB_TIPO_FRETE TF (NOLOCK) ON " + vbCrLf
            PesquisaOrcamento += " TF.COD_TIPO_FRETE = O.COD_TIPO_FRETE " + vbCrLf

            ' OUTER APPLY with TOP 1 takes only the first non-empty carrier name among the order's
            ' e-commerce detail rows. This keeps one row per quote, and quotes without a carrier
            ' still appear.
            PesquisaOrcamento += " outer apply " + vbCrLf
            PesquisaOrcamento += "    ( " + vbCrLf
            PesquisaOrcamento += "      select top 1 ecomd.dsc_transportadora from " + vbCrLf
            PesquisaOrcamento += "      tb_ecomd ecomd (nolock) " + vbCrLf
            PesquisaOrcamento += "      where " + vbCrLf
            PesquisaOrcamento += "         ecomd.cod_loja = o.cod_loja and " + vbCrLf
            PesquisaOrcamento += "         ecomd.dta_orcamento = o.dta_orcamento and " + vbCrLf
            PesquisaOrcamento += "         ecomd.nro_orcamento = o.nro_orcamento and " + vbCrLf
            PesquisaOrcamento += "         isnull(ecomd.dsc_transportadora, '') <> '' " + vbCrLf
            PesquisaOrcamento += "    ) as ecomd " + vbCrLf

            PesquisaOrcamento += " WHERE " + vbCrLf
            ' The store filter is always applied. Every other filter below is added with a leading
            ' AND.
            PesquisaOrcamento += " O.COD_LOJA='" + Replace(sCodloja, "'", "''") + "'  " + vbCrLf

            ' ToUpper makes the check case-insensitive, so admin, Admin and ADMIN all see every
            ' attendant's quotes, as does an empty seller.
            If sVendedor <> String.Empty _
            AndAlso sVendedor.ToUpper <> "ADMIN" Then
                PesquisaOrcamento += " AND O.COD_ATENDENTE='" + Replace(sVendedor, "'", "''") + "'" + vbCrLf
            End If
            If sCodClien <> String.Empty Then
                PesquisaOrcamento += " AND O.COD_CLIENTE ='" + Replace(sCodClien, "'", "''") + "'" + vbCrLf
            End If

            If sOrcamento <> String.Empty Then
                PesquisaOrcamento += " AND O.NRO_ORCAMENTO ='" + Replace(sOrcamento, "'", "''") + "'"
            End If

            If sPbm <> String.Empty Then
                PesquisaOrcamento += " AND O.COD_PBM = '" + Replace(sPbm, "'", "''") + "'" + vbCrLf
            End If

            ' F3 mode lists only quotes still open for checkout: status O or V, no sale status
            ' yet, and at least one item whose status is not 'C'. Quotes with every item at status
            ' C are left out.
            If bF3 Then

                PesquisaOrcamento += " AND (O.STS_ORCAMENTO  IN('O','V')" + vbCrLf

                ' When bAberto is False, quotes at status 'U' held by this seller are also
                ' included. With sVendedor empty, this clause matches only quotes whose attendant
                ' is an empty string.
                If Not bAberto Then
                    PesquisaOrcamento += " OR (O.STS_ORCAMENTO = 'U' AND O.COD_ATENDENTE = '" + Replace(sVendedor, "'", "''") + "')"
                End If

                ' The closing parenthesis groups the status tests, so the OR added above cannot
                ' bypass the store, seller and client filters.
                PesquisaOrcamento += " ) AND V.STS_VENDA IS NULL" + vbCrLf
                PesquisaOrcamento += " AND ISNULL((SELECT COUNT(*) FROM TB_ITENS_ORCAMENTO WHERE NRO_ORCAMENTO = O.NRO_ORCAMENTO AND DTA_ORCAMENTO = O.DTA_ORCAMENTO AND COD_LOJA = O.COD_LOJA AND STS_ITEM_ORCAMENTO <> 'C'),0) > 0 " + vbCrLf
            Else
                ' Outside F3 mode, sData limits the results to quotes changed from midnight of
                ' that day onward. The date filter is ignored in F3 mode.
                If sData <> String.Empty Then
                    PesquisaOrcamento += " AND O.DTA_ULT_ALTERACAO>='" + Replace(sData, "'", "''") + " 00:00:00' " + vbCrLf
                End If
            End If

            ' When bPbm is False, a quote with an authorization number is listed only if its
            ' COD_PBM is one of M, D, U, O or B. Quotes with no authorization always pass.
            If bPbm = False Then
                PesquisaOrcamento += " AND ((ISNULL(O.NRO_AUTORIZACAO,'') = '') OR (ISNULL(O.COD_PBM,'') in ('M', 'D', 'U', 'O', 'B'))) "
            End If
            ' DTA_ORCAMENTO and NRO_ORCAMENTO resolve to the selected O columns, so the oldest
            ' quotes are listed first.
            PesquisaOrcamento += " ORDER BY DTA_ORCAMENTO, NRO_ORCAMENTO"
        Catch
            PesquisaOrcamento = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns the client's responsible user and that user's commission percentage for one store
    ''' and product line. A NULL percentage comes back as 0.
    ''' </summary>
    Shared Function Responsavel(ByVal sCodloja As String,
                                ByVal sCodCliente As String,
                                ByVal sCodLinha As String) As String
        Try

            Responsavel = "   SELECT " + vbCrLf
            Responsavel += "     C.COD_RESPONSAVEL, " + vbCrLf
            Responsavel += "     ISNULL(G.VL_PERC_COMISSAO,0) AS VL_PERC_COMISSAO " + vbCrLf
            Responsavel += "   FROM TB_CLIENTE C (NOLOCK) " + vbCrLf
            Responsavel += "      LEFT OUTER JOIN TB_USUARIO_SISTEMA U ON " + vbCrLf
            Responsavel += "         U.COD_USUARIO_SISTEMA = C.COD_RESPONSAVEL " + vbCrLf
            Responsavel += "      LEFT OUTER JOIN TB_GRUPO_COMISSAO_LINHA G ON " + vbCrLf
            Responsavel += "         G.COD_GRUPO_COMISSAO = U.COD_GRUPO_COMISSAO " + vbCrLf
            Responsavel += "      WHERE " + vbCrLf
            Responsavel += "         C.COD_CLIENTE = '" + Replace(sCodCliente, "'", "''") + "' AND  " + vbCrLf
            ' The filter on G in WHERE drops clients whose responsible user has no commission row
            ' for this store and product line, and also clients with no responsible user. In both
            ' cases no row comes back.
            Responsavel += "         G.COD_LOJA = '" + Replace(sCodloja, "'", "''") + "' AND  " + vbCrLf
            Responsavel += "         G.COD_LINHA_PRODUTO = '" + Replace(sCodLinha, "'", "''") + "' " + vbCrLf

        Catch
            Responsavel = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns the client's responsible user with the commission stored on the client record
    ''' itself, defaulting to 0. No commission group is involved, so a client row always yields one
    ''' result row.
    ''' </summary>
    Shared Function Responsavel2(ByVal sCodloja As String,
                                 ByVal sCodCliente As String,
                                 ByVal sCodLinha As String) As String
        Try
            Responsavel2 = " SELECT " + vbCrLf
            Responsavel2 += " C.COD_RESPONSAVEL, " + vbCrLf
            Responsavel2 += " ISNULL(C.COMISSAO_VENDA,0) AS COMISSAO_VENDA " + vbCrLf
            Responsavel2 += " FROM TB_CLIENTE C (NOLOCK) " + vbCrLf
            Responsavel2 += " WHERE " + vbCrLf
            Responsavel2 += " C.COD_CLIENTE = '" + Replace(sCodCliente, "'", "''") + "' " + vbCrLf

        Catch
            Responsavel2 = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Builds one transaction that reads the quote under update locks, claims it when it is free,
    ''' and ends with a single status row. Run as one batch, two terminals competing for the same
    ''' quote are serialized: the second waits, then sees status U and gets Result F.
    ''' </summary>
    Shared Function ScriptTravarOrcamento(ByVal sCodLoja As String, ByVal strOrcamento As TB_ORCAMENTOS, ByVal sCodUsuarioSistema As String, ByVal sCheckOut As String, ByVal sComanda As String) As String
        ' A Nothing comanda becomes an empty string, so nro_comanda is written as '' instead of
        ' breaking the concatenation.
        sComanda = If(sComanda, "")

        ' The variables start empty or 'F', so a quote that is not found falls into the busy
        ' branch and returns Result F, Finalizado F and an empty status.
        ScriptTravarOrcamento = " BEGIN TRANSACTION " + vbCrLf
        ScriptTravarOrcamento &= " " + vbCrLf
        ScriptTravarOrcamento &= " -- retornar para o kuiper " + vbCrLf
        ScriptTravarOrcamento &= " declare @stsorcamento varchar(10) = '' " + vbCrLf
        ScriptTravarOrcamento &= " declare @codcaixa varchar(10) = '' " + vbCrLf
        ScriptTravarOrcamento &= " declare @dscusuariouso varchar(50) = '' " + vbCrLf
        ScriptTravarOrcamento &= " declare @flguso varchar(10) = '' " + vbCrLf
        ScriptTravarOrcamento &= " declare @coduso varchar(100) = '' " + vbCrLf
        ScriptTravarOrcamento &= " declare @bResult varchar(1) = 'F' " + vbCrLf
        ScriptTravarOrcamento &= " declare @bFinalizado varchar(1) = 'F' " + vbCrLf
        ScriptTravarOrcamento &= " " + vbCrLf
        ScriptTravarOrcamento &= " SELECT TOP 1 " + vbCrLf
        ScriptTravarOrcamento &= "       @stsorcamento = O.STS_ORCAMENTO, " + vbCrLf
        ScriptTravarOrcamento &= "       @codcaixa = ISNULL(V.COD_CAIXA,''), " + vbCrLf
        ScriptTravarOrcamento &= "       @dscusuariouso = ISNULL(US1.DSC_USUARIO_SISTEMA,''), " + vbCrLf
        ScriptTravarOrcamento &= "       @flguso = ISNULL(O.FLG_USO,''), " + vbCrLf
        ScriptTravarOrcamento &= "       @coduso = ISNULL(O.COD_USO,'') " + vbCrLf
        ScriptTravarOrcamento &= "    FROM " + vbCrLf
        ' UPDLOCK holds update locks on the rows read until COMMIT, so no other session can claim
        ' the same quote between this read and the update below.
        ScriptTravarOrcamento &= "       TB_ORCAMENTOS O WITH(UPDLOCK) " + vbCrLf
        ScriptTravarOrcamento &= "    LEFT OUTER JOIN TB_VENDAS V WITH(UPDLOCK) ON " + vbCrLf
        ScriptTravarOrcamento &= "       V.NRO_ORCAMENTO = O.NRO_ORCAMENTO AND " + vbCrLf
        ScriptTravarOrcamento &= "       V.DTA_ORCAMENTO = O.DTA_ORCAMENTO AND " + vbCrLf
        ScriptTravarOrcamento &= "       V.COD_LOJA = O.COD_LOJA " + vbCrLf
        ScriptTravarOrcamento &= "    LEFT OUTER JOIN TB_USUARIO_SISTEMA US1 WITH(UPDLOCK) ON " + vbCrLf
        ScriptTravarOrcamento &= "       US1.COD_USUARIO_SISTEMA = O.COD_USO " + vbCrLf
        ScriptTravarOrcamento &= "    WHERE " + vbCrLf
        ScriptTravarOrcamento &= "       O.COD_LOJA = '" + Replace(sCodLoja, "'", "''") + "'" + vbCrLf
        ScriptTravarOrcamento &= "       AND O.NRO_ORCAMENTO = '" + Replace(strOrcamento.sNRO_ORCAMENTO, "'", "''") + "' " + vbCrLf
        ScriptTravarOrcamento &= "       AND O.DTA_ORCAMENTO = '" + Replace(strOrcamento.sDTA_ORCAMENTO, "'", "''") + "' " + vbCrLf
        ScriptTravarOrcamento &= "    ORDER BY " + vbCrLf
        ScriptTravarOrcamento &= "       O.DTA_ORCAMENTO, " + vbCrLf
        ScriptTravarOrcamento &= "       O.NRO_ORCAMENTO " + vbCrLf
        ScriptTravarOrcamento &= " " + vbCrLf
        ScriptTravarOrcamento &= " if (@stsorcamento in ('V', 'O')) -- livre pra uso " + vbCrLf
        ScriptTravarOrcamento &= " begin " + vbCrLf
        ' sCheckOut is compared as text inside the SQL. Only the exact value T marks the use as
        ' checkout 'C', and any other value marks it 'A'.
        ScriptTravarOrcamento &= "    if ('" + Replace(sCheckOut, "'", "''") + "' = 'T') " + vbCrLf
        ScriptTravarOrcamento &= "    begin " + vbCrLf
        ScriptTravarOrcamento &= "       set @flguso = 'C' " + vbCrLf
        ScriptTravarOrcamento &= "    end " + vbCrLf
        ScriptTravarOrcamento &= "    else " + vbCrLf
        ScriptTravarOrcamento &= "    begin " + vbCrLf
        ScriptTravarOrcamento &= "       set @flguso = 'A' " + vbCrLf
        ScriptTravarOrcamento &= "    end " + vbCrLf
        ' The claiming user is recorded, and status U marks the quote as in use. Later runs for
        ' the same quote then take the else branch, and F3 searches with bAberto True no longer
        ' list it.
        ScriptTravarOrcamento &= "    set @coduso = '" + Replace(sCodUsuarioSistema, "'", "''") + "' " + vbCrLf
        ScriptTravarOrcamento &= " " + vbCrLf
        ScriptTravarOrcamento &= "    set @bResult = 'T' " + vbCrLf
        ScriptTravarOrcamento &= "    update " + vbCrLf
        ScriptTravarOrcamento &= "          TB_ORCAMENTOS " + vbCrLf
        ScriptTravarOrcamento &= "       set " + vbCrLf
        ScriptTravarOrcamento &= "          sts_orcamento = 'U', " + vbCrLf
        ScriptTravarOrcamento &= "          flg_uso = @flguso, " + vbCrLf
        ScriptTravarOrcamento &= "          cod_uso = @coduso, " + vbCrLf
        ScriptTravarOrcamento &= "          nro_comanda = '" + Replace(sComanda, "'", "''") + "', " + vbCrLf
        ScriptTravarOrcamento &= "          dta_ult_alteracao = getdate() " + vbCrLf
        ScriptTravarOrcamento &= "       where " + vbCrLf
        ScriptTravarOrcamento &= "          cod_loja = '" + Replace(sCodLoja, "'", "''") + "' " + vbCrLf
        ScriptTravarOrcamento &= "          and nro_orcamento = '" + Replace(strOrcamento.sNRO_ORCAMENTO, "'", "''") + "' " + vbCrLf
        ScriptTravarOrcamento &= "          and dta_orcamento = '" + Replace(strOrcamento.sDTA_ORCAMENTO, "'", "''") + "' " + vbCrLf
        ScriptTravarOrcamento &= " " + vbCrLf
        ScriptTravarOrcamento &= " end " + vbCrLf
        ScriptTravarOrcamento &= " else " + vbCrLf
        ScriptTravarOrcamento &= " begin " + vbCrLf
        ' Status Q sets Finalizado to T, so the caller can tell a finished quote from one that is
        ' merely held by another user.
        ScriptTravarOrcamento &= "    if (@stsorcamento = 'Q') " + vbCrLf
        ScriptTravarOrcamento &= "    begin " + vbCrLf
        ScriptTravarOrcamento &= "       set @bFinalizado = 'T' " + vbCrLf
        ScriptTravarOrcamento &= " " + vbCrLf
        ScriptTravarOrcamento &= "    end " + vbCrLf
        ' For a quote that is not free, cod_uso is returned as the holder's code, a space and the
        ' holder's name, ready to show who holds the quote. The table itself is not changed.
        ScriptTravarOrcamento &= "    set @coduso = @coduso + ' ' + @dscusuariouso " + vbCrLf
        ScriptTravarOrcamento &= " " + vbCrLf
        ScriptTravarOrcamento &= " end " + vbCrLf
        ScriptTravarOrcamento &= " " + vbCrLf
        ' The final SELECT is the batch's only result set: Result T means this user now holds the
        ' quote. The caller reads the other columns to explain a refusal.
        ScriptTravarOrcamento &= " select " + vbCrLf
        ScriptTravarOrcamento &= "    @bResult as Result, " + vbCrLf
        ScriptTravarOrcamento &= "    @bFinalizado as Finalizado, " + vbCrLf
        ScriptTravarOrcamento &= "    @codcaixa as cod_caixa, " + vbCrLf
        ScriptTravarOrcamento &= "    @dscusuariouso as dsc_usuario_uso, " + vbCrLf
        ScriptTravarOrcamento &= "    @flguso as flg_uso, " + vbCrLf
        ScriptTravarOrcamento &= "    @coduso as cod_uso, " + vbCrLf
        ScriptTravarOrcamento &= "    @stsorcamento as sts_orcamento " + vbCrLf
        ScriptTravarOrcamento &= " " + vbCrLf
        ' The commit releases the update locks taken by the first SELECT, so another terminal
        ' waiting on this quote can now continue.
        ScriptTravarOrcamento &= " COMMIT TRANSACTION " + vbCrLf
        ScriptTravarOrcamento &= " " + vbCrLf

    End Function

End Class
